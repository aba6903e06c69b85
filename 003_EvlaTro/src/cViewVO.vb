''' <summary>
''' Holds one view record: its version, action type, object, and original and parent-original ids.
''' </summary>
Class cViewVO
    Public ID As Long
    Public View_version As Long
    Public Original_id As Long
    Public Action_type As String
    Public Obj_id As Long
    Public obj_type As String
    Public Parent_original_id As Long
End Class
