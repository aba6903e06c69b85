''' <summary>
''' Shows InfraStructure's message box twice and prints the button clicked each time: a question
''' given as text, then message 1 of the messages table, with its #0 filled.
''' </summary>
Module Program
    <STAThread>
    Sub Main()
        Dim oErr As New InfraStructure.cErr
        oErr.LogFilePath = IO.Path.Combine(IO.Path.GetTempPath(), "InfraStructureExample.log")
        Console.WriteLine("pop_OlMsg_const: " & oErr.pop_OlMsg_const("Save the changes?", MsgBoxStyle.Question, MsgBoxStyle.YesNo).ToString())

        ' The messages table is read from the database that qpack.xml names.
        Dim settings As New Xml.XmlDocument
        settings.Load(IO.Path.Combine(IO.Directory.GetParent(AppDomain.CurrentDomain.BaseDirectory).Parent.FullName, "qpack.xml"))
        Dim param = Function(name As String) settings.SelectSingleNode("/root/DB/Param[@Name='" & name & "']/@Value").Value
        Dim conn As ADODB.Connection = New InfraStructure.cConnection().GetConn(param("DB"), param("User"), param("Pass"), param("Server"), "SQLSERVER", "", "ADO", oErr)
        conn.Open()
        oErr.DBConn = conn
        oErr.mlanguage = 1
        Console.WriteLine("pop_OlMsg_fromDB: " & oErr.pop_OlMsg_fromDB(1, New Object() {"carol"}).ToString())
        conn.Close()
    End Sub
End Module
