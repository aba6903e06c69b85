''' <summary>
''' Field holder for one attachment row.
''' </summary>
Class cATTACHMENTSVO
    Public Attach_name As String
    Public Attach_path As String
    Public Attach_type As String
    Public Attach_description As String
    Public Obj_id As Long
    Public obj_type As String
End Class
