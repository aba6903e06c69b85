Option Explicit On

''' <summary>
''' Turns RTF text into HTML, handing the conversion on to RtfPipe.
''' </summary>
Public Class cRTF2HTML

    ''' <summary>
    ''' sOptions "+CR" ends each HTML paragraph with a line break in the output text.
    ''' </summary>
    Public Function rtf2html3(ByVal sRTF As String, ByVal sOptions As String) As String
        Dim sHtml As String = RtfPipe.Rtf.ToHtml(sRTF)
        If InStr(sOptions, "+CR") > 0 Then sHtml = Replace(sHtml, "</p>", "</p>" & vbCrLf)
        rtf2html3 = sHtml
    End Function

End Class
