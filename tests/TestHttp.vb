Imports System.Net

''' <summary>
''' Requests to the web applications that tests/run.sh serves on this machine.
''' </summary>
Public Module TestHttp
    Public Class Answer
        Public Status As Integer
        Public Location As String
        Public Refresh As String
        Public Body As String
    End Class

    ''' <summary>The address of a site: QPACK_PREVIEW_URL, QPACK_APP_URL, ... or the default port.</summary>
    Public Function Site(ByVal name As String, ByVal port As Integer) As String
        Dim url As String = Environment.GetEnvironmentVariable("QPACK_" & name & "_URL")
        Return If(String.IsNullOrEmpty(url), "http://127.0.0.1:" & port & "/", url)
    End Function

    ''' <summary>One request, redirects not followed, with the headers given as name, value, ...</summary>
    Public Function Send(ByVal url As String, ByVal method As String, ByVal ParamArray headers() As String) As Answer
        Dim req As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
        req.Method = method
        req.AllowAutoRedirect = False
        If method = "POST" Then req.ContentLength = 0
        For i As Integer = 0 To headers.Length - 1 Step 2
            req.Headers.Add(headers(i), headers(i + 1))
        Next
        Dim resp As HttpWebResponse
        Try
            resp = CType(req.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            resp = CType(ex.Response, HttpWebResponse)
        End Try
        Using reader As New IO.StreamReader(resp.GetResponseStream())
            Return New Answer With {.Status = CInt(resp.StatusCode), .Location = resp.Headers("Location"),
                                    .Refresh = resp.Headers("Refresh"), .Body = reader.ReadToEnd()}
        End Using
    End Function
End Module
