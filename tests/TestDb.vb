Imports System.Xml

''' <summary>
''' The test database: the settings that the programs read from qpack.xml, and a way to load rows.
''' </summary>
Public Module TestDb
    Private ReadOnly Settings As XmlDocument = LoadSettings()

    Private Function LoadSettings() As XmlDocument
        Dim doc As New XmlDocument
        doc.Load(IO.Path.Combine(IO.Directory.GetParent(AppDomain.CurrentDomain.BaseDirectory).Parent.FullName, "qpack.xml"))
        Return doc
    End Function

    Public Function Param(ByVal name As String) As String
        Return Settings.SelectSingleNode("/root/DB/Param[@Name='" & name & "']/@Value").Value
    End Function

    ''' <summary>An open connection made the way the programs make theirs.</summary>
    Public Function Open() As ADODB.Connection
        Dim oErr As New InfraStructure.cErr
        Dim conn As ADODB.Connection = New InfraStructure.cConnection().GetConn(Param("DB"), Param("User"), Param("Pass"), Param("Server"), "SQLSERVER", "", "ADO", oErr)
        conn.Open()
        Return conn
    End Function

    ''' <summary>Runs statements of test data.</summary>
    Public Sub Exec(ByVal ParamArray statements() As String)
        Dim conn As ADODB.Connection = Open()
        Dim cmd As New ADODB.Command With {.ActiveConnection = conn}
        For Each sql As String In statements
            cmd.CommandText = sql
            cmd.Execute()
        Next
        conn.Close()
    End Sub

    ''' <summary>The first column of the first row of a query.</summary>
    Public Function Scalar(ByVal sql As String) As Object
        Dim conn As ADODB.Connection = Open()
        Dim rs As New ADODB.Recordset
        rs.Open(sql, conn)
        Scalar = If(rs.EOF, Nothing, rs.Fields(0).Value)
        conn.Close()
    End Function
End Module
