''' <summary>
''' Holds one test-parameter definition: its name, control type, maximum length, project and
''' reference-table default.
''' </summary>
Class cTestParamsVO

    Public ID As Long
    Public Parameter_Name As String
    Public Control_type As String
    Public Max_length As Long
    Public Project_id As Long
    Public Ref_table_code As String
    Public Default_ref_value As String
End Class
