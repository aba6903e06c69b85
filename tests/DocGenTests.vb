Imports QpackDocGen
Imports Xunit

''' <summary>
''' A tree of version 1 under root 20: 21 and 24, and 22, 23 under 21. User 7 (carol) has a DocGen
''' XML with a node section and a filter section.
''' </summary>
Public Class DocGenTests

    ''' <summary>
    ''' Object 21's description is stored as this RTF markup;
    ''' DocumentHoldsTitleContentsAndNumberedSections expects it in the page as HTML, with the bold
    ''' run turned into a strong element, and no "\rtf" left over.
    ''' </summary>
    Private Const Rtf As String = "{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20 Hello \b bold\b0 world\par}"

    ''' <summary>
    ''' Builds one section element of the DocGen XML: the same fixed child elements for every
    ''' section (numbered, view version 1, project 1, Preview True), followed by the type-specific
    ''' settings passed in extra. Other tests edit the stored XML by exact text, such as
    ''' "&lt;Preview&gt;True&lt;/Preview&gt;", so these fragments must keep their exact spelling.
    ''' </summary>
    Private Shared Function Section(ByVal id As Integer, ByVal type As String, ByVal header As String, ByVal extra As String) As String
        Return "<section id=""" & id & """><header>" & header & "</header><type>" & type & "</type><value></value><isNumbered>1</isNumbered>" &
               "<ViewVersion>1</ViewVersion><projectID>1</projectID><solutionID>0</solutionID><Preview>True</Preview><gotoitem></gotoitem>" & extra & "</section>"
    End Function

    ''' <summary>
    ''' Section 1 is a node section that prints the tree under object 20 to level 3. Section 2 is a
    ''' filter section that prints the REQ items of filter 31. Tests later replace
    ''' "&lt;level&gt;3&lt;/level&gt;", "&lt;itemTypesToPrint&gt;REQ&lt;" and
    ''' "&lt;Preview&gt;True&lt;/Preview&gt;" in the stored copy, so changing these strings breaks
    ''' those tests.
    ''' </summary>
    Public Shared ReadOnly DocXml As String =
        "<DocGen><General><CssFileName></CssFileName><docTitle>Carol's plan -- draft</docTitle><TOCTitle>Contents</TOCTitle><docType>html</docType></General>" &
        Section(1, "node", "Tree", "<level>3</level><sourceID>20</sourceID><ENTITY>0</ENTITY>") &
        Section(2, "filter", "Open items", "<filterID>31</filterID><itemTypesToPrint>REQ</itemTypesToPrint>") &
        "</DocGen>"

    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test starts from freshly loaded rows, and
    ''' the edits one test makes never reach another.
    ''' </summary>
    Public Sub New()
        LoadData()
    End Sub

    ''' <summary>
    ''' This is shared so that PreviewSiteTests can load the same data. Single quotes in the XML are
    ''' doubled to fit the SQL string literal, because the title contains an apostrophe. Object 20
    ''' is its own parent in objects_ver_view, which makes it the root. The obj_order values, 1 for
    ''' objects 21 and 22 and 2 for objects 23 and 24, set the order among siblings that gives the
    ''' numbers 1., 1.1., 1.2. and 2.
    ''' </summary>
    Public Shared Sub LoadData()
        TestDb.BaseData("update users set user_preview = '" & DocXml.Replace("'", "''") & "' where id = 7",
                    "insert into filters (id, project_id, filter_name, filter_type, filter_xml) values (31, 1, 'Open items', 0, '<Filter></Filter>')",
                    "insert into objects (id, project_id, obj_key, obj_type, obj_name, obj_description, obj_status, obj_version, obj_order) values " &
                    "(1, 1, 'PROJECT-1', 'PROJECT', 'Shop', '', 'NEW', 1, 0), (20, 1, 'PRD-20', 'PRD', 'Product', '', 'NEW', 1, 0), (21, 1, 'REQ-21', 'REQ', 'Login', '" & Rtf & "', 'NEW', 1, 1)," &
                    "(22, 1, 'REQ-22', 'REQ', 'Password', 'pw', 'NEW', 1, 1), (23, 1, 'REQ-23', 'REQ', 'Token', 'tk', 'NEW', 1, 2)," &
                    "(24, 1, 'REQ-24', 'REQ', 'Logout', 'lo', 'NEW', 1, 2)",
                    "insert into objects_ver_view (id, view_version, original_id, parent_original_id, action_type) values " &
                    "(20, 1, 20, 20, 'FILL'), (21, 1, 21, 20, 'FILL'), (22, 1, 22, 21, 'FILL'), (23, 1, 23, 21, 'FILL'), (24, 1, 24, 20, 'FILL')")
    End Sub

    <Fact>
    Public Sub NodeDataComesInTreeOrder()
        Dim order As String = ""
        Dim main As New cMain()
        ' Points cMain at the parent of the test output directory, with a trailing slash. TestDb
        ' reads qpack.xml from that same folder.
        main.SetAppLocation(IO.Directory.GetParent(AppDomain.CurrentDomain.BaseDirectory).Parent.FullName & "/")
        ' Arguments are version 1, source object 20 and limit level 3. The order string is passed
        ' by reference and filled as comma-separated entries, and only the part of each entry
        ' before the colon is compared.
        Dim rs As ADODB.Recordset = main.Get_Node_Data(1, 20, 3, 0, order)
        Assert.NotNull(rs)
        Assert.Equal(5, rs.RecordCount)
        ' Depth-first order: the root, then 21 and its children 22 and 23 in obj_order, then 24.
        Assert.Equal({"20", "21", "22", "23", "24"}, order.Split(","c).Select(Function(s) s.Split(":"c)(0)).ToArray())
        ' A root whose parent is not in the version is kept.
        TestDb.Exec("update objects_ver_view set parent_original_id = 99 where id = 20")
        ' Once the root's parent points at 99, a call with level 0 returns one record, the root
        ' itself. The changed row is reloaded by the next test's constructor.
        Assert.Equal(1, main.Get_Node_Data(1, 20, 0, 0, order).RecordCount)
    End Sub

    <Fact>
    Public Sub DocumentHoldsTitleContentsAndNumberedSections()
        Dim userName As String = ""
        ' The user's name comes back through the second, by-reference argument.
        Dim html As String = New cDocGenMain().GenerateDoc(7, userName)
        Assert.Equal("carol", userName)
        Assert.Contains(">Carol's plan -- draft</p>", html)
        Assert.Contains(">Contents</a>", html)
        ' A contents entry for an item in the node section links to the item's key, and its text
        ' is the number, two spaces, the name, four spaces and the key in brackets.
        Assert.Contains("href=""#REQ-22"">1.1.  Password    [REQ-22]</a>", html)
        ' Items of the filter section, which is the second section, are numbered 2.x, and their
        ' links use the number and name instead of the key.
        Assert.Contains("<li><a href=""#2.1. Login"">2.1. Login</a>", html)
        Dim calls As String() = {"setSection(21, 1, ""REQ-21"", ""1."", ""TRUE"", ""Login"")", "setSection(22, 1, ""REQ-22"", ""1.1."", ""TRUE"", ""Password"")",
                                 "setSection(23, 1, ""REQ-23"", ""1.2."", ""TRUE"", ""Token"")", "setSection(24, 1, ""REQ-24"", ""2."", ""TRUE"", ""Logout"")"}
        ' Ordering by position and filtering by presence give the same sequence only when all four
        ' calls are present in this order. A missing call has IndexOf -1, so it sorts first in one
        ' sequence and is dropped from the other, and the assertion fails.
        Assert.Equal(calls.OrderBy(Function(c) html.IndexOf(c)), calls.Where(Function(c) html.Contains(c)))
        ' The RTF description of Login comes out as HTML.
        Assert.Contains("Hello <strong>bold</strong>", html)
        Assert.DoesNotContain("\rtf", html)
    End Sub

    <Fact>
    Public Sub NumbersPastNineAndDetailedSections()
        ' Login gets ten more children, the last of them one of its own; Logout loses its description.
        TestDb.Exec("insert into objects (id, project_id, obj_key, obj_type, obj_name, obj_status, obj_version, obj_order) " &
                    "select n, 1, 'REQ-' || n, 'REQ', 'Item ' || n, 'NEW', 1, n - 98 from generate_series(101, 111) n",
                    "insert into objects_ver_view (id, view_version, original_id, parent_original_id, action_type) " &
                    "select n, 1, n, case n when 111 then 110 else 21 end, 'FILL' from generate_series(101, 111) n",
                    "update objects set obj_description = null where id = 24",
                    "update users set user_preview = replace(user_preview, '<Preview>True</Preview>', '<Preview>False</Preview>" & DetailFlags & "') where id = 7")
        ' The overload without the user name argument.
        Dim html As String = New cDocGenMain().GenerateDoc(7)
        ' Items 101 to 110 get obj_order 3 to 12 under Login, after 22 and 23, so 110 is the
        ' twelfth child. This shows that numbering counts past nine as 1.12.
        Assert.Contains("setSection(110, 1, ""REQ-110"", ""1.12."",", html)
        ' Item 111 is the only child of 110, so it is numbered one level deeper.
        Assert.Contains("setSection(111, 1, ""REQ-111"", ""1.12.1."",", html)
        ' Logout still gets its setSection call with number 2. although its description is now
        ' null.
        Assert.Contains("setSection(24, 1, ""REQ-24"", ""2."",", html)
    End Sub

    <Fact>
    Public Sub FilterSectionWithNoItemsOfItsTypesPrintsNone()
        ' No object of type MR exists in this data, so the filter section selects nothing.
        TestDb.Exec("update users set user_preview = replace(user_preview, '<itemTypesToPrint>REQ<', '<itemTypesToPrint>MR<') where id = 7")
        Dim html As String = New cDocGenMain().GenerateDoc(7)
        Assert.DoesNotContain("Error Caught", html)
        ' The filter section prints no entries. The node section below still prints as usual.
        Assert.DoesNotContain("2.1. Login", html)
        Assert.Contains("setSection(21, 1, ""REQ-21"", ""1."",", html)
    End Sub

    ''' <summary>
    ''' Every detail and property flag set to False. The SQL replace puts these right after
    ''' "&lt;Preview&gt;False&lt;/Preview&gt;" in both sections, because both contain the Preview
    ''' text.
    ''' </summary>
    Private Const DetailFlags As String = "<Details>False</Details><Defects>False</Defects><Attachments>False</Attachments><History>False</History>" &
        "<Relations>False</Relations><Prop_Key>False</Prop_Key><Prop_Category>False</Prop_Category><Prop_Status>False</Prop_Status>" &
        "<Prop_StartDate>False</Prop_StartDate><Prop_EE>False</Prop_EE><Prop_TargetVersion>False</Prop_TargetVersion>" &
        "<Prop_Priority>False</Prop_Priority><Prop_DueDate>False</Prop_DueDate><Prop_AssignedTo>False</Prop_AssignedTo>"

    <Fact>
    Public Sub DocumentErrorsAreReportedInThePage()
        Dim gen As New cDocGenMain()
        ' docgen.log sits in the same parent folder that qpack.xml is read from.
        Dim log As String = IO.Path.Combine(IO.Directory.GetParent(AppDomain.CurrentDomain.BaseDirectory).Parent.FullName, "docgen.log")
        ' Remembers the current length of the log, so that only the text this test appends is
        ' examined.
        Dim logged As Long = If(IO.File.Exists(log), New IO.FileInfo(log).Length, 0)
        ' No user row with id 99 exists.
        Assert.Contains("<b>Error Message: </b>Not Found data in user (Id=99)", gen.GenerateDoc(99))
        ' The log holds the error itself, not a failure of its own handler.
        Dim added As String = IO.File.ReadAllText(log).Substring(CInt(logged))
        Assert.Contains("Not Found data in user (Id=99)", added)
        ' Shows that the error handler wrote the error itself and did not fail with a null
        ' reference while writing it.
        Assert.DoesNotContain("Object reference not set", added)
        ' User 6 exists, but BaseData gives it no user_preview XML, so a different message comes
        ' back.
        Assert.Contains("<b>Error Message: </b>User not found!", gen.GenerateDoc(6))
        ' A section missing one of its settings is logged by the lookup that missed it.
        logged = New IO.FileInfo(log).Length
        TestDb.Exec("update users set user_preview = replace(user_preview, '<level>3</level>', '') where id = 7")
        Assert.Contains("Error Caught", gen.GenerateDoc(7))
        ' The log names the failed lookup: the SectionParams group and the level setting.
        Assert.Contains("note:Failed in get XML value for SectionParams, level", IO.File.ReadAllText(log).Substring(CInt(logged)))
        ' Puts the level setting back, before sourceID, so the next step runs with a complete node
        ' section.
        TestDb.Exec("update users set user_preview = replace(user_preview, '<sourceID>', '<level>3</level><sourceID>') where id = 7")
        ' A tree with no items gives its own message rather than a null reference.
        TestDb.Exec("delete from objects_ver_view where id >= 20")
        ' All tree rows are deleted, so generation reports the version, source and limit level it
        ' searched with.
        Assert.Contains("<b>Error Message: </b>No found any data (Ver: 1 SourceID: 20 LimitLevel: 3)", gen.GenerateDoc(7))
    End Sub
End Class
