Imports InfraStructure
Imports Xunit

Public Class ErrorStackTests

    ''' <summary>
    ''' Fills every field of the current entry with values built from n, with the day of the time
    ''' set to n, and then pushes the entry.
    ''' </summary>
    Private Shared Sub PushEntry(ByVal oErr As cErr, ByVal n As Integer)
        oErr.ClassName = "Class" & n
        oErr.MethodName = "Method" & n
        oErr.Description = "Description" & n
        oErr.Number = n
        oErr.UserDesc = "User" & n
        oErr.Time = New Date(2026, 1, n)
        oErr.Push()
    End Sub

    <Fact>
    Public Sub PushedEntriesReadBackInOrder()
        Dim oErr As New cErr
        Assert.True(oErr.isEmpty)
        PushEntry(oErr, 1)
        PushEntry(oErr, 2)
        Assert.Equal(2, CInt(oErr.getNoOfErr))
        ' ReadNextErr and the default indexer both read by 1-based position from the oldest entry
        ' and remove nothing.
        Assert.Equal("Method1", oErr.ReadNextErr(1).mMethodName)
        Assert.Equal("Description2", oErr(2).mDescription)
        ' pop removes entries from the newest down: 2, then 1.
        Assert.Equal(2, oErr.pop.mNumber)
        Assert.Equal("Class1", oErr.pop.mClassName)
        Assert.True(oErr.isEmpty)
        PushEntry(oErr, 3)
        oErr.Clear()
        Assert.Equal(0, CInt(oErr.getNoOfErr))
    End Sub

    <Fact>
    Public Sub LogFileHoldsEachEntrysFields()
        Dim oErr As New cErr
        oErr.LogFilePath = IO.Path.GetTempFileName()
        ' GetTempFileName creates the file, so deleting it lets WriteLogFile create it and begin
        ' with the "created" line.
        IO.File.Delete(oErr.LogFilePath)
        PushEntry(oErr, 1)
        PushEntry(oErr, 2)
        Dim LogMng As New cLogManager
        LogMng.WriteLogFile(oErr)
        ' Both calls write all entries, as the loop and the newest-first check below show. The
        ' count afterwards shows that neither call removed any entry.
        LogMng.PopLogFile(oErr)
        Dim text As String = IO.File.ReadAllText(oErr.LogFilePath)
        Assert.StartsWith("Log file created at: ", text)
        Assert.Contains("Log file opened at: ", text)
        For n As Integer = 1 To 2
            ' CStr formats the time with the current culture, the same way the log writer's output
            ' is matched here.
            Assert.Contains("CLASS/MODULE/FORM NAME: Class" & n & vbCrLf & "PROCEDURE NAME: Method" & n & vbCrLf &
                            "ERROR DESCRIPTION: Description" & n & vbCrLf & "ERROR NUMBER: " & n & vbCrLf &
                            "USER DEFINED MESSAGE: User" & n & vbCrLf & "DATE & TIME: " & CStr(New Date(2026, 1, n)), text)
        Next
        ' Each call writes the entries from the newest down.
        Assert.True(text.IndexOf("Class2") < text.IndexOf("Class1"))
        Assert.Equal(2, CInt(oErr.getNoOfErr))
        IO.File.Delete(oErr.LogFilePath)
    End Sub

End Class

Public Class ConnectionTests

    Private Shared Function ConnString(ByVal dbType As String, ByVal accessType As String) As String
        Dim oErr As New cErr
        ' Only builds the connection, with placeholder values, and returns its string without
        ' opening it.
        Return New cConnection().GetConn("db1", "user1", "pwd1", "server1", dbType, "dsn1", accessType, oErr).ConnectionString
    End Function

    <Fact>
    Public Sub ConnectionStringsOfEachDatabaseType()
        Assert.Equal("Provider=SQLOLEDB.1;password=pwd1;Persist Security Info=True;User ID=user1;Initial Catalog=db1;Data Source=server1", ConnString("SQLSERVER", "ADO"))
        Assert.Equal("Provider=Microsoft.Jet.OLEDB.4.0;Data Source= db1", ConnString("ACCESS", "ADO"))
        Assert.Equal("Driver=MSDAORA;User ID =user1;Password=pwd1;Initial Catalog=db1;Data Source=server1", ConnString("ORACLE", "ADO"))
        Assert.Equal("DSN=dsn1;db=db1;Uid=user1;Pwd=pwd1", ConnString("SQLSERVER", "ODBC"))
        ' An unrecognized database type gives an empty connection string.
        Assert.Equal("", ConnString("SYBASE", "ADO"))
    End Sub

    <Fact>
    Public Sub SqlServerConnectionOpensOnTheLocalDatabase()
        ' Opens with the settings from qpack.xml through the same GetConn call the programs use.
        Dim conn As ADODB.Connection = TestDb.Open()
        Assert.Equal(ADODB.ObjectStateEnum.adStateOpen, conn.State)
        conn.Close()
        Assert.Equal(ADODB.ObjectStateEnum.adStateClosed, conn.State)
    End Sub
End Class
