Imports Xunit

''' <summary>
''' 004 App, served on this machine: the document, the object handler and the filter table.
''' </summary>
Public Class AppSiteTests
    Private ReadOnly Url As String = TestHttp.Site("APP", 8004)

    Public Sub New()
        DocGenTests.LoadData()
    End Sub

    <Fact>
    Public Sub PreviewWaitScreenThenTheWrittenDocument()
        ' The first request for user 7 gets the waiting page and one for user 6 gets no redirect;
        ' only the next request for user 7 is sent on to the written document.
        Assert.Contains("In Progress", TestHttp.Send(Url & "Preview.aspx?UserID=7", "GET").Body)
        Assert.Null(TestHttp.Send(Url & "Preview.aspx?UserID=6", "GET").Location)
        Dim moved As TestHttp.Answer = TestHttp.Send(Url & "Preview.aspx?UserID=7", "GET")
        Assert.Matches("^/Users/carol/QPackDoc\d+\.Html$", moved.Location)
        ' Url ends in a slash, so the Location's leading slash is dropped before joining; the
        ' document must carry the section call for object 24, Logout.
        Assert.Contains("setSection(24, 1, ""REQ-24"", ""2."", ""TRUE"", ""Logout"")", TestHttp.Send(Url & moved.Location.Substring(1), "GET").Body)
    End Sub

    <Fact>
    Public Sub HandlerActsForTheUserInTheHeader()
        ' Form fields go as name/value pairs: each call acts for user 6 on object 22, version 1,
        ' with any extra pairs appended.
        Dim ask = Function(action As String, more() As String) TestHttp.Send(Url & "HandleObject.aspx", "POST", {"action", action, "UserID", "6", "ID", "22", "Version", "1"}.Concat(more).ToArray()).Body
        Assert.Equal("True", ask("Lock", {}))
        Assert.Equal(6, CInt(TestDb.Scalar("select lock_user from objects where id = 22")))
        ' Field0 carries the column name and its new value joined by -+-+-.
        Assert.Equal("True", ask("Save", {"Fields", "0", "Field0", "obj_description-+-+-saved by bob"}))
        Assert.Equal("True", ask("Unlock", {"Fields", "-1"}))
        Assert.Equal("saved by bob", TestDb.Scalar("select obj_description from objects where id = 22"))
        ' Unlock sets lock_user back to 0, and the saved description stays.
        Assert.Equal(0, CInt(TestDb.Scalar("select lock_user from objects where id = 22")))
    End Sub

    <Fact>
    Public Sub FilterTableAndItsErrorText()
        ' The filter data is loaded on top of the document data; filter 31 in version 1 lists Cart
        ' as NEW.
        FilterTests.LoadData()
        Dim table As String = TestHttp.Send(Url & "tblFilter.aspx?FID=31&VID=1", "GET").Body
        Assert.Contains("<TR><TD>Cart</TD><TD>NEW</TD></TR>", table)
        ' Without VID the page returns its error text in place of a table.
        Dim missing As String = TestHttp.Send(Url & "tblFilter.aspx?FID=31", "GET").Body
        Assert.Contains("<b>Error Message: </b>The version id not found", missing)
    End Sub
End Class
