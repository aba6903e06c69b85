' Builds an ADO connection object for SQL Server, Access or Oracle through an OLE DB provider, or
' for an ODBC data source through a DSN, and returns it without opening it. Errors are not thrown
' to the caller; they are recorded on the caller's cErr and pushed onto its stack.
Option Explicit On

<System.Runtime.InteropServices.ProgId("cConnection_NET.cConnection")> Public Class cConnection

    ''' <summary>
    ''' Each GetConn call replaces this with a new object and returns a reference to it.
    ''' </summary>
    Private CONNobj As adodb.Connection

    Public Function GetConn(ByRef db As String, ByRef UserName As String, ByRef password As String, ByRef server As String, ByRef dbType As String, ByRef strDSN As String, ByRef accessType As String, ByRef oErr As cErr) As adodb.Connection

        On Error GoTo errHandler


        CONNobj = New adodb.Connection
        With CONNobj
            ' Set before the connection string, so every connection returned uses client-side
            ' cursors whatever the provider.
            .CursorLocation = adodb.CursorLocationEnum.adUseClient
        End With

        ' Matching is exact and case-sensitive; an unknown accessType or dbType leaves
        ' ConnectionString empty, and the object is still returned.
        If accessType = "ADO" Then
            If dbType = "SQLSERVER" Then
                CONNobj.ConnectionString = "Provider=SQLOLEDB.1;password=" & password & ";Persist Security Info=True;User ID=" & UserName & ";Initial Catalog=" & db & ";Data Source=" & server & ""
            ElseIf dbType = "ACCESS" Then
                CONNobj.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & db & ""
            ElseIf dbType = "ORACLE" Then
                CONNobj.ConnectionString = "Driver=MSDAORA;User ID =" & UserName & ";Password=" & password & ";Initial Catalog=" & db & ";Data Source=" & server & ""
            End If
        ElseIf accessType = "ODBC" Then
            CONNobj.ConnectionString = "DSN=" & strDSN & ";db=" & db & ";Uid=" & UserName & ";Pwd=" & password & ""
        End If

        GetConn = CONNobj

errHandler:


        ' Also reached by fall-through on success, where Err.Number is 0 and nothing is pushed.
        If Err.Number <> 0 Then

            oErr.ClassName = "clsConnection "
            oErr.Description = Err.Description
            oErr.UserDesc = "Fail to get connection: " & vbCrLf & "sever: " & server & vbCrLf & "DB: " & db & vbCrLf & "User: " & UserName & vbCrLf & "Pwd: ****" & vbCrLf
            oErr.MethodName = "GetODBCConn "
            oErr.Number = Err.Number
            oErr.Severity = MsgBoxStyle.Critical
            oErr.Push()

        End If

    End Function

    Private Sub Class_Terminate_Renamed()

        CONNobj = Nothing

    End Sub


End Class
