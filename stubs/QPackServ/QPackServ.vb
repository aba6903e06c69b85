' Stand-in for the QPackServ web service that the Word add-in calls: About and GetTree only, in
' the XML namespace of the add-in's proxy. GetTree reads the tree from the database through
' QpackDocGen. It signs no user in, and every node gets image 1.
Imports System.Web.Services
Imports System.Xml.Serialization

<WebService([Namespace]:=QPackServ.ServiceNamespace)>
Public Class QPackServ
    Inherits WebService

    Public Const ServiceNamespace As String = "http://zaltavel.com/"
    Private Const FieldSplit As String = "\Split-.-Here\"

    <WebMethod()>
    Public Function About() As String
        Return "QPackServ stand-in " & GetType(QPackServ).Assembly.GetName().Version.ToString()
    End Function

    ''' <summary>
    ''' The objects of version verID below ObjID, iLevelDep levels deep, in tree order: one line each
    ''' of depth, element name ("O" and the object's number), name, image number and version. On a
    ''' failure the first record carries ErrorStatus -1.
    ''' </summary>
    <WebMethod()>
    Public Function GetTree(ByVal userName As String, ByVal userPWD As String, ByVal verID As Long, ByVal ObjID As Long, ByVal iLevelDep As Long, ByVal Entety As Long) As Tree()
        Try
            Dim main As New QpackDocGen.cMain()
            ' QpackDocGen reads qpack.xml from the parent of the site folder.
            main.SetAppLocation(IO.Directory.GetParent(AppDomain.CurrentDomain.BaseDirectory).Parent.FullName & "/")
            Dim order As String = ""
            Dim rs As ADODB.Recordset = main.Get_Node_Data(CInt(verID), CInt(ObjID), CShort(iLevelDep), Entety, order)
            If rs Is Nothing Then Throw New ApplicationException("No objects below " & ObjID & " in version " & verID)
            Dim lines As New List(Of Tree)
            For Each item As String In order.Split(","c)
                Dim idAndDepth() As String = item.Split(":"c)
                rs.Filter = "ID=" & idAndDepth(0)
                lines.Add(New Tree With {.Line = String.Join(FieldSplit, idAndDepth(1), "O" & idAndDepth(0), rs.Fields("obj_name").Value, "1", rs.Fields("obj_version").Value)})
            Next
            Return lines.ToArray()
        Catch ex As Exception
            Return {New Tree With {.ErrorStatus = -1, .ErrorInfo = ex.Message, .ErrorTrace = ex.StackTrace}}
        End Try
    End Function
End Class

<XmlType([Namespace]:=QPackServ.ServiceNamespace)>
Public Class Tree
    Public Property Line As String
    Public Property ErrorStatus As Integer
    Public Property ErrorInfo As String
    Public Property ErrorTrace As String
End Class
