''' <summary>
''' Defines the shared literals the program reads and compares: document-header key names,
''' object-type and reference-table codes, status, permission and user codes, filter labels, XML
''' filter fragments, and small Integer enums. Every member is a Public Const or Public Enum of a
''' Module, so it is usable anywhere in the project without qualification. Each Const value is
''' substituted at compile time, so changing one takes effect only in code that is rebuilt. Many
''' codes share the same text, so a stored string alone does not show which constant produced it.
''' </summary>
Module mConst


#Region "Constants"
    ' **************************************
    ' *******  Basic Properties ************
    ' **************************************


    '==== DocumentHeader parts :
    Public Const x_pathFile As String = "pathFile"
    ''' <summary>
    ''' These header key names keep mixed case, such as docTitle, TOCTitle and Preview, so a
    ''' case-sensitive lookup matches only the exact constant text, not a retyped spelling.
    ''' </summary>
    Public Const x_docTitle As String = "docTitle"
    Public Const x_TOCTitle As String = "TOCTitle"
    Public Const x_Preview As String = "Preview"
    Public Const x_SectionParams As String = "SectionParams"
    Public Const x_ItemStyleParams As String = "ItemStyleParams"
    Public Const x_itemTypeParams As String = "itemTypeParams"
    Public Const x_GeneralParams As String = "GeneralParams"
    Public Const x_printType As String = "printType"
    Public Const x_header As String = "header"
    ''' <summary>
    ''' The identifier ends in 1, but the key text is plain "type", so searching for "type1" will
    ''' not find where the key itself appears.
    ''' </summary>
    Public Const x_type1 As String = "type"
    Public Const x_value As String = "value"
    Public Const x_itemStyle As String = "itemStyle"
    Public Const x_isNumbered As String = "isNumbered"
    Public Const x_CssFileName As String = "CssFileName"
    Public Const x_docType As String = "docType"
    Public Const x_indexShowHide As String = "indexShowHide"
    Public Const x_itemTypesToPrint As String = "itemTypesToPrint"

    ''' <summary>
    ''' Identifier and text differ in case here: x_UserID holds "userID" and x_ProjectID holds
    ''' "projectID", while x_ViewVersion keeps "ViewVersion".
    ''' </summary>
    Public Const x_UserID As String = "userID"
    Public Const x_FilterID As String = "filterID"
    Public Const x_ViewVersion As String = "ViewVersion"
    Public Const x_ProjectID As String = "projectID"
    Public Const x_SolutionID As String = "solutionID"
    ''' <summary>
    ''' The text is "level", not "LimitLevel", so only the constant, not its name, gives the key to
    ''' match.
    ''' </summary>
    Public Const x_LimitLevel As String = "level"
    Public Const x_sourceID As String = "sourceID"

    ''' <summary>
    ''' Filter labels are display text with spaces, unlike the upper-case codes that follow.
    ''' </summary>
    Public Const FILTER_RELATED_ITEMS As String = "Related Items"
    Public Const REF_LINK_DIRECTION As String = "REF_LINK_DIRECTION"
    ''' <summary>
    ''' 500000 is above the Short limit of 32767, which is why this limit is typed Integer while
    ''' most numeric codes here are Short.
    ''' </summary>
    Public Const MAX_TEXT_SIZE As Integer = 500000
    ''' <summary>
    ''' GET_ALL (-9999) and GET_NOTHING (-999) are different negative Short values, so swapping the
    ''' two produces the opposite selection rather than an error.
    ''' </summary>
    Public Const GET_ALL As Short = -9999
    Public Const ALL As String = "All"
    Public Const ALL_WITH_OUT_DEFECTS As String = "All (Without Defects)"
    Public Const ALL_WITH_OUT_CLOSED As String = "All Without Closed"
    Public Const ALL_ACTIVE As String = "All Active"
    Public Const GET_NOTHING As Short = -999
    Public Const EMPTY_OBJ As String = "EMPTY"
    ''' <summary>
    ''' Add, edit and delete map to 1, 2 and 3, so each operation has its own number.
    ''' </summary>
    Public Const IND_ADD As Short = 1
    Public Const IND_EDIT As Short = 2
    Public Const IND_DEL As Short = 3
    Public Const LANGUAGE As Short = 0
    Public Const PROJ_STS_ACTIVE As String = "ACTIVE"
    Public Const PROJ_STS_NOT_ACTIVE As String = "NOT_ACTIVE"
    ''' <summary>
    ''' "DEL" is also the text of STS_DEL and ACTIONTYPE_DEL, and "OPEN" is also the text of
    ''' STS_OPEN and TEST_STATUS_OPEN, so comparing against any of these matches all of them.
    ''' </summary>
    Public Const REQ_STS_DEL As String = "DEL"
    Public Const REQ_STS_OPEN As String = "OPEN"
    Public Const NOT_SET As String = "NOT_SET"
    Public Const STS_CLOSED As String = "CLOSED"
    Public Const STS_OPEN As String = "OPEN"
    Public Const STS_DEFFERED As String = "DEFFERED"
    Public Const STS_REJECTED As String = "REJECTED"
    Public Const STS_REOPEN As String = "REOPEN"
    Public Const STS_FIXED As String = "FIXED"
    Public Const STS_DEL As String = "DEL"
    Public Const CAT_GENERAL As String = "GENERAL"
    Public Const REQ_STS_NEW As String = "NEW"
    ''' <summary>
    ''' DEFAULT_STATUS is the code and DEFAULT_STATUS_DESCRIPTION is its bracketed display text;
    ''' they differ, so a check on one will not match the other.
    ''' </summary>
    Public Const DEFAULT_STATUS As String = "DEFAULT_STATUS"
    Public Const DEFAULT_STATUS_DESCRIPTION As String = "[Default Status]"
    ''' <summary>
    ''' Object-type codes overlap with other groups: "SOLUTION" and "PROJECT" equal
    ''' MAINMODE_SOLUTION and MAINMODE_PROJECT, "USER" equals USERTYPE_USER, and "STEP" equals
    ''' STEPGRIDTYPE_STEP.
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
    ''' Only _PROJ_FOLDER, _PROJ_CR and _PROJ_MRD begin with an underscore, so a test for a leading
    ''' "_" picks out exactly these three object types.
    ''' </summary>
    Public Const OBJTYPE_PROJ_FOLDER As String = "_PROJ_FOLDER"
    Public Const OBJTYPE_MODULE As String = "MODULE"
    Public Const OBJTYPE_ACTION_FOLDER As String = "ACTION_FOLDER"
    Public Const OBJTYPE_ACTION_ITEM As String = "ACTION_ITEM"
    Public Const OBJTYPE_BUSINESS_PROCESS As String = "BUSINESS_PROCESS"
    Public Const OBJTYPE_REQ_ITEM As String = "REQ_ITEM"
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
    Public Const OBJTYPE_STEP As String = "STEP"
    Public Const OBJTYPE_RUN_STEP As String = "RUN_STEP"
    ''' <summary>
    ''' The template names are display text with spaces, unlike the STEP and RUN_STEP codes just
    ''' above them.
    ''' </summary>
    Public Const TEMPLATE_TEST_STEP As String = "Test Case Step"
    Public Const TEMPLATE_TEST_RUN_STEP As String = "Test Run Step"
    ''' <summary>
    ''' Each REF_ value repeats its own identifier except REF_DEFECT_CATEGORY, whose text is the
    ''' shorter "REF_DEFECT_CAT".
    ''' </summary>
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
    ''' <summary>
    ''' "TEST EXEC" has a space and equals REASSIGNTYPE_TEST_EXEC, and "GENERAL" equals CAT_GENERAL,
    ''' so these tree-view codes cannot be told apart from those by text.
    ''' </summary>
    Public Const TREEVIEWTYPE_TESTEXEC As String = "TEST EXEC"
    Public Const TREEVIEWTYPE_GENERAL As String = "GENERAL"
    Public Const TREEVIEWTYPE_RECYCLEBIN As String = "RECYCLE BIN"
    Public Const TREEVIEWTYPE_RECONN_DEFECT As String = "RECONNECT_DEFECT"
    Public Const GROUPTYPE_DISTLIST As String = "D_LIST"
    Public Const GROUPTYPE_GROUP As String = "GROUP"
    Public Const ATTACHTYPE_URL As String = "URL"
    Public Const ATTACHTYPE_FILE As String = "FILE"
    Public Const GET_GRAND_CHILDREN_IND As Short = 1
    Public Const USERTYPE_ADMIN As String = "ADMIN"
    Public Const USERTYPE_USER As String = "USER"
    Public Const USERTYPE_RECYCLE As String = "RECYCLE"
    Public Const USERTYPE_SYSTEM As String = "SYSTEM"
    Public Const project_name As String = "Quality Delivery Manager"
    Public Const BORDER_COLOR_BLUE As Integer = 12164479
    Public Const BORDER_COLOR_RED As Integer = 255
    ''' <summary>
    ''' SA_ values run 1 to 5 and SA_TAB_ values run 0 to 7, so they overlap; for example, 1 is both
    ''' SA_PROJECTS and SA_TAB_USER_MANAG, and only the constant used gives the meaning.
    ''' </summary>
    Public Const SA_PROJECTS As Short = 1
    Public Const SA_USERS As Short = 2
    Public Const SA_CONNECTIONS As Short = 3
    Public Const SA_SOLUTIONS As Short = 4
    Public Const SA_MRD As Short = 5
    Public Const SA_TAB_PROPERTIES As Short = 0
    Public Const SA_TAB_USER_MANAG As Short = 1
    Public Const SA_TAB_REP_SERVER As Short = 2
    Public Const SA_TAB_NOTIF As Short = 3
    Public Const SA_TAB_USERS As Short = 4
    Public Const SA_TAB_CONNECTIONS As Short = 5
    Public Const SA_TAB_SOLUTIONS As Short = 6
    Public Const SA_TAB_MRD As Short = 7
    ''' <summary>
    ''' The SM_ values cover 1 to 8 with no gaps, even though SM_USER_DESKTOP (6) is declared first
    ''' and MRD and MR (7 and 8) come last.
    ''' </summary>
    Public Const SM_USER_DESKTOP As Short = 6
    Public Const SM_PROJ_MANAG As Short = 1
    Public Const SM_TEST_MANAG As Short = 2
    Public Const SM_TEST_EXEC As Short = 3
    Public Const SM_DEFECTS As Short = 4
    Public Const SM_TASKS As Short = 5
    Public Const SM_MRD As Short = 7
    Public Const SM_MR As Short = 8
    ''' <summary>
    ''' The tab numbers cover 0 to 10, but SM_TAB_RELATIONS (8) is declared after 9 and 10, so
    ''' declaration order is not numeric order.
    ''' </summary>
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
    Public Const SM_TAB_RELATIONS As Short = 8
    Public Const EV_CLOSE_DEFECT As String = "EV_CLOSE_DEFECT"
    Public Const EV_NEW_DEFECT As String = "EV_NEW_DEFECT"
    Public Const EV_TEST_FAIL As String = "EV_TEST_FAIL"
    Public Const AUTOMATIC As String = "AUTOMATIC"
    Public Const MANUAL As String = "MANUAL"
    Public Const ACTION_SEND_MSG As String = "ACTION_SEND_MSG"
    ''' <summary>
    ''' Several values differ from their names: FAILED holds "FAIL", FAILED_STOP holds "FAIL_STOP",
    ''' NORUN holds "NO_RUN", NOTCOMPLETED holds "NOT_COMPLETED" and INPROCESS holds "IN_PROCESS".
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
    ''' The values 0, 1 and 2 are reused by several unrelated groups, such as QUIT_TEST and the
    ''' CON_NEXT_ pair, so a bare number only has meaning next to its constant.
    ''' </summary>
    Public Const DELETE_CANCELED As Short = 0
    Public Const CHANGE_ASSIGNED_TO As Short = 1
    Public Const CHANGE_STATUS_NOT_RELATED As Short = 2
    ''' <summary>
    ''' These user choices are display phrases with spaces, unlike the upper-case USER_STS_ codes
    ''' below them.
    ''' </summary>
    Public Const USER_NOT_ASSIGNED As String = "Not Assigned"
    Public Const USER_NOT_LOCKED As String = "Not Locked"
    Public Const USER_CREATOR As String = "Creator"
    Public Const USER_NO_CHANGE As String = "No Change"
    Public Const USER_LAST_ASSIGNED As String = "Last Assigned"
    ''' <summary>
    ''' "ACTIVE" and "NOT_ACTIVE" are the same text as PROJ_STS_ACTIVE and PROJ_STS_NOT_ACTIVE, and
    ''' LICENSETYPE_NOT_ACTIVE also holds "NOT_ACTIVE".
    ''' </summary>
    Public Const USER_STS_NOT_ACTIVE As String = "NOT_ACTIVE"
    Public Const USER_STS_ACTIVE As String = "ACTIVE"
    Public Const USER_STS_SYSTEM As String = "SYSTEM"
    Public Const USER_STS_SYSTEM_ACTIVE As String = "SYSTEM_ACTIVE"
    Public Const QUIT_TEST As Short = 0
    Public Const CON_NEXT_STEP As Short = 1
    Public Const CON_NEXT_CASE As Short = 2
    ''' <summary>
    ''' Permissions come in two encodings: strings ("RO", "RW", "None") and Short flags (1 and 0),
    ''' so comparing a value from one encoding with the other never matches.
    ''' </summary>
    Public Const PERMISSION_RO As String = "RO"
    Public Const PERMISSION_RW As String = "RW"
    Public Const PERMISSION_NONE As String = "None"
    Public Const PERMISSION_YES As Short = 1
    Public Const PERMISSION_NO As Short = 0
    Public Const CTRLTYPE_MOVE As String = "MOVE"
    ''' <summary>
    ''' TYPE_CODE (1) and TYPE_DESCRIPTION (2) are a pair of distinct selectors between a code and
    ''' its text.
    ''' </summary>
    Public Const TYPE_CODE As Short = 1
    Public Const TYPE_DESCRIPTION As Short = 2
    ''' <summary>
    ''' FIELD_VERSION and FILTER_VERSION both hold "Version", so a field label and a filter label
    ''' with this text are identical.
    ''' </summary>
    Public Const FIELD_STATUS As String = "Status"
    Public Const FIELD_PRIORITY As String = "Priority"
    Public Const FIELD_ASSIGNED_TO As String = "Assigned To"
    Public Const FIELD_NAME As String = "Name"
    Public Const FIELD_COMMENT As String = "Comment"
    Public Const FIELD_CATEGORY As String = "Category"
    Public Const FIELD_DUE_DATE As String = "Due Date"
    Public Const FIELD_SEVERITY As String = "Severity"
    Public Const FIELD_VERSION As String = "Version"
    Public Const FIELD_START_DATE As String = "Start Date"
    Public Const FIELD_TARGET_VERSION As String = "Target Version"
    Public Const FIELD_FOUND_VERSION As String = "Found Version"
    Public Const FIELD_FIX_VERSION As String = "Fixed Version"
    Public Const FIELD_DESCRIPION As String = "Description"
    Public Const FIELD_CHART As String = "Chart"
    Public Const FIELD_DBCHART As String = "DB Chart"
    Public Const FIELD_NETCHART As String = "Net Chart"
    Public Const FIELD_EE As String = "Effort Estimation"
    Public Const FIELD_DEFECT_TYPE As String = "Defect Type"
    Public Const TABLE_DEFECTS As String = "DEFECTS"
    Public Const TABLE_OBJECTS As String = "OBJECTS"
    Public Const TABLE_USERS As String = "USERS"
    Public Const TABLE_OBJ_TYPE As String = "OBJ_TYPE"
    Public Const TABLE_VERSIONS As String = "PROJECT_VERSION"
    Public Const ITEM_BRANCHED As String = "Item branched!"
    ''' <summary>
    ''' The values 999, 998 and 997 are positive Short entity numbers, distinct from the negative
    ''' GET_NOTHING (-999) despite the shared digits.
    ''' </summary>
    Public Const RECYCLE_BIN_ENTITY As Short = 999
    Public Const RECONNECTED_DEFECT_ENTITY As Short = 998
    Public Const RECONNECTED_TEST_ENTITY As Short = 997
    Public Const LOGGED_IN As Short = 1
    Public Const LOGGED_OUT As Short = 0
    Public Const RECONNECTTYPE_RECONNECT_FROM_EDIT_DEFECT As String = "RECONNECT_EDIT"
    Public Const RECONNECTTYPE_RECONNECT_CR As String = "RECONNECT_CR"
    Public Const RECONNECTTYPE_RECONNECT_REQ As String = "RECONNECT_REQ"
    Public Const RECONNECTTYPE_CONVERT_DEFECT_TO_TEST As String = "DEFECT_TO_TEST"
    Public Const RECONNECTTYPE_FILTER As String = "FILTER"
    Public Const RECONNECTTYPE_FILTER_ADV As String = "FILTER_ADV"
    Public Const RECONNECTTYPE_RECONNECT_FROM_DEFECT_CONTROL As String = "RECONNECT_CONTROL"
    ''' <summary>
    ''' "INT" and "EXT" are shared by the USERTYPE_ and DEFECTTYPE_ pairs, so the text alone does
    ''' not say whether a user or a defect is meant.
    ''' </summary>
    Public Const USERTYPE_INTERNAL As String = "INT"
    Public Const USERTYPE_EXTERNAL As String = "EXT"
    Public Const DEFECTTYPE_INTERNAL As String = "INT"
    Public Const DEFECTTYPE_EXTERNAL As String = "EXT"
    Public Const EXT_DEFECT_BACK_COLOR As Integer = 8421631
    Public Const POOL_FONT_COLOR As Integer = 5987163
    Public Const LINKCONSTRAITTYPE_CANT_CHANGE As String = "CANT_CHANGE"
    Public Const MAINMODE_PROJECT As String = "PROJECT"
    Public Const MAINMODE_SOLUTION As String = "SOLUTION"
    ''' <summary>
    ''' Several of these labels also appear as literal text inside the EMPTY_*_XML strings, such as
    ''' "Project", "Item Type" and "Show Descendents", so renaming a label here does not change
    ''' those fragments.
    ''' </summary>
    Public Const FILTER_DISCUSSION As String = "Find In Discussion"
    Public Const FILTER_PROJECT As String = "Project"
    Public Const FILTER_ITEM_TEXT As String = "Filter By Item"
    Public Const FILTER_TYPE_TEXT As String = "Item Type"
    Public Const FILTER_DESCENDENTS As String = "Show Descendents"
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
    Public Const FILTER_EXEC_NAME As String = "Execution Name"
    Public Const FILTER_EXEC_GRID_LEVEL_TYPE As String = "Grid Level Type"
    Public Const FILTER_EXEC_RUN_VERSION As String = "Run Version"
    Public Const FILTER_EXEC_RUN_BY As String = "Run By"
    Public Const FILTER_EXEC_RUN_STATUS As String = "Run Status"
    Public Const FILTER_EXEC_TEST_RUN_STATUS As String = "Test Run Status"
    Public Const FILTER_EXEC_INCLUDE_NO_RUN_TESTS As String = "Include No Run Tests"
    Public Const FILTER_EXEC_STEP_STATUS As String = "Step Status"
    Public Const FILTER_EXEC_RUN_DATE As String = "Run Date"
    Public Const FILTER_EXEC_TEST_PARAMETERS As String = "Test Parameters"
    Public Const FILTER_EXEC_RUN_PARAMETERS As String = "Run Parameters"
    Public Const FILTER_EXEC_REPORTED_DEFECT As String = "Show Only Tests With Reported Defects"
    Public Const FILTER_LAST_RUN_STATUS As String = "Last Test Run Status"
    Public Const FILTER_WORK_PLAN_STATUS As String = "Work Plan Status"
    Public Const REF_TEST_IN_EXEC_STATUS As String = "REF_TEST_IN_EXEC_STATUS"
    ''' <summary>
    ''' The begin and end tags wrap the field fragments; for example, EMPTY_BEGIN_XML &amp;
    ''' EMPTY_NEW1_XML &amp; EMPTY_END_XML gives &lt;Filter&gt;&lt;Field
    ''' Name="Project"/&gt;&lt;/Filter&gt;.
    ''' </summary>
    Public Const EMPTY_BEGIN_XML As String = "<Filter>"
    Public Const EMPTY_END_XML As String = "</Filter>"
    Public Const EMPTY_NEW1_XML As String = "<Field Name=""Project""/>"
    Public Const EMPTY_NEW2_XML As String = "<Field Name=""Item Type"" />"
    ''' <summary>
    ''' This fragment opens Field and Search without closing them, so it forms well-formed XML only
    ''' after matching closing tags are appended.
    ''' </summary>
    Public Const EMPTY_FILTER_TYPE_XML As String = "<Field Name=""Item Type""><Search ID=""1"" PID=""0"">"
    ''' <summary>
    ''' The default texts "No" and "Steps" match LOCK_FALSE and the name of Level_Type.Steps, and
    ''' each element here is closed within its own string.
    ''' </summary>
    Public Const EMPTY_DEFECTS_DESCENDENTS_XML As String = "<Field Name=""Show Descendents"">No</Field>"
    Public Const EMPTY_REPORTED_DEFECTS_XML As String = "<Field Name=""Show Only Tests With Reported Defects"">No</Field>"
    Public Const EMPTY_NO_RUN_TESTS_XML As String = "<Field Name=""Include No Run Tests"">No</Field>"
    Public Const EMPTY_GRID_LEVEL_TYPE_XML As String = "<Field Name=""Grid Level Type"">Steps</Field>"
    Public Const LOCK_TRUE As String = "Yes"
    Public Const LOCK_FALSE As String = "No"
    ''' <summary>
    ''' Version, action and license codes are plain upper-case strings; "DEL" in ACTIONTYPE_DEL also
    ''' matches the DEL statuses above.
    ''' </summary>
    Public Const VERSIONTYPE_BRANCH As String = "BRANCH"
    Public Const VERSIONTYPE_CONTINUES As String = "CONTINUES"
    Public Const ACTIONTYPE_DEL As String = "DEL"
    Public Const ACTIONTYPE_LINK As String = "LINK"
    Public Const ACTIONTYPE_UPD As String = "UPD"
    Public Const ACTIONTYPE_DUPLICATE As String = "DUPLICATE"
    Public Const ACTIONTYPE_HEAD As String = "HEAD_VER"
    Public Const LICENSETYPE_FIX As String = "FX"
    Public Const LICENSETYPE_NOT_ACTIVE As String = "NOT_ACTIVE"
    Public Const LICENSETYPE_FLOUT As String = "FL"
    Public Const SALASANA As String = "1234567890123456789"
    Public Const DIV_BY As Integer = 968532147
    Public Const MRD_NAME As String = "Market Requirements Document"
    Public Const EMPLOYMENTTYPE_EMPLOYED As String = "EMPLOYED"
    Public Const JOBTITLE_DEV As String = "DEV"
    ''' <summary>
    ''' The control-type strings use mixed case, such as "ComboString" and "Date", so a
    ''' case-sensitive comparison must use exactly this text.
    ''' </summary>
    Public Const CONTROLTYPE_ComboString As String = "ComboString"
    Public Const CONTROLTYPE_ComboNum As String = "ComboNum"
    Public Const CONTROLTYPE_TextString As String = "TextString"
    Public Const CONTROLTYPE_TextNum As String = "TextNum"
    Public Const CONTROLTYPE_Date As String = "Date"
    Public Const CONTROLTYPE_LargeText As String = "LargeText"
    ''' <summary>
    ''' These are per-kind control limits; the defect text limit of 7 is lower than the general text
    ''' limit of 12.
    ''' </summary>
    Public Const MAX_DATE_CONTROLS As Short = 2
    Public Const MAX_LARGE_TEXT_CONTROLS As Short = 1
    Public Const MAX_TEXT_CONTROLS As Short = 12
    Public Const MAX_TEXT_CONTROLS_FOR_DEFECT As Short = 7
    Public Const ONLY_OBJECT As String = "ONLY_OBJECT"
    ''' <summary>
    ''' The tree order types are capitalised words, "Alphabetic" and "Custom", rather than
    ''' upper-case codes.
    ''' </summary>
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
    ''' <summary>
    ''' The four application types are distinct Short values from 0 to 3.
    ''' </summary>
    Public Const APPLICATIONTYPE_APP As Short = 0
    Public Const APPLICATIONTYPE_MRD As Short = 1
    Public Const APPLICATIONTYPE_ADMIN As Short = 2
    Public Const APPLICATIONTYPE_BOTH As Short = 3
    Public Const SC_QPACK As String = "QPack"
    Public Const SC_MSPAINT As String = "MS-Paint"
    Public Const SC_SNAGIT As String = "SnagIt"
    Public Const SEND_MSG_LABEL As String = "Checking for emails to send. Please wait..."
    ''' <summary>
    ''' &lt;bytes&gt; and &lt;total bytes&gt; are literal placeholders in the text; the constant
    ''' does no formatting, so the numbers appear only after those tokens are replaced.
    ''' </summary>
    Public Const TRANSFER_LABEL As String = "Transfer <bytes> bytes from <total bytes> bytes"
    Public Const PREPARE_TRANSFER_LABEL As String = "Prepare transferring to FTP"
    Public Const MESSAGE_TYPE_INSTANT As String = "INSTANT"
    Public Const MESSAGE_TYPE_ADMIN_DISCONNECT As String = "DISCONNECT"
    Public Const MESSAGE_TYPE_USER_DISCONNECT As String = "USER_DISCONNECT"
    ''' <summary>
    ''' Putting a name between the two parts gives a magenta underlined span; for example,
    ''' PRE_PARAM_STYLE &amp; "X" &amp; POST_PARAM_STYLE ends in "&gt; P:{X}&lt;/span&gt;".
    ''' </summary>
    Public Const PRE_PARAM_STYLE As String = "<span contenteditable='false' unselectable='no' style='COLOR: #ff00ff; text-decoration: underline; '> P:{"
    Public Const POST_PARAM_STYLE As String = "}</span>"
    Public Const printStyle As String = "printStyle"
    ''' <summary>
    ''' The section types are lower case, "filter" and "node", unlike most codes in this module.
    ''' </summary>
    Public Const SECTIONTYPE_FILTER As String = "filter"
    Public Const SECTIONTYPE_NODE As String = "node"
    ''' <summary>
    ''' Joining "REQ" and "DEFECT" with this separator gives "REQ,DEFECT", and splitting that text
    ''' on it gives the two codes back.
    ''' </summary>
    Public Const SEPERATOR_COMMA As String = ","
    ''' <summary>
    ''' The DOC constant holds "word", not "doc", so matching by the identifier's spelling fails.
    ''' </summary>
    Public Const DOCTYPE_DOC As String = "word"
    Public Const DOCTYPE_HTML As String = "html"
    Public Const PROJ_ALLOW_LOGIN_TRUE As String = "LOGIN_ALLOWED"
    Public Const PROJ_ALLOW_LOGIN_FALSE As String = "LOGIN_NOT_ALLOWED"
    ''' <summary>
    ''' 62 is the Visual Basic runtime error number for reading past the end of a file.
    ''' </summary>
    Public Const ERR_INPUT_PAST_END_OF_FILE As Short = 62
    Public Const REPORT_TYPE_REPORT As String = "REPORT"
    Public Const REPORT_TYPE_GRAPH As String = "GRAPH"

#End Region

    ''' <summary>
    ''' Unchecked is 0, so a CellCheckValue field that is never assigned reads as Unchecked.
    ''' </summary>
    Public Enum CellCheckValue As Integer
        Unchecked = 0
        Checked = 1
        Disabled = 2
    End Enum

    ''' <summary>
    ''' The members have fixed values 0 to 2, and ToString gives the member name, for example
    ''' "Steps" or "Test_Cases" with its underscore.
    ''' </summary>
    Public Enum Level_Type As Integer
        Steps = 0
        Test_Cases = 1
        Test_Runs = 2
    End Enum

    ''' <summary>
    ''' DefaultFont is 0, so an unset NodeBold value means the default font, not bold or not-bold.
    ''' </summary>
    Public Enum NodeBold As Integer
        DefaultFont = 0
        NotBoldFont = 1
        BoldFont = 2
    End Enum

    ''' <summary>
    ''' EndOfExisting is 0, so a NodePosition that is never assigned places the node at the end.
    ''' </summary>
    Public Enum NodePosition As Integer
        EndOfExisting = 0
        BeforeSelectedNode = 1
        AfterSelectedNode = 2
    End Enum

    ''' <summary>
    ''' NoParams is 0, so an unset status means there are no parameters rather than hiding or
    ''' showing the grid.
    ''' </summary>
    Public Enum TestParamsCTRLStatus As Integer
        NoParams = 0
        HideGrid = 1
        ShowGrid = 2
    End Enum

    ''' <summary>
    ''' The eleven filter kinds are fixed at 0 to 10, so reordering these lines does not change any
    ''' stored number, and Filter_Search (0) is what an unset value reads as.
    ''' </summary>
    Public Enum gOrcaFilterTypes As Integer
        Filter_Search = 0
        Filter_Defects = 1
        Filter_Defects_Body = 2
        Filter_MR = 3
        Filter_History = 4
        Filter_CR = 5
        Filter_AI = 6
        Filter_Req = 7
        Filter_Risk = 8
        Filter_TestCase = 9
        Filter_ExecHistory = 10
    End Enum

End Module
