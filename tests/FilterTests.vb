Imports QpackDocGen
Imports Xunit

''' <summary>
''' Filter 31 lists the requirements of project 1; filter 32 its defects.
''' </summary>
Public Class FilterTests

    Public Sub New()
        LoadData()
    End Sub

    Public Shared Sub LoadData()
        ' Defect 50 is attached to object 41 in version 1. The sys_grid_columns rows define the
        ' table columns: grid grdObjects of frmSMSearch for filter 31, which has filter type 0,
        ' and grid grdDefects of Main for filter 32, which has filter type 1. Filter 31 selects
        ' the REQ item type.
        TestDb.BaseData("insert into objects (id, project_id, obj_key, obj_type, obj_name, obj_status, obj_category, obj_version) values " &
                    "(1, 1, 'PROJECT-1', 'PROJECT', 'Shop', 'NEW', '', 1), (40, 1, 'REQ-40', 'REQ', 'Cart', 'NEW', 'FUNC', 1), (41, 1, 'REQ-41', 'REQ', 'Pay', 'DONE', 'FUNC', 1), (42, 1, 'REQ-42', 'REQ', '<b>Gift</b> & card', 'NEW', 'FUNC', 1)",
                    "insert into objects_ver_view (id, view_version, original_id, parent_original_id, action_type) values " &
                    "(1, 1, 1, 1, 'FILL'), (40, 1, 40, 1, 'FILL'), (41, 1, 41, 1, 'FILL'), (42, 1, 42, 1, 'FILL')",
                    "insert into defects (id, defect_key, defect_name, defect_status) values (50, 'DEFECT-50', 'Crash on pay', 'OPEN')",
                    "insert into defects_ver_view (id, obj_id, view_version, action_type) values (50, 41, 1, 'FILL')",
                    "insert into sys_grid_columns (frm_name, grd_name, grd_column_name, col_caption, col_show, grid_order) values " &
                    "('frmSMSearch', 'grdObjects', 'obj_name', 'Name', 'Y', 1), ('frmSMSearch', 'grdObjects', 'obj_status', 'Status', 'Y', 2)," &
                    "('Main', 'grdDefects', 'defect_name', 'Defect', 'Y', 1), ('Main', 'grdDefects', 'defect_status', 'State', 'Y', 2)",
                    "insert into filters (id, project_id, filter_name, filter_type, filter_xml) values " &
                    "(31, 1, 'Open items', 0, '<Filter><Field Name=""Item Type""><Search ID=""1"" PID=""0"">REQ</Search></Field></Filter>'), (32, 1, 'Defects', 1, '<Filter></Filter>')")
    End Sub

    <Fact>
    Public Sub ObjectsFilterTable()
        ' The header row takes col_caption in grid_order order, and each cell has a Silver
        ' background.
        Dim html As String = New gFunctions().GetHTMLFilter(31, 1, True)
        Assert.Contains("<TR><TH style=""background-color: Silver"">Name</TH><TH style=""background-color: Silver"">Status</TH></TR>", html)
        Assert.Contains("<TR><TD>Cart</TD><TD>NEW</TD></TR>", html)
        Assert.Contains("<TR><TD>Pay</TD><TD>DONE</TD></TR>", html)
        ' Stored text is shown as text, not as markup.
        Assert.Contains("<TR><TD>&lt;b&gt;Gift&lt;/b&gt; &amp; card</TD><TD>NEW</TD></TR>", html)
    End Sub

    <Fact>
    Public Sub DefectsFilterTable()
        ' A filter of type 1 lists defects under the grdDefects captions.
        Dim html As String = New gFunctions().GetHTMLFilter(32, 1, True)
        Assert.Contains("<TR><TH style=""background-color: Silver"">Defect</TH><TH style=""background-color: Silver"">State</TH></TR>", html)
        Assert.Contains("<TR><TD>Crash on pay</TD><TD>OPEN</TD></TR>", html)
    End Sub

    <Fact>
    Public Sub UnknownFilterIsNotFound()
        ' An id with no filter row gives this exact text rather than a table.
        Assert.Equal("Filter not found!", New gFunctions().GetHTMLFilter(99, 1, True))
    End Sub
End Class
