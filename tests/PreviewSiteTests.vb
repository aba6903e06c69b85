Imports Xunit

''' <summary>
''' 002 Preview, served on this machine: the document of a user and the object handler.
''' </summary>
Public Class PreviewSiteTests
    ''' <summary>
    ''' Uses QPACK_PREVIEW_URL when it is set, and port 8002 on this machine otherwise.
    ''' </summary>
    Private ReadOnly Url As String = TestHttp.Site("PREVIEW", 8002)

    Public Sub New()
        ' Each test reloads the DocGenTests data, with user 7's document XML.
        DocGenTests.LoadData()
    End Sub

    <Fact>
    Public Sub WaitScreenThenTheWrittenDocument()
        Dim wait As TestHttp.Answer = TestHttp.Send(Url & "Default.aspx?UserID=7", "GET")
        Assert.Equal(200, wait.Status)
        ' The first request gets a wait page with Refresh 1 while the document is being generated.
        Assert.Equal("1", wait.Refresh)
        Assert.Contains("In Progress", wait.Body)
        ' Another user's request meanwhile gets no redirect to carol's document.
        Assert.Null(TestHttp.Send(Url & "Default.aspx?UserID=6", "GET").Location)
        Dim moved As TestHttp.Answer = TestHttp.Send(Url & "Default.aspx?UserID=7", "GET")
        Assert.Equal(302, moved.Status)
        ' The next request by user 7 redirects to a generated file named QPackDoc followed by
        ' digits, under that user's folder.
        Assert.Matches("^/Users/carol/QPackDoc\d+\.Html$", moved.Location)
        ' The leading slash is dropped because Url already ends with one.
        Dim doc As String = TestHttp.Send(Url & moved.Location.Substring(1), "GET").Body
        Assert.Contains("setSection(21, 1, ""REQ-21"", ""1."", ""TRUE"", ""Login"")", doc)
    End Sub

    <Fact>
    Public Sub MissingOrNonNumericUserIdGivesTheErrorText()
        ' Both a missing and a non-numeric UserID give the same error text.
        For Each query As String In {"", "?UserID=abc"}
            Dim page As TestHttp.Answer = TestHttp.Send(Url & "Default.aspx" & query, "GET")
            Assert.Contains("<b>Error Caught in Document Generator</b>", page.Body)
            Assert.Contains("<b>Error Message: </b>User id is not valid", page.Body)
        Next
    End Sub

    <Fact>
    Public Sub HandlerLocksReadsSavesAndUnlocks()
        Dim handler As String = Url & "HandleObject.ashx"
        ' TestHttp.Send sends these name and value pairs as request headers with an empty body:
        ' the action, user 5, object 21 and version 1, followed by any extra pairs.
        Dim ask = Function(action As String, more() As String) TestHttp.Send(handler, "POST", {"action", action, "UserID", "5", "ID", "21", "Version", "1"}.Concat(more).ToArray()).Body
        Assert.Equal("True", ask("Lock", {}))
        Assert.Equal("True|", ask("Status", {}))
        Assert.Equal(5, CInt(TestDb.Scalar("select lock_user from objects where id = 21")))
        Assert.Equal("False|Login", ask("GetField", {"Field", "obj_name"}))
        ' Fields 0 goes with the single header Field0. Unlock below passes -1 and no Field
        ' headers.
        Assert.Equal("True", ask("Save", {"Fields", "0", "Field0", "obj_description-+-+-<p>New &amp; better</p>"}))
        ' The description is stored exactly as posted, with the entity left in place.
        Assert.Equal("<p>New &amp; better</p>", TestDb.Scalar("select obj_description from objects where id = 21"))
        Assert.Equal("True", ask("Unlock", {"Fields", "-1"}))
        Assert.Equal("False|", ask("Status", {}))
        ' After Unlock, Status answers False| and lock_user is back to 0.
        Assert.Equal(0, CInt(TestDb.Scalar("select lock_user from objects where id = 21")))
    End Sub
End Class
