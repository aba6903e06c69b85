''' <summary>
''' Test form whose buttons call into other classes with fixed arguments: one calls
''' gFunctions.GetHTMLFilter(5, 4, True), the other passes ColVal into cMain.Get_Node_Data and then
''' releases the cMain instance.
''' </summary>
Friend Class Form1
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTable.Click
        Dim gFunc As New gFunctions
        Dim myTable As String = gFunc.GetHTMLFilter(5, 4, True)
    End Sub

    Private Sub btnNodeData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNodeData.Click
        Dim ColVal As String
        Dim m As New cMain()
        m.Get_Node_Data(4, 3, 2, 1, ColVal, 9)
        m = Nothing
    End Sub
End Class
