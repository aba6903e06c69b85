''' <summary>
''' Holds one test step as public fields: its description, expected result, command with its
''' parameters, SQL, step number, owning object and project ids, and flags for new, changed,
''' parameterised and deleted.
''' </summary>
Class cSTEPSVO

    Public NEW_IND As Boolean
    Public Description As String
    Public Expected_res As String
    Public ID As Long
    Public Obj_id As Long
    Public SQL_Query As String
    Public step_command As String
    Public Command_Full_Path As String
    Public Command_params As String
    Public Step_no As Long
    Public obj_type As String
    Public Created_by As Long
    Public Updated_by As Long
    Public Change_ind As Boolean
    Public ProjectID As Long
    Public Param_ind As Boolean
    Public Delete_ind As Boolean
End Class
