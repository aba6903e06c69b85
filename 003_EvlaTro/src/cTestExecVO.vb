''' <summary>
''' Holds one test-execution entry: its cycle, order and status, who changed the status and when,
''' the test case and its original id, the assignee and the last run version.
''' </summary>
Class cTestExecVO
    Public Cycle As Long
    Public Name As String
    Public Status As String
    Public obj_key As String
    Public ID As Long
    Public Order As Long
    Public Test_Exec_ID As Long
    Public Test_Case_ID As Long
    Public Original_Test_Case_ID As Long
    Public Test_case_description As String
    Public Status_change_by As Long
    Public Status_change_date As String
    Public lastRunVersion As String
    Public Assigned_to As Long
    Public Test_Description As String
End Class
