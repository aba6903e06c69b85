''' <summary>
''' Defines the constants the whole program shares. These are enums for save, tree-node, grid-cell
''' and test-parameter choices; string codes for object types, statuses, reference tables, filter
''' labels and XML fragments; and numbers for screens and tabs. It also creates three shared objects
''' once for the program. Pop_Error_To_String turns the errors gathered in the shared oErr into one
''' readable trace. Several string codes in different groups hold the same text, so a value that
''' matches one constant also matches its twins. Everything is Public in a Module, so any file can
''' use these names without qualifying them.
''' </summary>
Module mConst
    ''' <summary>
    ''' At 500,000 this stays well inside the Integer range, so it compares directly with String
    ''' lengths, which are also Integer.
    ''' </summary>
    Public Const MAX_TEXT_SIZE As Integer = 500000

    ''' <summary>
    ''' Values start at 1, so a variable of this enum left at its default of 0 matches none of Save,
    ''' Lock or UnLock.
    ''' </summary>
    Public enum Main_Operation_Type
        Save = 1
        Lock = 2
        UnLock = 3
    End Enum

    ''' <summary>
    ''' DefaultFont is 0, the default of any unassigned variable of this type, so an untouched value
    ''' means the default font rather than either explicit weight.
    ''' </summary>
    Public enum NodeBold
        DefaultFont = 0
        NotBoldFont = 1
        BoldFont = 2
    End Enum

    ''' <summary>
    ''' EndOfExisting is 0 and therefore the default; a caller that never sets a position gets that
    ''' choice rather than one tied to the selected node.
    ''' </summary>
    Public enum NodePosition
        EndOfExisting = 0
        BeforeSelectedNode = 1
        AfterSelectedNode = 2
    End Enum

    ''' <summary>
    ''' Disabled is its own value, not a flag added to Checked, so a cell holds exactly one of the
    ''' three states; an unset value reads as Unchecked.
    ''' </summary>
    Public Enum CellCheckValue
        Unchecked = 0
        Checked = 1
        Disabled = 2
    End Enum

    ''' <summary>
    ''' Steps is 0 and so the default level; Level_Type.Steps.ToString() gives Steps, the same text
    ''' used in EMPTY_GRID_LEVEL_TYPE_XML.
    ''' </summary>
    Public enum Level_Type
        Steps = 0
        Test_Cases = 1
        Test_Runs = 2
    End Enum

    ''' <summary>
    ''' NoParams is 0, so a status that was never set reads as having no parameters.
    ''' </summary>
    Public Enum TestParamsCTRLStatus
        NoParams = 0
        HideGrid = 1
        ShowGrid = 2
    End Enum

    ''' <summary>
    ''' All four members are negative, running from -1 down to -4, so none of them equals zero or a
    ''' positive number held in the same variable.
    ''' </summary>
    Public Enum gSaveSelect
        Save_To_Branch = -1
        Save_To_Original = -2
        Dont_Apply_Changes = -3
        Dont_Save = -4
    End Enum

    ''' <summary>
    ''' A negative sentinel of -9999, kept apart from GET_NOTHING (-999); both fit easily in a
    ''' Short, whose range runs down to -32768.
    ''' </summary>
    Public Const GET_ALL As Short = -9999
    ''' <summary>
    ''' ALL is a prefix of the three texts below it, so a StartsWith(ALL) test matches all four;
    ''' only whole-string comparison tells them apart.
    ''' </summary>
    Public Const ALL As String = "All"
    Public Const ALL_WITH_OUT_DEFECTS As String = "All (Without Defects)"
    Public Const ALL_WITH_OUT_CLOSED As String = "All Without Closed"
    Public Const ALL_ACTIVE As String = "All Active"
    Public Const GET_NOTHING As Short = -999
    Public Const EMPTY_OBJ As String = "EMPTY"
    ''' <summary>
    ''' Add, edit and delete run from 1 to 3 and none of them uses 0, so a Short left at zero names
    ''' no operation.
    ''' </summary>
    Public Const IND_ADD As Short = 1
    Public Const IND_EDIT As Short = 2
    Public Const IND_DEL As Short = 3
    Public Const LANGUAGE As Short = 0
    Public Const PROJ_STS_ACTIVE As String = "ACTIVE"
    ''' <summary>
    ''' Its text, NOT_ACTIVE, is also the text of USER_STS_NOT_ACTIVE and LICENSETYPE_NOT_ACTIVE, so
    ''' string comparison cannot tell these three apart.
    ''' </summary>
    Public Const PROJ_STS_NOT_ACTIVE As String = "NOT_ACTIVE"
    ''' <summary>
    ''' REQ_STS_DEL shares DEL with STS_DEL and ACTIONTYPE_DEL; REQ_STS_OPEN below shares OPEN with
    ''' STS_OPEN and TEST_STATUS_OPEN.
    ''' </summary>
    Public Const REQ_STS_DEL As String = "DEL"
    Public Const REQ_STS_OPEN As String = "OPEN"
    Public Const NOT_SET As String = "NOT_SET"

    'defect status
    Public Const STS_CLOSED As String = "CLOSED"
    Public Const STS_OPEN As String = "OPEN"
    ''' <summary>
    ''' Compared as an exact string, so a stored status must carry exactly this spelling, DEFFERED,
    ''' to match.
    ''' </summary>
    Public Const STS_DEFFERED As String = "DEFFERED"
    Public Const STS_REJECTED As String = "REJECTED"
    Public Const STS_REOPEN As String = "REOPEN"
    Public Const STS_FIXED As String = "FIXED"
    Public Const STS_DEL As String = "DEL"


    'defect category
    Public Const CAT_GENERAL As String = "GENERAL"

    'cf fields
    Public Const REQ_STS_NEW As String = "NEW"

    'Types of kind of events
    Public Const DEFAULT_STATUS As String = "DEFAULT_STATUS"
    ''' <summary>
    ''' This is the display text paired with the DEFAULT_STATUS code. None of the status codes in
    ''' this module contains brackets, so this text cannot equal any of them.
    ''' </summary>
    Public Const DEFAULT_STATUS_DESCRIPTION As String = "[Default Status]"
    ''' <summary>
    ''' OBJTYPE_SOLUTION and OBJTYPE_PROJECT share their text with MAINMODE_SOLUTION and
    ''' MAINMODE_PROJECT, and OBJTYPE_USER shares its text with USERTYPE_USER, so a string holding
    ''' one of these matches both constants.
    ''' </summary>
    Public Const OBJTYPE_SOLUTION As String = "SOLUTION"
    Public Const OBJTYPE_PROJECT As String = "PROJECT"
    Public Const OBJTYPE_REQ As String = "REQ"
    Public Const OBJTYPE_TESTPLAN As String = "T_PLAN"
    Public Const OBJTYPE_TESTCASE As String = "T_CASE"
    Public Const OBJTYPE_TASK As String = "TASK"
    Public Const OBJTYPE_DEFECT As String = "DEFECT"
    Public Const OBJTYPE_FOLDER As String = "FOLDER"
    Public Const OBJTYPE_T_EXEC As String = "T_EXEC"
    Public Const OBJTYPE_T_RUN As String = "T_RUN"
    Public Const OBJTYPE_HLD As String = "HLD"
    Public Const OBJTYPE_T_UNIT As String = "T_UNIT"
    Public Const OBJTYPE_USER As String = "USER"
    Public Const OBJTYPE_OBJECT As String = "OBJECT"
    ''' <summary>
    ''' _PROJ_FOLDER, _PROJ_CR and _PROJ_MRD start with an underscore. Even so, a substring test for
    ''' FOLDER matches _PROJ_FOLDER as well as FOLDER, ACTION_FOLDER, CR_FOLDER and MR_FOLDER.
    ''' </summary>
    Public Const OBJTYPE_PROJ_FOLDER As String = "_PROJ_FOLDER"
    Public Const OBJTYPE_MODULE As String = "MODULE"
    Public Const OBJTYPE_ACTION_FOLDER As String = "ACTION_FOLDER"
    Public Const OBJTYPE_ACTION_ITEM As String = "ACTION_ITEM"
    Public Const OBJTYPE_BUSINESS_PROCESS As String = "BUSINESS_PROCESS"
    Public Const OBJTYPE_REQ_ITEM As String = "REQ_ITEM"
    Public Const OBJTYPE_REQ_HD As String = "REQ_HD"
    Public Const OBJTYPE_T_EXEC_GROUP As String = "T_EXEC_GROUP"
    Public Const OBJTYPE_CR As String = "CR"
    Public Const OBJTYPE_CR_FOLDER As String = "CR_FOLDER"
    Public Const OBJTYPE_PROJ_CR As String = "_PROJ_CR"
    Public Const OBJTYPE_PROJ_MRD As String = "_PROJ_MRD"
    Public Const OBJTYPE_MR_FOLDER As String = "MR_FOLDER"
    Public Const OBJTYPE_MR As String = "MR"
    Public Const OBJTYPE_RISK As String = "RISK"
    Public Const OBJTYPE_MRD_MANAGER As String = "MRD_MANAGER"
    Public Const OBJTYPE_MRD_PROJECT As String = "MRD_PROJECT"
    Public Const OBJTYPE_MRD_CONST_FOLDER As String = "MRD_CONST_FOLDER"
    Public Const OBJTYPE_MRD_CONSTRAINT As String = "MRD_CONSTRAINT"
    Public Const OBJTYPE_MRD_RATIONAL As String = "MRD_RATIONAL"
    Public Const OBJTYPE_MRD_GENERAL As String = "MRD_GENERAL"

    ''' <summary>
    ''' Numbered chapter codes in this module are 1 to 5 here and 7 further down, each formed as
    ''' MRD_CHAPTER_ followed by its number.
    ''' </summary>
    Public Const OBJTYPE_MRD_CHAPTER_1 As String = "MRD_CHAPTER_1"
    Public Const OBJTYPE_MRD_CHAPTER_2 As String = "MRD_CHAPTER_2"
    Public Const OBJTYPE_MRD_CHAPTER_3 As String = "MRD_CHAPTER_3"
    Public Const OBJTYPE_MRD_CHAPTER_4 As String = "MRD_CHAPTER_4"
    Public Const OBJTYPE_MRD_CHAPTER_5 As String = "MRD_CHAPTER_5"
    Public Const OBJTYPE_MRD_PERSONA As String = "MRD_PERSONA"
    Public Const OBJTYPE_MRD_PERSONA_TYPE As String = "MRD_PERSONA_TYPE"
    Public Const OBJTYPE_MRD_TARGET_CUSTOMER As String = "MRD_TARGET_CUSTOMER"
    Public Const OBJTYPE_MRD_TARGET_MARKET As String = "MRD_TARGET_MARKET"
    Public Const OBJTYPE_MRD_MR_CHAPTER As String = "MRD_MR_CHAPTER"
    Public Const OBJTYPE_MRD_SOURCE As String = "MRD_SOURCE"
    Public Const OBJTYPE_MRD_SOURCE_FOLDER As String = "MRD_SOURCE_FOLDER"
    Public Const OBJTYPE_MRD_CHAPTER_7 As String = "MRD_CHAPTER_7"
    Public Const OBJTYPE_MRD_MR_COMPONENTS As String = "MRD_MR_COMPONENTS"
    Public Const OBJTYPE_MRD_RATIONAL_FOLDER As String = "MRD_RATIONAL_FOLDER"

    ''' <summary>
    ''' Shares the text STEP with STEPGRIDTYPE_STEP.
    ''' </summary>
    Public Const OBJTYPE_STEP As String = "STEP"
    Public Const OBJTYPE_RUN_STEP As String = "RUN_STEP"

    'Template 
    Public Const TEMPLATE_TEST_STEP As String = "Test Case Step"
    Public Const TEMPLATE_TEST_RUN_STEP As String = "Test Run Step"

    'ref_tables
    Public Const REF_CONTROL_TYPE As String = "REF_CONTROL_TYPE"
    Public Const REF_OBJ_TYPE As String = "REF_OBJ_TYPE"
    Public Const REF_PRIORITY As String = "REF_PRIORITY"
    Public Const REF_T_CASE_STATUS As String = "REF_T_CASE_STATUS"
    Public Const REF_T_EXEC_STATUS As String = "REF_T_EXEC_STATUS"
    Public Const REF_T_RUN_STATUS As String = "REF_T_RUN_STATUS"
    Public Const REF_DEFECT_TYPE As String = "REF_DEFECT_TYPE"
    Public Const REF_DEFECT_STATUS As String = "REF_DEFECT_STATUS"
    Public Const REF_REQ_STATUS As String = "REF_REQ_STATUS"
    Public Const REF_DEFECT_CATEGORY As String = "REF_DEFECT_CAT"
    Public Const REF_T_EXEC_CAT As String = "REF_T_EXEC_CAT"

    Public Const REF_ALL_USERS As String = "REF_ALL_USERS"
    Public Const REF_PROJECT_USERS As String = "REF_PROJECT_USERS"
    Public Const REF_EXEC_HISTORY_GRID_LEVEL As String = "REF_EXEC_HISTORY_GRID_LEVEL"
    Public Const REF_EDIT_TYPE As String = "REF_EDIT_TYPE"
    Public Const REF_LINK_TYPE As String = "REF_LINK_TYPE"
    Public Const REF_LIC_TYPE As String = "REF_LIC_TYPE"
    Public Const REF_USER_JOBTITLE As String = "REF_USER_JOBTITLE"
    Public Const REF_USER_EMP_TYPE As String = "REF_USER_EMP_TYPE"
    Public Const REF_EVENTS As String = "REF_EVENTS"
    Public Const REF_ENTITIES As String = "REF_ENTITIES"
    Public Const REF_ACTION As String = "REF_ACTION"
    Public Const REF_SEVERITY As String = "REF_SEVERITY"
    Public Const REF_LINK_CONSTRAINT As String = "REF_LINK_CONSTRAINT"
    Public Const REF_FILTER_OPERATORS As String = "REF_FILTER_OPERATORS"
    Public Const REF_GRAPHS As String = "REF_GRAPHS"
    Public Const REF_ACT_ITEM_STATUS As String = "REF_ACT_ITEM_STATUS"
    Public Const REF_CR_STATUS As String = "REF_CR_STATUS"
    Public Const REF_APP_TYPE As String = "REF_APP_TYPE"
    Public Const REF_TABS As String = "REF_TABS"
    Public Const REF_RISK_TYPE As String = "REF_RISK_TYPE"
    'Search Types
    Public Const TREEVIEWTYPE_TESTEXEC As String = "TEST EXEC"
    Public Const TREEVIEWTYPE_GENERAL As String = "GENERAL"
    Public Const TREEVIEWTYPE_RECYCLEBIN As String = "RECYCLE BIN"
    Public Const TREEVIEWTYPE_RECONN_DEFECT As String = "RECONNECT_DEFECT"
    'Group Types
    Public Const GROUPTYPE_DISTLIST As String = "D_LIST"
    Public Const GROUPTYPE_GROUP As String = "GROUP"

    'Attach Type
    Public Const ATTACHTYPE_URL As String = "URL"
    Public Const ATTACHTYPE_FILE As String = "FILE"

    Public Const GET_GRAND_CHILDREN_IND As Short = 1

    'user types
    Public Const USERTYPE_ADMIN As String = "ADMIN"
    Public Const USERTYPE_USER As String = "USER"
    Public Const USERTYPE_RECYCLE As String = "RECYCLE"
    Public Const USERTYPE_SYSTEM As String = "SYSTEM"

    'const for tree
    Public Const project_name As String = "Quality Delivery Manager"
    Public Const BORDER_COLOR_BLUE As Integer = 12164479
    Public Const BORDER_COLOR_RED As Integer = 255


    'QPack Admin screens
    Public Const SA_PROJECTS As Short = 1
    Public Const SA_USERS As Short = 2
    Public Const SA_CONNECTIONS As Short = 3
    Public Const SA_SOLUTIONS As Short = 4
    Public Const SA_MRD As Short = 5
    'Server Admin tabs
    Public Const SA_TAB_PROPERTIES As Short = 0
    Public Const SA_TAB_USER_MANAG As Short = 1
    Public Const SA_TAB_REP_SERVER As Short = 2
    Public Const SA_TAB_NOTIF As Short = 3
    Public Const SA_TAB_USERS As Short = 4
    Public Const SA_TAB_CONNECTIONS As Short = 5
    Public Const SA_TAB_SOLUTIONS As Short = 6
    Public Const SA_TAB_MRD As Short = 7

    'QPack Main screens
    Public Const SM_USER_DESKTOP As Short = 6
    Public Const SM_PROJ_MANAG As Short = 1
    Public Const SM_TEST_MANAG As Short = 2
    Public Const SM_TEST_EXEC As Short = 3
    Public Const SM_DEFECTS As Short = 4
    Public Const SM_TASKS As Short = 5
    Public Const SM_MRD As Short = 7
    Public Const SM_MR As Short = 8
    'Manager tabs
    Public Const SM_TAB_PROPERTIES As Short = 0
    Public Const SM_TAB_STEPS As Short = 1
    Public Const SM_TAB_ATTACH As Short = 2
    Public Const SM_TAB_DEFECT As Short = 3
    Public Const SM_TAB_COVERAGE_MATRIX As Short = 4
    Public Const SM_TAB_EXEC_SET As Short = 5
    Public Const SM_TAB_HISTORY As Short = 6
    Public Const SM_TAB_SOURCES As Short = 7
    Public Const SM_TAB_MR As Short = 9
    Public Const SM_TAB_PRD As Short = 10

    ''' <summary>
    ''' Holds 8, the value between SM_TAB_SOURCES (7) and SM_TAB_MR (9), so the manager tabs cover 0
    ''' to 10 without a gap.
    ''' </summary>
    Public Const SM_TAB_RELATIONS As Short = 8

    'EVENTS codes
    Public Const EV_CLOSE_DEFECT As String = "EV_CLOSE_DEFECT"
    Public Const EV_NEW_DEFECT As String = "EV_NEW_DEFECT"
    Public Const EV_TEST_FAIL As String = "EV_TEST_FAIL"

    'Actions types
    Public Const AUTOMATIC As String = "AUTOMATIC"
    Public Const MANUAL As String = "MANUAL"

    'Actions
    Public Const ACTION_SEND_MSG As String = "ACTION_SEND_MSG"

    ''' <summary>
    ''' The stored text does not always follow the name: TEST_STATUS_FAILED is FAIL and
    ''' TEST_STATUS_NORUN is NO_RUN. FAIL_STOP begins with FAIL, so a prefix test for FAIL matches
    ''' both failure statuses.
    ''' </summary>
    Public Const TEST_STATUS_NORUN As String = "NO_RUN"
    Public Const TEST_STATUS_NOTCOMPLETED As String = "NOT_COMPLETED"
    Public Const TEST_STATUS_FAILED As String = "FAIL"
    Public Const TEST_STATUS_FAILED_STOP As String = "FAIL_STOP"
    Public Const TEST_STATUS_PASS As String = "PASS"
    Public Const TEST_STATUS_INPROCESS As String = "IN_PROCESS"
    Public Const TEST_STATUS_OPEN As String = "OPEN"
    Public Const TEST_STATUS_SKIP As String = "SKIP"

    Public Const STEPGRIDTYPE_RUN As String = "RUN"
    Public Const STEPGRIDTYPE_STEP As String = "STEP"
    ''' <summary>
    ''' Values run from 0 to 2 with 0 for the cancel outcome, so a Short that was never set reads as
    ''' cancelled.
    ''' </summary>
    Public Const DELETE_CANCELED As Short = 0
    Public Const CHANGE_ASSIGNED_TO As Short = 1
    Public Const CHANGE_STATUS_NOT_RELATED As Short = 2

    'Users select
    Public Const USER_NOT_ASSIGNED As String = "Not Assigned"
    Public Const USER_NOT_LOCKED As String = "Not Locked"
    Public Const USER_CREATOR As String = "Creator"
    Public Const USER_NO_CHANGE As String = "No Change"
    Public Const USER_LAST_ASSIGNED As String = "Last Assigned"

    ''' <summary>
    ''' SYSTEM is a prefix of SYSTEM_ACTIVE and ACTIVE is its suffix, so only whole-string
    ''' comparison separates these four statuses.
    ''' </summary>
    Public Const USER_STS_NOT_ACTIVE As String = "NOT_ACTIVE"
    Public Const USER_STS_ACTIVE As String = "ACTIVE"
    Public Const USER_STS_SYSTEM As String = "SYSTEM"
    Public Const USER_STS_SYSTEM_ACTIVE As String = "SYSTEM_ACTIVE"

    'Quit for tree..
    Public Const QUIT_TEST As Short = 0
    Public Const CON_NEXT_STEP As Short = 1
    Public Const CON_NEXT_CASE As Short = 2

    'Security Group permmsions
    Public Const PERMISSION_RO As String = "RO"
    Public Const PERMISSION_RW As String = "RW"
    Public Const PERMISSION_NONE As String = "None"

    'Permissions
    Public Const PERMISSION_YES As Short = 1
    Public Const PERMISSION_NO As Short = 0

    'Control types
    Public Const CTRLTYPE_MOVE As String = "MOVE"

    'type of option selected on search cbo
    Public Const TYPE_CODE As Short = 1
    Public Const TYPE_DESCRIPTION As Short = 2

    'Fields names
    Public Const FIELD_STATUS As String = "Status"
    Public Const FIELD_PRIORITY As String = "Priority"
    Public Const FIELD_ASSIGNED_TO As String = "Assigned To"
    ''' <summary>
    ''' VB treats Field_name and FIELD_NAME as the same identifier, so no FIELD_NAME constant can be
    ''' added beside this one.
    ''' </summary>
    Public Const Field_name As String = "Name"
    Public Const FIELD_COMMENT As String = "Comment"
    Public Const FIELD_CATEGORY As String = "Category"
    Public Const FIELD_DUE_DATE As String = "Due Date"
    Public Const FIELD_SEVERITY As String = "Severity"
    ''' <summary>
    ''' Holds the same text, Version, as FILTER_VERSION.
    ''' </summary>
    Public Const FIELD_VERSION As String = "Version"
    Public Const FIELD_START_DATE As String = "Start Date"
    Public Const FIELD_TARGET_VERSION As String = "Target Version"
    Public Const FIELD_FOUND_VERSION As String = "Found Version"
    ''' <summary>
    ''' The text is Fixed Version, not a form of the constant's name, so stored field names must
    ''' match this text.
    ''' </summary>
    Public Const FIELD_FIX_VERSION As String = "Fixed Version"
    Public Const FIELD_DESCRIPION As String = "Description"
    Public Const FIELD_CHART As String = "Chart"
    Public Const FIELD_DBCHART As String = "DB Chart"
    Public Const FIELD_NETCHART As String = "Net Chart"
    Public Const FIELD_EE As String = "Effort Estimation"
    Public Const FIELD_DEFECT_TYPE As String = "Defect Type"

    'table names
    Public Const TABLE_DEFECTS As String = "DEFECTS"
    Public Const TABLE_OBJECTS As String = "OBJECTS"
    Public Const TABLE_USERS As String = "USERS"
    Public Const TABLE_OBJ_TYPE As String = "OBJ_TYPE"
    ''' <summary>
    ''' PROJECT_VERSION is the one table name here that differs from its constant's suffix.
    ''' </summary>
    Public Const TABLE_VERSIONS As String = "PROJECT_VERSION"

    'user mesage..
    Public Const ITEM_BRANCHED As String = "Item branched!"

    'recycle bin pseudo entity (fake)
    Public Const RECYCLE_BIN_ENTITY As Short = 999
    Public Const RECONNECTED_DEFECT_ENTITY As Short = 998
    Public Const RECONNECTED_TEST_ENTITY As Short = 997

    'User Status
    Public Const LOGGED_IN As Short = 1
    Public Const LOGGED_OUT As Short = 0

    'Reconnect types
    Public Const RECONNECTTYPE_RECONNECT_FROM_EDIT_DEFECT As String = "RECONNECT_EDIT"
    Public Const RECONNECTTYPE_RECONNECT_CR As String = "RECONNECT_CR"
    Public Const RECONNECTTYPE_RECONNECT_REQ As String = "RECONNECT_REQ"
    Public Const RECONNECTTYPE_CONVERT_DEFECT_TO_TEST As String = "DEFECT_TO_TEST"
    Public Const RECONNECTTYPE_FILTER As String = "FILTER"
    Public Const RECONNECTTYPE_FILTER_ADV As String = "FILTER_ADV"
    Public Const RECONNECTTYPE_RECONNECT_FROM_DEFECT_CONTROL As String = "RECONNECT_CONTROL"

    'Defect Type
    Public Const USERTYPE_INTERNAL As String = "INT"
    Public Const USERTYPE_EXTERNAL As String = "EXT"
    'Defect Type
    Public Const DEFECTTYPE_INTERNAL As String = "INT"
    Public Const DEFECTTYPE_EXTERNAL As String = "EXT"

    'Defect background
    Public Const EXT_DEFECT_BACK_COLOR As Integer = &H8080FF

    'execution tree pool color
    Public Const POOL_FONT_COLOR As Integer = &H5B5B5B
    'link types
    Public Const LINKCONSTRAITTYPE_CANT_CHANGE As String = "CANT_CHANGE"

    'MainModes
    Public Const MAINMODE_PROJECT As String = "PROJECT"
    Public Const MAINMODE_SOLUTION As String = "SOLUTION"

    'Types of filter lables

    Public Const FILTER_DISCUSSION As String = "Find In Discussion"
    Public Const FILTER_PROJECT As String = "Project"
    Public Const FILTER_ITEM_TEXT As String = "Filter By Item"
    Public Const FILTER_TYPE_TEXT As String = "Item Type"
    Public Const FILTER_DESCENDENTS As String = "Show Descendents"
    Public Const FILTER_REPORTED_IN_TEST As String = "Reported In Test"
    Public Const FILTER_LAST_RUN_STATUS As String = "Last Test Run Status"
    Public Const FILTER_CUSTOM_FIELDS As String = "Custom Fields"
    Public Const FILTER_VERSION As String = "Version"
    Public Const FILTER_REPORTED_VERSION As String = "Reported Version"
    Public Const FILTER_ORDER_BY As String = "Order By"
    Public Const FILTER_ASC As String = "Ascending"
    Public Const FILTER_DESC As String = "Descending"
    Public Const FILTER_HISTORY_FIELD_NAME As String = "Field Name"
    Public Const FILTER_HISTORY_OLD_VALUE As String = "Old Value"
    Public Const FILTER_HISTORY_NEW_VALUE As String = "New Value"
    Public Const FILTER_HISTORY_USER As String = "Changed By"
    Public Const FILTER_HISTORY_DATE As String = "Date Changed"
    Public Const FILTER_MR_PERSONA As String = "Persona"
    Public Const FILTER_MR_CONSTRAINT As String = "Constraint"
    Public Const FILTER_MR_SOURCE As String = "Source"
    Public Const FILTER_MR_RATIONAL As String = "Rational"
    Public Const FILTER_EXEC_CYCLE As String = "Cycle"
    Public Const FILTER_EXEC_GRID_LEVEL_TYPE As String = "Grid Level Type"
    Public Const FILTER_EXEC_RUN_VERSION As String = "Run Version"
    Public Const FILTER_EXEC_RUN_BY As String = "Run By"
    Public Const FILTER_EXEC_RUN_STATUS As String = "Run Status"
    Public Const FILTER_EXEC_TEST_RUN_STATUS As String = "Test Run Status"
    Public Const FILTER_EXEC_INCLUDE_NO_RUN_TESTS As String = "Include No Run Tests"
    Public Const FILTER_EXEC_STEP_STATUS As String = "Step Status"
    Public Const FILTER_EXEC_RUN_DATE As String = "Run Date"
    Public Const FILTER_EXEC_TEST_PARAMETERS As String = "Test Parameters"
    Public Const FILTER_EXEC_REPORTED_DEFECT As String = "Show Only Tests With Reported Defects"
    'Filter Empty XML
    Public Const EMPTY_BEGIN_XML As String = "<Filter>"
    Public Const EMPTY_END_XML As String = "</Filter>"
    Public Const EMPTY_NEW1_XML As String = "<Field Name=""Project""/>"
    Public Const EMPTY_NEW2_XML As String = "<Field Name=""Item Type"" />"
    ''' <summary>
    ''' Opens a Field element and a Search element and closes neither. Whatever is appended must
    ''' supply the Search content and the closing &lt;/Search&gt;&lt;/Field&gt; tags before
    ''' EMPTY_END_XML.
    ''' </summary>
    Public Const EMPTY_FILTER_TYPE_XML As String = "<Field Name=""Item Type""><Search ID=""1"" PID=""0"">"
    ''' <summary>
    ''' These four lines are each a complete, closed Field element; the first three set their yes/no
    ''' option to No, the same text as LOCK_FALSE.
    ''' </summary>
    Public Const EMPTY_DEFECTS_DESCENDENTS_XML As String = "<Field Name=""Show Descendents"">No</Field>"
    Public Const EMPTY_DEFECTS_REPORTED_IN_TEST_XML As String = "<Field Name=""Reported In Test"">No</Field>"
    Public Const EMPTY_REPORTED_DEFECTS_XML As String = "<Field Name=""Show Only Tests With Reported Defects"">No</Field>"
    Public Const EMPTY_NO_RUN_TESTS_XML As String = "<Field Name=""Include No Run Tests"">No</Field>"
    Public Const EMPTY_GRID_LEVEL_TYPE_XML As String = "<Field Name=""Grid Level Type"">Steps</Field>"

    'Lock types
    Public Const LOCK_TRUE As String = "Yes"
    Public Const LOCK_FALSE As String = "No"

    'Version Types
    Public Const VERSIONTYPE_BRANCH As String = "BRANCH"
    Public Const VERSIONTYPE_CONTINUES As String = "CONTINUES"

    'Action Types
    Public Const ACTIONTYPE_DEL As String = "DEL"
    Public Const ACTIONTYPE_LINK As String = "LINK"
    Public Const ACTIONTYPE_UPD As String = "UPD"
    Public Const ACTIONTYPE_DUPLICATE As String = "DUPLICATE"
    ''' <summary>
    ''' Stores HEAD_VER, which differs from its name.
    ''' </summary>
    Public Const ACTIONTYPE_HEAD As String = "HEAD_VER"

    'Users License types
    Public Const LICENSETYPE_FIX As String = "FX"
    Public Const LICENSETYPE_NOT_ACTIVE As String = "NOT_ACTIVE"
    Public Const LICENSETYPE_FLOUT As String = "FL"

    'Key for QPack
    Public Const SALASANA As String = "1234567890123456789"

    'Division Number for Archive Key
    Public Const DIV_BY As Integer = 968532147

    'MRD locations
    Public Const MRD_NAME As String = "Market Requirements Document"

    'Employment Types
    Public Const EMPLOYMENTTYPE_EMPLOYED As String = "EMPLOYED"
    Public Const JOBTITLE_DEV As String = "DEV"


    'Control types
    Public Const CONTROLTYPE_ComboString As String = "ComboString"
    Public Const CONTROLTYPE_ComboNum As String = "ComboNum"
    Public Const CONTROLTYPE_TextString As String = "TextString"
    Public Const CONTROLTYPE_TextNum As String = "TextNum"
    Public Const CONTROLTYPE_Date As String = "Date"
    Public Const CONTROLTYPE_LargeText As String = "LargeText"

    'Max Test Params allowed
    Public Const MAX_DATE_CONTROLS As Short = 2
    Public Const MAX_LARGE_TEXT_CONTROLS As Short = 1
    Public Const MAX_TEXT_CONTROLS As Short = 12
    Public Const MAX_TEXT_CONTROLS_FOR_DEFECT As Short = 7

    'only the object is changed ind and not relations
    Public Const ONLY_OBJECT As String = "ONLY_OBJECT"

    Public Const TVORDERTYPE_ALPHABETIC As String = "Alphabetic"
    Public Const TVORDERTYPE_CUSTOM As String = "Custom"

    Public Const USEDTYPE_PRIVATE As String = "PRIVATE"
    Public Const USEDTYPE_PUBLIC As String = "PUBLIC"

    Public Const REASSIGNTYPE_DELETE_USER As String = "DELETE USER"
    Public Const REASSIGNTYPE_UPD_SPECIAL_PROCESS_FLOW As String = "UPDATE SPECIAL PROCESS FLOW"
    Public Const REASSIGNTYPE_ADD_SPECIAL_PROCESS_FLOW As String = "ADD SPECIAL PROCESS FLOW"
    Public Const REASSIGNTYPE_UPD_PROCESS_FLOW As String = "UPDATE PROCESS FLOW"
    Public Const REASSIGNTYPE_TEST_EXEC As String = "TEST EXEC"

    Public Const MRD_MANAGER_NAME As String = "MRD Manager"

    'Applu_ind values, defines if the program is already runing in client or in admin mode 
    Public Const APPLICATIONTYPE_APP As Short = 0
    Public Const APPLICATIONTYPE_MRD As Short = 1
    Public Const APPLICATIONTYPE_ADMIN As Short = 2
    Public Const APPLICATIONTYPE_BOTH As Short = 3

    Public Const SC_QPACK As String = "QPack"
    Public Const SC_MSPAINT As String = "MS-Paint"
    Public Const SC_SNAGIT As String = "SnagIt"

    'progress bar labels
    Public Const SEND_MSG_LABEL As String = "Checking for emails to send. Please wait..."

    ''' <summary>
    ''' Contains the literal tokens &lt;bytes&gt; and &lt;total bytes&gt;, which are shown as
    ''' written unless a caller replaces them with numbers.
    ''' </summary>
    Public Const TRANSFER_LABEL As String = "Transfer <bytes> bytes from <total bytes> bytes"
    Public Const PREPARE_TRANSFER_LABEL As String = "Prepare transferring to FTP"

    'message types
    Public Const MESSAGE_TYPE_INSTANT As String = "INSTANT"
    Public Const MESSAGE_TYPE_ADMIN_DISCONNECT As String = "DISCONNECT"
    Public Const MESSAGE_TYPE_USER_DISCONNECT As String = "USER_DISCONNECT"
    'parameter style
    Public Const PRE_PARAM_STYLE As String = "<span contenteditable='false' unselectable='no' style='COLOR: #ff00ff; text-decoration: underline; '> P:{"
    Public Const POST_PARAM_STYLE As String = "}</span>"

    'Allow Login Project
    Public Const PROJ_ALLOW_LOGIN_TRUE As String = "LOGIN_ALLOWED"
    Public Const PROJ_ALLOW_LOGIN_FALSE As String = "LOGIN_NOT_ALLOWED"

    ''' <summary>
    ''' This matches the number Visual Basic's runtime uses for reading input past the end of a
    ''' file.
    ''' </summary>
    Public Const ERR_INPUT_PAST_END_OF_FILE As Short = 62

    'report\graph types
    Public Const REPORT_TYPE_REPORT As String = "REPORT"
    Public Const REPORT_TYPE_GRAPH As String = "GRAPH"

    Public Const CHANGE_MADE As String = "Change Made"
    Public Const OPEN_DISCUTION As String = "Open discution session"
    Public Const CLOSE_DISCUTION As String = "Close discution session"

    ''' <summary>
    ''' RESULT_STATUS and the three texts below it are mixed case, so exact comparisons must keep
    ''' that case.
    ''' </summary>
    Public Const RESULT_STATUS As String = "Result_Status"
    Public Const RESULT_STATUS_VALUE As String = "Value"
    Public Const RESULT_STATUS_ERROR As String = "Error"
    Public Const RESULT_STATUS_MESSAGE As String = "Message"

    ''' <summary>
    ''' Module fields are shared, so each of these three objects is created once and the same
    ''' instance is seen by every caller; Pop_Error_To_String reads from oErr.
    ''' </summary>
    Public oParams As New cParams
    Public oErr As New InfraStructure.cErr
    Public oLogManager As New InfraStructure.cLogManager
    ''' <summary>
    ''' Builds one text block from a header line plus one entry per error stored in oErr, reading
    ''' each error's class, method, description and user message. It returns the text and writes it
    ''' nowhere.
    ''' </summary>
    Public Function Pop_Error_To_String() As String
        ' A runtime error anywhere below skips to the next statement instead of propagating, so
        ' the function still returns whatever text was built up to that point.
        On Error Resume Next
        Dim iErrCount As Integer
        Dim sText As String
        ' The header time comes from Now().ToString(), so its format follows the current culture;
        ' vbCrLf ends the header line.
        sText = "[FENMELIN SERVER EDIT TRACE - " & Now().ToString() & "]" & _
                vbCrLf
        ' VB evaluates the For upper bound once before the first pass. With no stored errors the
        ' body never runs and only the header is returned. Indexes start at 1.
        For iErrCount = 1 To oErr.getNoOfErr
            ' Each entry starts with "index/count#"; with three errors, the second entry begins
            ' "2/3# Error Caught in ". The class name is followed by a blank line, then the
            ' method, description and user message lines. ReadNextErr is called four times per
            ' entry with the same index.
            sText = sText & iErrCount & "/" & oErr.getNoOfErr & "# Error Caught in " & _
                oErr.ReadNextErr(iErrCount).mClassName & _
                vbCrLf & vbCrLf & " Error in: " & _
                oErr.ReadNextErr(iErrCount).mMethodName & _
                vbCrLf & " Error Description:" & _
                oErr.ReadNextErr(iErrCount).mDescription & _
                vbCrLf & " Error Message: " & _
                oErr.ReadNextErr(iErrCount).mUserDesc & _
                vbCrLf
        Next
        ' Returns the header followed by every entry built in the loop.
        Return sText
    End Function
End Module
