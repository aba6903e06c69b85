''' <summary>
''' Holds one change-history record: the table and field changed, the old and new values and
''' revisions, and the object, project, user and time of the change.
''' </summary>
Class cSYS_HISTORYVO

    Public Change_no As Integer
    Public ChangeComment As String
    Public FieldName As String
    Public LogID As Integer
    Public NewValue As String
    Public Obj_id As Integer
    Public Obj_version As String
    Public OriginalValue As String
    Public Project_id As Integer
    Public TableChanged As String
    Public TimeDone As String
    Public UserChangedBy As Integer
    Public obj_key As String
    Public OldRev As String
    Public NewRev As String
    Public Column_name As String
End Class
