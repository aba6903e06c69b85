Option Explicit On

''' <summary>
''' Data layer of the message box: reads one row of the messages table SYS_OL_MESSAGES.
''' </summary>
Friend Class cERRDL

    ''' <summary>
    ''' Returns the message of that id and language, or an empty VO when there is none. The callers
    ''' pass empty strings for the last two arguments; they are not read.
    ''' </summary>
    Public Function get_sys_ol_messages_byPK(ByVal msg_id As Integer, ByVal msg_Language As Integer, ByVal oConn As ADODB.Connection, ByVal sReserved1 As String, ByVal sReserved2 As String) As csys_ol_messagesVO
        Dim cmd As New ADODB.Command
        Dim rs As ADODB.Recordset
        Dim VO As New csys_ol_messagesVO
        cmd.ActiveConnection = oConn
        cmd.CommandText = "select msg_id, msg_language, msg_caption, msg_const, msg_severe, msg_style, msg_text from SYS_OL_MESSAGES where msg_id = ? and msg_language = ?"
        rs = cmd.Execute(, New Object() {msg_id, msg_Language})
        If Not rs.EOF Then
            VO.msg_id = rs.Fields("msg_id").Value
            VO.msg_Language = rs.Fields("msg_language").Value
            VO.msg_caption = HandleNullVar(rs.Fields("msg_caption").Value)
            VO.msg_const = HandleNullVar(rs.Fields("msg_const").Value)
            VO.msg_severe = HandleNullNum(rs.Fields("msg_severe").Value)
            VO.msg_style = HandleNullNum(rs.Fields("msg_style").Value)
            VO.msg_text = HandleNullVar(rs.Fields("msg_text").Value)
        End If
        get_sys_ol_messages_byPK = VO
    End Function

End Class
