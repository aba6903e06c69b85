Option Strict Off
Option Explicit On
Imports ADODB
Imports InfraStructure
Imports MSXML2
Imports VB = Microsoft.VisualBasic


''' <summary>
''' The ProgId attribute exposes the class to COM clients under that name. The class keeps no
''' per-instance data beyond constants: each method receives its error collector and, where needed,
''' an open ADO connection from the caller. Several methods read and refilter the shared recordsets
''' gRsFillCombo, gRsProjectUsersList, gRsAllUsersList and gRSTestParameters and write the Trace
''' variable, so a filter left on one of them is seen by every later caller.
''' </summary>
<System.Runtime.InteropServices.ProgId("cGlobal_NET.cGlobal")> _
Friend Class cGlobal
#Region "cGlobal - Declarations Section"
	'--------------------------------------------------------------------------------
	' Class: cGlobal
	'
	' Description:
	'   Global methods that used by the cpack Web Service methods and by QMngSvc
	'--------------------------------------------------------------------------------
	
	
	' <Constants>
	Private Const CLASS_NAME As String = "cGlobal" ' Name of the class for error function.
	
    '' <Constants for fill combo function flags>
    Private Const CCLSortIcon As Short = 300
	Private Const ecgHdrTextALignLeft As Short = 0
    Private Const ecgHdrTextALignCentre As Short = 2
    Private Const ecgHdrTextALignRight As Short = 1
    Private Const nb_Binary As Short = 2
	''' <summary>
	''' The two logical operators are padded with spaces so Get_Logical_Action can splice them
	''' directly between two SQL predicates.
	''' </summary>
	Private Const AND_ACTION As String = " And "
	Private Const OR_ACTION As String = " Or "
	
	' <Enumerators>
	Private Enum IfStringNotFound
		ReturnOriginalStr = 0 'Return original string if Find-string is not found.
		ReturnEmptyStr = 1 'Return empty string if Find-string is not found.
	End Enum

	'' <Data Types>
    Private Structure encFileHeader
        Dim FLType1 As Byte
        Dim FLType2 As Byte
        Dim FLType3 As Byte
        Dim Alg As Byte
        Dim RndVal As Integer
    End Structure
	
	' <Temporary structure that holds the Items grid columns definitions for the CaptionMode parameter>
	Private Structure tGridColumns
		Dim sFieldName As String 'Grid column field name
        Dim sColumnKey As String
		Dim sColumnCaption As String 'Grid column Alternative caption
        Dim iLanguage As Short 'The current Grid column caption language
        Dim sRefTable As String
		Dim bShowColumn As Boolean 'Grid column visible flag
		Dim iWidth As Short 'Grid column width
    End Structure '' - tGridColumns
#End Region

#Region "cGlobal - Public (Export) Section"
	
	' -----------------------------------------------------------------------
    ' Get Object type from the object key
    ' -----------------------------------------------------------------------
    Public Function Get_Object_Type(ByRef oParams As cParams, ByVal obj_key As String) As String
        ' Any runtime error jumps to ErrHandler. On success, control also falls through to that
        ' label, where nothing is logged unless Err or oParams.oErr already holds an error.
        On Error GoTo ErrHandler

        ' define local variables
        Dim sObjectType As String
        Dim iIndex As Short

        ' InStr gives 0 when the key has no "@", so the Right call below then keeps the whole key.
        iIndex = InStr(1, obj_key, "@")

        ' Example: for the key "PRJ@REQ-15", "@" is at position 4 and Right keeps the last 10 − 4
        ' = 6 characters, "REQ-15".
        sObjectType = Right(obj_key, Len(obj_key) - iIndex)

        iIndex = InStr(1, sObjectType, "-")

        ' Continuing the example, the hyphen is at 4 and Left keeps 3 characters, giving "REQ".
        ' Without a hyphen the index is forced to 1, so Left takes zero characters and the method
        ' returns an empty string instead of raising an error on a negative length.
        If iIndex = 0 Then
            iIndex = 1
        End If

        sObjectType = Left(sObjectType, iIndex - 1)

        Get_Object_Type = sObjectType

ErrHandler:
        ' The handler also fires when earlier calls left errors in oParams.oErr. Description and
        ' method name are appended after a backslash rather than replaced, so a chain of failing
        ' calls builds a path such as "Caller\Get_Object_Type".
        If Err.Number <> 0 Or oParams.oErr.getNoOfErr > 0 Then
            oParams.oErr.Description = oParams.oErr.Description & "\" & Err.Description
            oParams.oErr.Number = Err.Number

            ' Error numbers 0 and 1 take the fixed text because no exception with a stack trace is
            ' read for them; any other number reads the stack trace and failing member from
            ' Err.GetException.
            If Not Err.Number = 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & _
                    ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oParams.oErr.ClassName = CLASS_NAME
            oParams.oErr.MethodName = oParams.oErr.MethodName & "\" & "Get_Object_Type"
            oParams.oErr.UserDesc = oParams.oErr.UserDesc & vbCrLf & "FailFailed to get object type"
            oParams.oErr.Time = Now
            ' Push records the filled-in entry in oErr. The caller detects the failure by checking
            ' getNoOfErr, because the return value is simply left unassigned.
            oParams.oErr.Push()
        End If

    End Function '' - Get_Object_Type
	
	' -----------------------------------------------------------------------
	' Break the version string to parts (Major, Minor, Release and Build)
	' -----------------------------------------------------------------------
    Public Sub Get_Version_String(ByRef oParams As cParams, ByVal ver_line As String)
		' The method splits a dotted version into four digit-only parts stored on oParams, writing
		' each part as soon as the dot that ends it is reached.
		On Error GoTo ErrHandler
		
		Dim i, iMode As Short
		Dim sPart, sChar As String
		
		sPart = ""
		' iMode says which part the next dot closes: 1 before the first dot (Major), 2 before the
		' second (Minor), and 3 from the third dot on (Release).
		iMode = 1
		
        For i = 1 To Len(ver_line)
            sChar = Mid(ver_line, i, 1)

            ' Because iMode stays at 3, a fourth or later dot overwrites Release with the digits
            ' before it. For "1.2.3.4.5", Release ends as 4 and Build as 5.
            If sChar = "." Then ' Check if it is the dot
                If iMode = 1 Then ' Major version
                    oParams.gProject_ver_Major = sPart
                    sPart = ""
                    iMode = 2
                ElseIf iMode = 2 Then ' Minor version
                    oParams.gProject_ver_minor = sPart
                    sPart = ""
                    iMode = 3
                ElseIf iMode = 3 Then ' Release version
                    oParams.gProject_ver_release = sPart
                    sPart = ""
                End If
            ElseIf (Asc(sChar) >= 48) And (Asc(sChar) <= 57) Then
                sPart = sPart & sChar
            Else
                oParams.gProject_ver_build = ""
                oParams.gProject_ver_release = ""
                oParams.gProject_ver_minor = ""
                oParams.gProject_ver_Major = ""
                Exit For
            End If
        Next i

		' Digits after the last dot become Build. This line also runs after an early exit, which
		' is why the check below clears the result again.
		oParams.gProject_ver_build = sPart
		
        ' A result is accepted only when all four parts are non-empty, so oParams ends with either
        ' all four parts set or none. Example: "2.1.5.1003" gives Major 2, Minor 1, Release 5 and
        ' Build 1003, while "2.1.5" would give Build 5 with no Release and is cleared completely.
        If oParams.gProject_ver_build = "" Or oParams.gProject_ver_release = "" Or oParams.gProject_ver_minor = "" Or oParams.gProject_ver_Major = "" Then
            oParams.gProject_ver_build = ""
            oParams.gProject_ver_release = ""
            oParams.gProject_ver_minor = ""
            oParams.gProject_ver_Major = ""
        End If

		
ErrHandler: 
        ' The check order is reversed here, but the effect matches the other handlers: errors
        ' already in oParams.oErr also lead to a new entry. The user text reports the four parts
        ' as they stand when the handler runs.
        If oParams.oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oParams.oErr.Description = oParams.oErr.Description & "\" & Err.Description
            oParams.oErr.Number = Err.Number

            If Not Err.Number = 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & _
                                ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oParams.oErr.ClassName = CLASS_NAME
            oParams.oErr.MethodName = oParams.oErr.MethodName & "\" & "Get_Version_String"
            oParams.oErr.UserDesc = oParams.oErr.UserDesc & vbCrLf & "FailFailed to extract version from CM file: " & _
                   "Major: " & oParams.gProject_ver_Major & _
                   ", Minor: " & oParams.gProject_ver_minor & _
                   ", Release: " & oParams.gProject_ver_release & _
                   ", Build: " & oParams.gProject_ver_build
            oParams.oErr.Time = Now
            oParams.oErr.Push()
        End If
		
	End Sub '' - Get_Version_String
	
    ' -----------------------------------------------------------------------
    ' Build the search filter for a field
    ' -----------------------------------------------------------------------
    Public Function Get_Filter_Value(ByRef oErr As cErr, ByRef oConn As Connection, ByRef rsItemData As Recordset, ByVal lProjectID As Integer, ByVal sTable As String, ByVal sFieldName As String, ByVal sOperator As String, ByVal sValue As String, ByVal sObjType As String, ByVal lVerView As Integer, Optional ByVal sTablePrefix As String = "", Optional ByRef sHistoryField As String = "", Optional ByRef sSpecialField As String = "", Optional ByVal lMRDManagerID As Integer = 0) As String
        ' The function builds one SQL predicate for a single search condition. The column's
        ' metadata row in rsItemData decides the branch: reference-table columns are compared by
        ' code, user columns by user ID, version columns by version numbers, and the rest by
        ' column type. The text is returned even when an error was pushed, so callers must check
        ' oErr.
        On Error GoTo ErrHandler
        Dim oDL As New cDataLayer 'define
        Dim lIndex As Integer
        Dim pos As Integer
        Dim rsVer As New Recordset
        Dim ver_id As Integer
        Dim rsRefTable As Recordset
        Dim rsUsers As Recordset
        Dim stemp As String
        Dim sTupleType As String
        Dim lActualVersionID As Integer
        Dim cCurVerColl As Collection
        Dim sSignStartDir As String
        Dim sDOLValue As String
        Dim sDOLType As String
        Dim lDOLNum As Integer
        Dim lPos As Integer
        Dim sColumnType As String
        Dim sField As String
        Dim sRefTable As String
        Dim sValueTable As String
        Dim sFilter As String
        Dim sColmnPrefix As String
        Dim sTupleValue As String
        Dim toDBDateFormat As String
        Dim snull As String
        Dim lRelationExeID As Integer

        Get_Filter_Value = ""

        cCurVerColl = New Collection
        sValueTable = ""
        sRefTable = ""
        sColumnType = ""
        sField = ""
        snull = ""
        rsRefTable = New Recordset
        rsUsers = New Recordset

        ' define quata for str field search 
        If UCase(sFieldName) = "OBJ_NAME" Or UCase(sFieldName) = "OBJ_DESCRIPTION" Or UCase(sFieldName) = "DEFECT_DESCRIPTION" Or UCase(sFieldName) = "DEFECT_NAME" Then
            snull = "N"
        End If

        ' For history searches, the metadata row is matched on the display name (Item_data_name),
        ' and the compared column becomes one of the history table's columns. A history label
        ' other than the three below leaves sField empty.
        If sHistoryField <> "" Then
            rsItemData.Filter = "(Table_name='" & sTable & "' AND Item_data_name='" & sFieldName & "')"

            If sHistoryField = "Old Value" Then
                sField = "OriginalValue"
            ElseIf sHistoryField = "New Value" Then
                sField = "NewValue"
            ElseIf sHistoryField = "Date Changed" Then
                sField = "TimeDone"
                ' Date Changed is forced to the Date type so that the date branch formats its
                ' value. A metadata row found below replaces this with its own Column_type.
                sColumnType = "Date"
            End If

        Else

            ' For normal searches, the metadata row is matched on the physical column name, which
            ' is also the column compared in SQL. The Filter stays on the caller's recordset after
            ' return, since rsItemData is not reset here.
            rsItemData.Filter = "(Table_name='" & sTable & "' AND Column_name='" & sFieldName & "')"
            sField = sFieldName

        End If

        If rsItemData.RecordCount > 0 Then

            ' Custom fields are defined per object type and project, so the match is narrowed
            ' further. A positive lMRDManagerID replaces the current project id in that filter,
            ' and this narrowing always matches on Column_name, even for history searches.
            If rsItemData.Fields("Is_custom").Value = 1 Then

                If lMRDManagerID > 0 Then

                    rsItemData.Filter = "Table_name='" & sTable & "' AND Column_name='" & sFieldName & "' AND Obj_type='" & sObjType & "' AND Project_id=" & lMRDManagerID

                Else

                    rsItemData.Filter = "Table_name='" & sTable & "' AND Column_name='" & sFieldName & "' AND Obj_type='" & sObjType & "' AND Project_id=" & lProjectID

                End If

            End If

            ' Only the current, first matching row is read. If narrowing removed every row,
            ' sRefTable, sValueTable and sColumnType keep their defaults and the generic branch at
            ' the end is used.
            If rsItemData.RecordCount > 0 Then
                sRefTable = HandleNullVar(rsItemData.Fields("Ref_table").Value)
                sValueTable = HandleNullVar(rsItemData.Fields("Value_table").Value)
                sColumnType = HandleNullVar(rsItemData.Fields("Column_type").Value)

            End If
        End If

        ' With prefix "O" the columns are written as "O.Obj_name"; with no prefix the bare column
        ' name is used.
        sColmnPrefix = IIf(sTablePrefix <> "", sTablePrefix & ".", "")
        ' sFilter starts as the literal '' (two quotes). The Date "=" branch tests for this value
        ' to know whether a relative range was built, and a branch that sets nothing returns it
        ' unchanged.
        sFilter = "''"
        toDBDateFormat = ""

        ' A reference-table column whose value table is not USERS is compared, always quoted,
        ' against the code that Get_Ref_Code returns for the display value. Example: prefix "O.",
        ' field "Obj_priority" and operator "=" give O.Obj_priority = '<code>'.
        If sRefTable <> "" And sValueTable <> "USERS" Then
            sFilter = sColmnPrefix & sField & " " & sOperator & " '" & oDL.Get_Ref_Code(oErr, oConn, sValue, False, False, "", sRefTable) & "'"
            If oErr.getNoOfErr > 0 Then
                GoTo ErrHandler
            End If
        ElseIf sValueTable = "USERS" Then
            ' A value containing "Group: " is treated as a group name, and Right drops the first 7
            ' characters, so "Group: QA" becomes "QA". Only "=" and "<>" produce a filter here;
            ' other operators leave sFilter at its initial ''.
            lIndex = InStr(1, sValue, "Group: ")
            If lIndex <> 0 Then 'Group Run By

                sValue = Right(sValue, Len(sValue) - 7)
                rsUsers = oDL.Get_Users_By_ProjectID_GroupType(oErr, oConn, lProjectID, "GROUP")

                If oErr.getNoOfErr > 0 Then
                    GoTo ErrHandler
                End If

                ' The project's group list is narrowed to the named group and the member IDs are
                ' joined with commas. For example, IDs 4 and 9 give "O.Assigned_to IN (4,9)" for
                ' "=" or NOT IN for "<>".
                rsUsers.Filter = "Group_name='" & sValue & "'"
                sValue = ""

                rsUsers.MoveFirst()

                While Not rsUsers.EOF

                    sValue = sValue & IIf(sValue = "", "", ",") & rsUsers.Fields("ID").Value

                    rsUsers.MoveNext()

                End While

                If sOperator = "=" Then
                    sFilter = sColmnPrefix & sField & " IN (" & sValue & ")"
                ElseIf sOperator = "<>" Then
                    sFilter = sColmnPrefix & sField & " NOT IN (" & sValue & ")"
                End If

            Else

                ' A single user is matched by User_name in the full user list and compared by
                ' numeric ID. The ID is quoted only for Like; for other operators it follows the
                ' operator with no space, e.g. "O.Assigned_to=42".
                rsRefTable = oDL.Get_Users(oErr, oConn, 0)

                If oErr.getNoOfErr > 0 Then
                    GoTo ErrHandler
                End If

                rsRefTable.Find("User_name='" & sValue & "'")

                If sOperator = "Like" Then
                    sFilter = sColmnPrefix & sField & " " & sOperator & " '" & rsRefTable.Fields("ID").Value & "'"
                Else
                    sFilter = sColmnPrefix & sField & " " & sOperator & rsRefTable.Fields("ID").Value
                End If

            End If

        ElseIf sValueTable = "PROJECT_VERSION" Then
            ' Get_Ver splits the value into major, minor, release and build, padding missing parts
            ' with "0"; "3.2" becomes 3, 2, 0, 0.
            cCurVerColl = Get_Ver(oErr, sValue) ' devide the current Active Filter version into Major,Minor,Build,Release
            If sColmnPrefix = "D." Then
                lIndex = InStr(1, sValue, ".", CompareMethod.Text)
                If lIndex > 0 Then
                    sDOLValue = VB.Left(sValue, lIndex - 1)
                    pos = InStr(lIndex + 1, sValue, ".", CompareMethod.Text)
                    sDOLType = (Mid(sValue, lIndex + 1, IIf(pos > 0, pos, Len(sValue) + 1) - lIndex - 1))
                    rsVer = oDL.Get_Project_Versions(oErr, oConn, CStr(lProjectID))
                    If oErr.getNoOfErr > 0 Then
                        GoTo ErrHandler
                    End If
                    ' The project's version list supplies the Version_id of the first row with
                    ' that major and minor; if none matches, lDOLNum stays 0.
                    rsVer.Filter = "Ver_major=" & sDOLValue & " And Ver_minor=" & sDOLType
                    If rsVer.RecordCount > 0 Then
                        lDOLNum = rsVer.Fields("Version_id").Value 'Version ID
                    End If
                Else
                    lDOLNum = 0
                End If
                ' The three defect version fields are matched against an IN list of version
                ' strings that Get_Version_Range_String builds for the operator. Other version
                ' fields compare the column with the version ID, in the form " D.<column>= (17 )".
                If sFieldName = "Found_version" Or sFieldName = "Target_version" Or sFieldName = "fixed_version" Then
                    sFilter = " " & sColmnPrefix & sField
                    sFilter = sFilter & " IN (" & Get_Version_Range_String(oErr, oConn, sOperator, sFieldName, sValue, lVerView, , lProjectID) & " )"
                Else
                    sFilter = " " & sColmnPrefix & sField & sOperator
                    sFilter = sFilter & " (" & lDOLNum & " )"

                End If
            Else
                ' Without any prefix, the version value is compared as quoted text with single
                ' quotes doubled.
                If sColmnPrefix = "" Then
                    sFilter = sField & " " & sOperator & " '" & Replace(sValue, "'", "''") & "'"
                Else
                    ' get the ID of the working version 
                    rsVer = oDL.Get_Project_Versions(oErr, oConn, CStr(lProjectID))
                    If oErr.getNoOfErr > 0 Then
                        GoTo ErrHandler
                    End If
                    ' cCurVerColl items 1 and 2 are the major and minor from Get_Ver; items 3 and
                    ' 4 (release and build) feed the composite number below.
                    rsVer.Filter = "(Ver_major=" & cCurVerColl.Item(1) & " AND Ver_minor=" & cCurVerColl.Item(2) & ")"
                    If rsVer.RecordCount > 0 Then
                        lDOLNum = rsVer.Fields("Version_id").Value 'Version ID
                    End If
                    ' Each side of the comparison is one composite number: version ID × 10,000,000
                    ' + release × 10,000 + build. Version ID 17, release 1 and build 40 give
                    ' 170,010,040. The cast to bigint keeps the product within SQL Server's range.
                    ' The ordering holds only while build stays below 10,000 and release below
                    ' 1,000.
                    sFilter = "((" & sColmnPrefix & sField & " * cast(10000000 as bigint) +  " & sColmnPrefix & "Obj_ver_release * 10000 + " & sColmnPrefix & "Obj_ver_build) " & sOperator
                    sFilter = sFilter & " (" & lDOLNum & " * cast(10000000 as bigint) + " & cCurVerColl.Item(3) & " * 10000 +" & cCurVerColl.Item(4) & "))"
                End If
            End If

        ElseIf sValueTable = "OBJ_TYPE" And (sFieldName = "Status" Or sFieldName = "Obj_status" Or sFieldName = "Defect_status") Then 'If Defect/Object status
            If sValue = "All" Then
                If sHistoryField <> "" Then
                    sFilter = sColmnPrefix & sField & " not like ''"
                Else
                    sFilter = sColmnPrefix & sField & " <> ''"
                End If
            Else
                stemp = oDL.Get_Ref_Code(oErr, oConn, sValue, True, False, sObjType, "")
                If oErr.getNoOfErr > 0 Then
                    GoTo ErrHandler
                End If

                sFilter = sColmnPrefix & sField & " " & sOperator & " '" & stemp & "'"

            End If

        ElseIf sValueTable = "OBJ_TYPE" And (sFieldName = "Obj_category" Or sFieldName = "Defect_category" Or sFieldName = "Category") Then 'If Defect/Object category
            ' Category calls Get_Ref_Code with the category flag instead. The lookup runs before
            ' the "All" test, so a lookup failure is reported even when "All" is chosen.
            stemp = oDL.Get_Ref_Code(oErr, oConn, sValue, False, True, sObjType, "")
            If oErr.getNoOfErr > 0 Then
                GoTo ErrHandler
            End If

            If sValue = "All" Then
                If sHistoryField <> "" Then
                    sFilter = sColmnPrefix & sField & " not like ''"
                Else
                    sFilter = sColmnPrefix & sField & " <> ''"
                End If
            Else
                sFilter = sColmnPrefix & sField & " " & sOperator & " '" & stemp & "'"
            End If


        ElseIf sValueTable = "OBJ_TYPE" And sRefTable <> "" Then 'If Defect/Object Detection type
            If sValue = "All" Then
                If sHistoryField <> "" Then
                    sFilter = sColmnPrefix & sField & " not like ''"
                Else
                    sFilter = sColmnPrefix & sField & " <> ''"
                End If
            Else
                stemp = oDL.Get_Ref_Code(oErr, oConn, sValue, False, False, "", sRefTable)
                If oErr.getNoOfErr > 0 Then
                    GoTo ErrHandler
                End If

                sFilter = sColmnPrefix & sField & " " & sOperator & " '" & stemp & "'"
            End If
        Else

            ' TextNum columns compare numbers unquoted and other text quoted: "12" gives
            ' "O.CS3=12" and "A1" gives "O.CS3='A1'". An empty value compares with ''. No spaces
            ' surround the operator in this branch.
            If sColumnType = "TextNum" Then
                If sValue = "" Then
                    sFilter = sColmnPrefix & sField & sOperator & "''"
                Else
                    sFilter = sColmnPrefix & sField & sOperator & Get_Numeric_Or_Quoted(sValue)
                End If
            ElseIf sColumnType = "Date" Then

                ' Dates go through Format_Date, which yields a SQL Server convert(smalldatetime,
                ' ..., 103) expression. For ">" the bound is 23:59:00 of the day, so only later
                ' days match; for "<" it is 00:00:00, so only earlier days match.
                If sValue = "" Then
                    sFilter = sColmnPrefix & sField & sOperator & "''"
                Else
                    If sOperator = ">" Then
                        sFilter = sColmnPrefix & sField & " > " & Format_Date(oErr, sValue, "23:59:00")
                    ElseIf sOperator = "<" Then
                        sFilter = sColmnPrefix & sField & " < " & Format_Date(oErr, sValue, "00:00:00")
                    ElseIf sOperator = "=" Then
                        ' A value with a hyphen is read as a relative range "N-Unit". Example
                        ' "3-Day/s": from three days before now at 00:00:00 up to today at
                        ' 23:59:59. Weeks, months and years count 7, 30 and 365 days per unit. An
                        ' unknown unit builds nothing and falls to the absolute-date case below.
                        lIndex = InStr(1, sValue, "-")

                        If lIndex <> 0 Then 'If relative day field
                            sDOLValue = VB.Left(sValue, lIndex - 1)
                            sDOLType = VB.Right(sValue, Len(sValue) - lIndex)

                            If sDOLType = "Day/s" Then
                                sFilter = sColmnPrefix & sField & " >= " & Format_Date(oErr, DateTime.FromOADate(Now.ToOADate - CInt(sDOLValue)), "00:00:00")
                                sFilter = sFilter & " AND " & sColmnPrefix & sField & " <= " & Format_Date(oErr, Now, "23:59:59")
                            ElseIf sDOLType = "Week/s" Then
                                sFilter = sColmnPrefix & sField & " >= " & Format_Date(oErr, DateTime.FromOADate(Now.ToOADate - (CInt(sDOLValue) * 7)), "00:00:00")
                                sFilter = sFilter & " AND " & sColmnPrefix & sField & " <= " & Format_Date(oErr, Now, "23:59:59")
                            ElseIf sDOLType = "Month/s" Then
                                sFilter = sColmnPrefix & sField & " >= " & Format_Date(oErr, DateTime.FromOADate(Now.ToOADate - (CInt(sDOLValue) * 30)), "00:00:00")
                                sFilter = sFilter & " AND " & sColmnPrefix & sField & " <= " & Format_Date(oErr, Now, "23:59:59")
                            ElseIf sDOLType = "Year/s" Then
                                sFilter = sColmnPrefix & sField & " >= " & Format_Date(oErr, DateTime.FromOADate(Now.ToOADate - (CInt(sDOLValue) * 365)), "00:00:00")
                                sFilter = sFilter & " AND " & sColmnPrefix & sField & " <= " & Format_Date(oErr, Now, "23:59:59")
                            End If
                        End If

                        ' An absolute date with "=" covers the whole day, from 00:00:00 to
                        ' 23:59:59.
                        If sFilter = "''" Then
                            sFilter = sColmnPrefix & sField & " >= " & Format_Date(oErr, sValue, "00:00:00")
                            sFilter = sFilter & " AND " & sColmnPrefix & sField & " <= " & Format_Date(oErr, sValue, "23:59:59")
                        End If

                    ElseIf sOperator = "<>" Then

                        ' For "<>", the day is excluded by matching either before its start or
                        ' after 23:59:00.
                        sFilter = "(" & sColmnPrefix & sField & " < " & Format_Date(oErr, sValue, "00:00:00")
                        sFilter = sFilter & " OR " & sColmnPrefix & sField & " > " & Format_Date(oErr, sValue, "23:59:00") & ")"

                    ElseIf sOperator = ">=" Then

                        ' ">=" matches the day itself or any later time; "<=" below mirrors it
                        ' with the day itself or any earlier time.
                        sFilter = "(" & sColmnPrefix & sField & " >= " & Format_Date(oErr, sValue, "00:00:00")
                        sFilter = sFilter & " AND " & sColmnPrefix & sField & " <= " & Format_Date(oErr, sValue, "23:59:59") & ")"
                        sFilter = sFilter & " OR (" & sColmnPrefix & sField & " > " & Format_Date(oErr, sValue, "23:59:00") & ")"

                    ElseIf sOperator = "<=" Then

                        sFilter = "(" & sColmnPrefix & sField & " < " & Format_Date(oErr, sValue, "00:00:00") & ")"
                        sFilter = sFilter & " OR (" & sColmnPrefix & sField & " >= " & Format_Date(oErr, sValue, "00:00:00")
                        sFilter = sFilter & " AND " & sColmnPrefix & sField & " <= " & Format_Date(oErr, sValue, "23:59:59") & ")"

                    End If


                End If

            Else
                ' Like is a contains-search: the value is wrapped in % wildcards and its single
                ' quotes are doubled, so "abc" on Obj_name gives O.Obj_name Like N'%abc%'. An
                ' empty value turns into an equality with ''.
                If sOperator = "Like" Then ' object

                    If sValue = "" Then
                        sFilter = sColmnPrefix & sField & " = ''"
                    Else
                        sFilter = sColmnPrefix & sField & " Like " & snull & "'%" & Replace(sValue, "'", "''") & "%'"
                    End If

                Else

                    ' Not Like uses the same pattern, but an empty value keeps the operator and
                    ' compares with ''.
                    If sOperator = "Not Like" Then

                        If sValue = "" Then
                            sFilter = sColmnPrefix & sField & " " & sOperator & " '' "
                        Else
                            sFilter = sColmnPrefix & sField & " " & sOperator & " " & snull & "'%" & Replace(sValue, "'", "''") & "%'"
                        End If

                    Else

                        ' When sSpecialField is given, it replaces the prefixed column with a
                        ' caller-supplied expression, while the operator and quoted value stay the
                        ' same.
                        If sSpecialField = "" Then
                            sFilter = sColmnPrefix & sField & " " & sOperator & " '" & Replace(sValue, "'", "''") & "'"
                        Else
                            sFilter = sSpecialField & " " & sOperator & " '" & Replace(sValue, "'", "''") & "'"
                        End If

                    End If 'If "NOT LIKE"

                End If 'If "LIKE"

            End If

        End If

ErrHandler:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            ' Unlike Get_Object_Type, this handler overwrites Description and MethodName instead
            ' of appending. pos, reported as "Look for the number", holds the second dot's
            ' position from the version branch and is 0 elsewhere.
            oErr.Description = Err.Description
            oErr.Number = Err.Number

            If Not Err.Number = 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & _
                                ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Filter_Value"
            oErr.UserDesc = Trace & ", note:Failed to get search filter" & vbCrLf & _
                     "History field:" & sHistoryField & _
                     "Field name:" & sFieldName & _
                     "Operator:" & sOperator & _
                     "Value:" & sValue & _
                     "Column type:" & sColumnType & _
                     "Look for the number:" & pos
            oErr.Time = Now
            oErr.Push()
        End If
        ''
        rsUsers = Nothing
        rsRefTable = Nothing
        oDL = Nothing
        rsVer = Nothing
        cCurVerColl = Nothing
        ' This runs on both the success and error paths. After a pushed error, sFilter may still
        ' be the initial '' or a partial predicate.
        Get_Filter_Value = sFilter
    End Function '' - Get_Filter_Value

    '--------------------------------------------------------------------------------------
    ' Purpose	: Set select qry for grid
    '--------------------------------------------------------------------------------------
    Public Function Set_Select_Qry_For_Grid(ByVal sTableName As String, ByVal sPrefixTable As String, Optional ByRef bGetOnlyTextColumns As Boolean = False, Optional ByRef bGetAllColumns As Boolean = False) As String

        ' The function returns the SELECT column list for the OBJECTS or DEFECTS grid; any other
        ' table name yields an empty string.
        Dim sSelectQry As String
        sSelectQry = ""

        ' add prefix table 
        Dim sPrefix As Boolean
        ' A non-empty alias gets a trailing dot, so "O" gives "O.ID,O.Project_id,...". The alias
        ' parameter is ByVal, so appending the dot does not change the caller's string.
        sPrefix = sPrefixTable <> ""
        If sPrefix Then sPrefixTable = sPrefixTable & "."

        If sTableName = "OBJECTS" Then
            ' bGetOnlyTextColumns returns only the description column, for queries that load the
            ' long text separately.
            If bGetOnlyTextColumns Then
                sSelectQry = sPrefixTable & "Obj_description"
            Else
                ' The description is selected as the empty literal '' as Obj_description, so the
                ' grid still gets that column name without reading the text. The literal carries
                ' no alias prefix.
                sSelectQry = sPrefixTable & "ID," & _
                        sPrefixTable & "Project_id," & _
                        sPrefixTable & "Obj_key," & _
                        sPrefixTable & "Obj_name," & _
                        sPrefixTable & "Obj_type," & _
                        sPrefixTable & "Obj_status," & _
                        sPrefixTable & "Obj_version," & _
                        sPrefixTable & "Obj_priority," & _
                        sPrefixTable & "Obj_category," & _
                        sPrefixTable & "Assigned_to," & _
                        sPrefixTable & "Created_date," & _
                        sPrefixTable & "Created_by," & _
                        sPrefixTable & "Updated_date," & _
                        sPrefixTable & "Updated_by," & _
                        sPrefixTable & "Due_date," & _
                        sPrefixTable & "Lock_user," & _
                        sPrefixTable & "Obj_ver_release," & _
                        sPrefixTable & "Obj_ver_build," & _
                        sPrefixTable & "Start_date," & _
                        sPrefixTable & "Effort_estimation," & _
                        sPrefixTable & "Obj_order," & _
                        sPrefixTable & "PF_Parent," & _
                        sPrefixTable & "Notif_Parent," & _
                        sPrefixTable & "CS1," & sPrefixTable & "CS2," & sPrefixTable & "CS3," & sPrefixTable & "CS4," & sPrefixTable & "CS5," & sPrefixTable & "CS11," & sPrefixTable & "CS12," & sPrefixTable & "CS13," & sPrefixTable & "CS14," & sPrefixTable & "CS15," & sPrefixTable & "CS6," & sPrefixTable & "CS7," & sPrefixTable & "CS8," & sPrefixTable & "CS9,'' as Obj_description," & sPrefixTable & "CS10," & sPrefixTable & "Earned_value "


                ' bGetAllColumns appends the real description column after the empty literal.
                If bGetAllColumns Then
                    sSelectQry = sSelectQry & "," & sPrefixTable & "obj_description"
                End If
            End If
        ElseIf sTableName = "DEFECTS" Then

            If bGetOnlyTextColumns Then
                sSelectQry = sPrefixTable & "Defect_description"
            Else
                sSelectQry = sPrefixTable & "ID," & _
                        sPrefixTable & "Obj_id," & _
                        sPrefixTable & "Defect_key," & _
                        sPrefixTable & "Defect_name," & _
                        sPrefixTable & "Defect_type," & _
                        sPrefixTable & "Defect_status," & _
                        sPrefixTable & "Reported_view," & _
                        sPrefixTable & "Defect_category," & _
                        sPrefixTable & "Defect_priority," & _
                        sPrefixTable & "Defect_severity," & _
                        sPrefixTable & "Assigned_to," & _
                        sPrefixTable & "Detected_by," & _
                        sPrefixTable & "Detection_date," & _
                        sPrefixTable & "Due_date," & _
                        sPrefixTable & "Updated_by," & _
                        sPrefixTable & "Updated_date," & _
                        sPrefixTable & "Found_version," & _
                        sPrefixTable & "Target_version," & _
                        sPrefixTable & "Fixed_version," & _
                        sPrefixTable & "Start_date," & _
                        sPrefixTable & "Effort_estimation," & _
                        sPrefixTable & "PF_Parent," & _
                        sPrefixTable & "Notif_Parent," & _
                        sPrefixTable & "CS1," & sPrefixTable & "CS2," & sPrefixTable & "CS3," & sPrefixTable & "CS4," & sPrefixTable & "CS5," & sPrefixTable & "CS6," & sPrefixTable & "CS7," & sPrefixTable & "CS8," & sPrefixTable & "CS9,'' as Defect_description," & sPrefixTable & "CS10," & _
                        sPrefixTable & "Earned_value "


                If bGetAllColumns Then
                    sSelectQry = sSelectQry & "," & sPrefixTable & "Defect_description"
                End If
            End If
        End If
' No error trap is set in this function, so this label is only a fall-through point and runtime
' errors propagate to the caller.
ErrHandler:
        Set_Select_Qry_For_Grid = sSelectQry
    End Function '' - Set_Select_Qry_For_Grid

    '--------------------------------------------------------------------------------------
    ' Purpose	: Handle null variables
    ' Return	: Adjust string
    '--------------------------------------------------------------------------------------
    Public Function HandleNullVar(ByVal StrVar) As String

        ' Database nulls become an empty string. Any other value is converted with ToString and
        ' trimmed, so " 12 " becomes "12".
        If IsDBNull(StrVar) Then
            HandleNullVar = ""
            Exit Function
        End If

        HandleNullVar = Trim(StrVar.ToString)

    End Function '' - HandleNullVar

    '----------------------------------------------------------------------------------------------------------------------
    ' Purpose	: Devide the version int it's componants Major,Minor,building and release
    '           : and return a collection of version numbers
    ' Returns   : A Collection that contains the active version data 
    ' Output    : coll(1)=Major , coll(2)=Minor , coll(3)=Release , coll(4)=Build
    '----------------------------------------------------------------------------------------------------------------------
    Public Function Get_Ver(ByRef oErr As cErr, ByVal verStr As String) As Collection

        ' The function returns a Collection of at least four string parts of a dotted version. The
        ' parts are not checked for digits.
        On Error GoTo ErrHandler
        Dim strTemp As String
        Dim cVerColection As New Collection
        Dim i As Short
        Dim sChar As String
        ' The result is bound to the collection before parsing, so even after an error the caller
        ' receives the parts collected so far. Setting cVerColection to Nothing at the end only
        ' clears the local reference; the returned collection is unaffected.
        Get_Ver = cVerColection
        'Devide the version int it's componants Major,Minor,building and release
        strTemp = "" ' Local temporary String
        ' Start Runing for Loop Across the version string
        For i = 1 To Len(verStr)
            sChar = Mid(verStr, i, 1)
            ' If Char in Version String is a Dot '.', cut the devision version 
            ' Push the Divided string digit into the Collection
            ' Clean the temp char
            If sChar = "." Then
                ' An empty part, as in "3..5", is stored as "0".
                If strTemp = "" Then
                    strTemp = "0"
                End If
                cVerColection.Add(strTemp)
                strTemp = ""
                ' Else Add the char to the tempString
            Else : strTemp = strTemp & sChar
            End If

        Next
        If strTemp = "" Then
            strTemp = "0"
        End If
        ' The last part has no trailing dot, so it is added after the loop. An empty version
        ' string therefore still yields one "0" here.
        cVerColection.Add(strTemp) 'Version Release number

        ' If the collection size is less than 4, Add '0' into the collection as
        ' unassign devision.
        For i = cVerColection.Count To 3
            cVerColection.Add("0") 'each undefined version number is defined by 0
        Next i
        Get_Ver = cVerColection

ErrHandler:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Not Err.Number = 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & _
                                    ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Ver"
            oErr.UserDesc = Trace & ", note:" & "Fail to get version"
            oErr.Time = Now
            oErr.Push()
        End If

        cVerColection = Nothing
    End Function '' - Get_Ver

    ''' <summary>
    ''' The function lists, as quoted and comma-separated version strings, every known version that
    ''' satisfies sOperator against sValue. Versions are encoded as numbers, sorted ascending
    ''' without duplicates, decoded back to "a.b.c.d" text, and selected by position relative to the
    ''' entry equal to sValue. The list always starts with 'EMPTY', so the caller's IN clause is
    ''' never empty.
    ''' </summary>
    Private Function Get_Version_Range_String(ByRef oErr As cErr, ByRef oConn As Connection, _
        ByVal sOperator As String, ByVal sFieldName As String, ByVal sValue As String, ByVal lVerView As Integer, _
        Optional ByVal lVersionID As Integer = -1, Optional ByVal lProjectID As Integer = -1, Optional ByVal lSolutionID As Integer = 0) As String

        On Error GoTo ErrHandler
        Dim pos1 As Integer
        Dim pos2 As Integer ' temp variable to hold the string index
        Dim pos3 As Integer ' temp variable to hold the string index
        Dim lEndIndex As Integer
        Dim oDL As New cDataLayer
        Dim rsVerList As New Recordset 'The defect versions list
        Dim horder As Object ' temp variable to hold version numbers
        Dim ArrVer() As Object
        Dim sVerField As String ' Found version / Fix Version
        Dim i As Short
        Dim j As Short
        Dim b As Short
        Dim bIssueList As Boolean ' True if the current Project is issues else False
        bIssueList = True
        horder = New Object
        Dim ver As Object
        Dim sVer As String
        Dim sVerPart As String
        ReDim ArrVer(0)
        sVer = ""
        ' map the field caption to the column name
        Select Case sFieldName
            Case "Found Version"
                sVerField = "Found_version"
            Case "Fixed Version"
                sVerField = "Fixed_version"
            Case "Target Version"
                sVerField = "Target_version"
        End Select
        ' get version ID if not defined
        If lVersionID < 1 Then
            If lSolutionID > 0 Then
                If lProjectID > 0 Then
                    rsVerList = oDL.Get_Solutions_Projects(oErr, oConn, lSolutionID, lVerView)
                    If oErr.getNoOfErr > 0 Then GoTo ErrHandler
                    rsVerList.Filter = "project_id=" & lProjectID

                    If rsVerList.RecordCount > 0 Then
                        lVersionID = rsVerList.Fields("project_version").Value
                    End If
                Else
                    lVersionID = lVerView
                End If
            Else
                lVersionID = lVerView
            End If
        End If

        ' The field name "R.Run_version" selects test-run versions; every other name reads the
        ' version values of that defect field under the chosen version.
        If sFieldName = "R.Run_version" Then
            bIssueList = False
            rsVerList = oDL.Get_TEST_RUN_Versions(oErr, oConn)
        Else
            rsVerList = oDL.Get_Defects_VerField_By_View_Version(oErr, oConn, lVersionID, sFieldName)
        End If

        If oErr.getNoOfErr > 0 Then GoTo ErrHandler

        While Not rsVerList.EOF
            ver = New Object

            ' Get dot positions
            pos1 = InStr(1, rsVerList.Fields("Version").Value, ".", CompareMethod.Binary)
            pos2 = InStr(pos1 + 1, rsVerList.Fields("Version").Value, ".", CompareMethod.Binary)
            pos3 = InStr(pos2 + 1, rsVerList.Fields("Version").Value, ".", CompareMethod.Binary)

            ' Add to the Version Object the value of the first Number
            If pos1 > 1 Then
                ver = 1000000000 * CDbl((VB.Left(rsVerList.Fields("Version").Value, pos1 - 1)))
            End If
            ' If string length larger than 3, copy the rest of the string 
            If pos2 > 3 Then
                ver = ver + (10000000 * Mid(rsVerList.Fields("Version").Value, pos1 + 1, pos2 - pos1 - 1))
            End If
            If pos3 > 5 Then
                ver = ver + 10000 * Mid(rsVerList.Fields("Version").Value, pos2 + 1, pos3 - pos2 - 1)
                ver = ver + Mid(rsVerList.Fields("Version").Value, pos3 + 1, Len(rsVerList.Fields("Version").Value) - pos3)
            End If

            ' if array is emty , redimension the array
            If UBound(ArrVer) = 0 Then
                ReDim ArrVer(1)
                ArrVer(0) = ver
            Else
                For i = 0 To UBound(ArrVer) - 1
                    If ver = ArrVer(i) Then
                        Exit For
                    ElseIf ver < ArrVer(i) Then
                        ' Example: [5, 9] plus 7 grows to UBound 3, moves 9 to slot 2 and stores 7
                        ' in slot 1.
                        ReDim Preserve ArrVer(UBound(ArrVer) + 1) ' Increase the array
                        For j = UBound(ArrVer) - 1 To i + 1 Step -1
                            ArrVer(j) = ArrVer(j - 1)
                        Next
                        ArrVer(i) = ver
                        Exit For
                    ElseIf ver > ArrVer(i) Then

                        If i = UBound(ArrVer) - 1 Then
                            ReDim Preserve ArrVer(UBound(ArrVer) + 1) ' Increase the array
                            ArrVer(i + 1) = ver
                        End If

                    End If
                Next i
            End If
            ' ver is reset so the next row starts from zero instead of adding to this version.
            ver = 0
            rsVerList.MoveNext()
        End While

        ' 'EMPTY' heads the list so the IN clause stays valid even when no version matches.
        sVer = "'EMPTY'"
        ' lEndIndex starts past the last index and moves to the position where the decoded version
        ' equals sValue. Each operator then selects entries before, at or after that position.
        lEndIndex = UBound(ArrVer)
        For i = 0 To UBound(ArrVer) - 1
            ' get of the version - Major - Minor - Release - Build

            ver = Int(ArrVer(i) / 1000000000)
            ArrVer(i) = ArrVer(i) - 1000000000 * ver

            sVerPart = ver & "."

            ver = Int(ArrVer(i) / 10000000)
            ArrVer(i) = ArrVer(i) - 10000000 * ver

            sVerPart = sVerPart & ver & "."

            ver = Int(ArrVer(i) / 10000)
            ArrVer(i) = ArrVer(i) - 10000 * ver

            sVerPart = sVerPart & ver & "."
            ArrVer(i) = sVerPart & ArrVer(i) Mod 10000

            If sOperator = "=" And sValue = ArrVer(i) Then
                sVer = "'" & ArrVer(i) & "'"
                Exit For
            ElseIf sOperator = ">" Then
                If sValue = ArrVer(i) Then
                    lEndIndex = i
                End If

                If i > lEndIndex Then
                    sVer = sVer & ",'" & ArrVer(i) & "'"
                End If

            ElseIf sOperator = ">=" Then

                If sValue = ArrVer(i) Then
                    lEndIndex = i
                End If

                If Not i < lEndIndex Then
                    sVer = sVer & ",'" & ArrVer(i) & "'"
                End If


            ElseIf sOperator = "<" Then

                If sValue = ArrVer(i) Then
                    lEndIndex = i
                End If

                If i < lEndIndex Then
                    sVer = sVer & ",'" & ArrVer(i) & "'"
                End If

            ElseIf sOperator = "<=" Then
                If sValue = ArrVer(i) Then
                    lEndIndex = i
                End If

                If Not i > lEndIndex Then
                    sVer = sVer & ",'" & ArrVer(i) & "'"
                End If

            ElseIf sOperator = "<>" Then
                If sValue = ArrVer(i) Then
                    lEndIndex = i
                End If
                If Not i = lEndIndex Then
                    sVer = sVer & ",'" & ArrVer(i) & "'"
                End If
            End If
        Next i

ErrHandler:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Not Err.Number = 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & _
                        ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Fill_Version_Combo_By_Field_Name"
            oErr.UserDesc = Trace & ", note:" & "Fail to fill defect version"
            oErr.Time = Now
            oErr.Push()
        End If
        rsVerList = Nothing
        oDL = Nothing
        ReDim ArrVer(0)
        ' ArrVer is emptied and sVer is returned on every path, including after a pushed error.
        Get_Version_Range_String = sVer
    End Function

    '--------------------------------------------------------------------------------------
    ' Purpose: 	Format date to DB date format
    ' Returns: 	The string formatted 
    '--------------------------------------------------------------------------------------
    Public Function Format_Date(ByRef oErr As cErr, ByVal dateStr As Object, Optional ByVal timeStr As String = "") As String
        ' The function turns a date into a SQL Server expression of the form
        ' convert(smalldatetime,'DD/MM/YYYY hh:mm:ss',103). Style 103 tells CONVERT to read the
        ' text as day/month/year.
        On Error GoTo Format_Date_Err
        ' Local declaretion
        Dim sConvertedDate As String
        Dim stempDay As String
        Dim stempMon As String
        Dim stempYear As String
        Dim sDBDateStr As String

        ' A missing value becomes the unquoted SQL keyword null.
        If IsNothing(dateStr) Then
            Format_Date = "null"
            Exit Function
        End If

        ' In .NET format strings, "/" stands for the culture's date separator, so the result may
        ' use another character. The fixed positions below pick the day (characters 1–2), month
        ' (4–5) and year (last 4) and rejoin them with "/".
        sConvertedDate = CStr(Format(dateStr, "dd/MM/yyyy"))
        stempDay = Left(sConvertedDate, 2) & "/"
        stempMon = Mid(sConvertedDate, 4, 2) & "/"
        stempYear = Right(sConvertedDate, 4)
        sConvertedDate = stempDay & stempMon & stempYear


        ' timeStr is appended after a space. The date part never carries a time, so passing Now
        ' gives today's date with the requested time.
        If timeStr <> "" Then
            sDBDateStr = "convert(smalldatetime,'" & sConvertedDate & " " & timeStr & "',103)"
        Else
            sDBDateStr = "convert(smalldatetime,'" & sConvertedDate & "',103)"

        End If

        Format_Date = sDBDateStr


Format_Date_Err:
        ' On failure the function result stays unassigned, and the message lists the input and the
        ' intermediate strings.
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Not Err.Number = 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & _
                            ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Format_Date"
            oErr.UserDesc = Trace & ", note:" & "Fail to format date" & _
                    ": " & vbCrLf & _
                    "Input date: " & dateStr & vbCrLf & _
                    "Formatted date: " & sConvertedDate & vbCrLf & _
                    "Date string to DB: " & sDBDateStr
            oErr.Time = Now
            oErr.Push()
        End If


    End Function '' - Format_Date

    '----------------------------------------------------------------------------------------------------------------------
    ' purpose : get all children node of input node
    ' input   : node
    ' output  : sAll - all the childre of node 
    '----------------------------------------------------------------------------------------------------------------------
    Public Function Get_All_Children(ByRef oErr As cErr, ByRef oConn As Connection, ByVal Parent_ID As Integer, ByVal lVersionID As Integer, _
                                     ByVal strEntity As String, Optional ByVal depthLevel As Short = -1, Optional ByVal bGetOnlyDeleted As Boolean = False, _
                                     Optional ByVal bIncludingHead As Boolean = False, Optional ByRef RSExist As Recordset = Nothing, _
                                     Optional ByVal bIncludeLinkedItems As Boolean = True) As String

        ' The function returns the comma-separated IDs of a node and its descendants in
        ' breadth-first order. When depthLevel is not -1, the walk stops depthLevel generations
        ' below the node.
        On Error GoTo ErrHandler

        Dim oDL As New cDataLayer
        Dim returnString As String
        Dim lCommaPos As Integer
        Dim level As Short
        Dim rsItems As New Recordset
        Dim searchStr As String
        Dim parentKey As String
        Dim unVisibleNode As Boolean
        Dim strFilter As String

        strFilter = ""
        Get_All_Children = ""
        returnString = ""

        ' Linked items are rows with action_type LINK. This clause is added to both the root
        ' filter and the child filters.
        If Not bIncludeLinkedItems Then
            strFilter = " and action_type<>'LINK'"
        End If

        If depthLevel = -1 Then
            ' depthLevel -1 marks an unlimited walk.
            unVisibleNode = True
        End If

        ' A recordset passed in RSExist is reused instead of querying the tree nodes again. Its
        ' Filter is changed here and is not restored.
        If RSExist Is Nothing Then
            rsItems = oDL.Get_Treeview_Nodes(oErr, oConn, CStr(lVersionID), strEntity, bGetOnlyDeleted, "O.ID, V2.ID AS ParentID", "GENERAL", "", bIncludingHead, False)
            If oErr.getNoOfErr > 0 Then GoTo ErrHandler
        Else
            rsItems = RSExist
        End If
        ' If the root ID is not present, control jumps past the logging to the cleanup, returning
        ' an empty string without an error.
        rsItems.Filter = "ID=" & CStr(Parent_ID) & strFilter
        If rsItems.RecordCount = 0 Then
            GoTo ErrHandlerNORS
        Else
            rsItems.MoveFirst()

            searchStr = CStr(rsItems.Fields("ID").Value)

            parentKey = ""
            returnString = ""
            level = 1

            ' searchStr is a queue of IDs. Before the first child of each expanded node, an "L<n>"
            ' marker records the level that was current when the children were queued. Reading a
            ' marker sets level to n + 1 and then takes the ID behind it, which is always present
            ' because the marker is written just before an ID. IDs are numeric, so only markers
            ' contain "L".
            While searchStr <> ""
                '' on tbhe first time , search string will be the root key,
                '' afterward - the neibghors keys of the origon element

                lCommaPos = InStr(1, searchStr, ",", CompareMethod.Binary)
                If lCommaPos = 0 Then
                    parentKey = searchStr
                    searchStr = ""
                    If returnString = "" Then
                        returnString = parentKey
                    Else
                        returnString = returnString & "," & parentKey
                    End If
                Else
                    ' Example: root 1 has children 2 and 3, and 2 has child 4. The queue goes "1"
                    ' → "L1,2,3" → "3,L2,4" → "L2,4" → "", and the result is "1,2,3,4".
                    parentKey = VB.Left(searchStr, lCommaPos - 1)
                    searchStr = VB.Right(searchStr, Len(searchStr) - lCommaPos)
                    If InStr(1, parentKey, "L", CompareMethod.Binary) <> 0 Then
                        level = CShort(VB.Right(parentKey, Len(parentKey) - 1)) + 1
                        lCommaPos = InStr(1, searchStr, ",", CompareMethod.Binary)
                        If lCommaPos = 0 Then
                            parentKey = searchStr
                            searchStr = ""
                        Else
                            parentKey = VB.Left(searchStr, lCommaPos - 1)
                            searchStr = VB.Right(searchStr, Len(searchStr) - lCommaPos)
                        End If
                    End If
                    If returnString = "" Then
                        returnString = parentKey
                    Else
                        returnString = returnString & "," & parentKey
                    End If

                End If
                ' Children are the rows whose ParentID is the current key. The root's own ID is
                ' excluded, so a row pointing back to the root is not queued again.
                rsItems.Filter = "ParentID = " & parentKey & " AND ID <> " & CStr(Parent_ID) & strFilter
                If rsItems.RecordCount > 0 Then
                    rsItems.MoveFirst()

                    lCommaPos = 0
                    While Not rsItems.EOF
                        ' Children are queued when the walk is unlimited or the current level is
                        ' within depthLevel. The root's children are queued at level 1, so
                        ' depthLevel 1 returns the root and its direct children only.
                        If (level <= depthLevel And Not unVisibleNode) Or unVisibleNode Then
                            If searchStr <> "" Then
                                searchStr = searchStr & ","
                            End If
                            ' lCommaPos is reused here as a flag, so only one marker is written
                            ' per expanded node.
                            If lCommaPos = 0 Then
                                searchStr = searchStr & "L" & CStr(level) & ","
                                lCommaPos = 1
                            End If
                            searchStr = searchStr & rsItems.Fields("ID").Value
                        End If
                        rsItems.MoveNext()
                    End While
                End If
            End While
        End If
        Get_All_Children = returnString
ErrHandler:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Not Err.Number = 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & _
                            ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_All_Children"
            oErr.UserDesc = Trace & ", note:" & "Fail to all object's childrens defects"
            oErr.Time = Now
            oErr.Push()
        End If
' This cleanup is shared by the normal, error and not-found exits.
ErrHandlerNORS:
        oDL = Nothing
        rsItems = Nothing

    End Function '' - Get_All_Children

    '-------------------------------------------------------------------------------------------------------------------------------
    '    Get the object ID from the object key
    '-------------------------------------------------------------------------------------------------------------------------------
    Public Function Get_Object_ID(ByRef oErr As cErr, ByVal obj_key As String) As Integer

        On Error GoTo ErrHandler
        Dim obj_ID As Integer
        Dim iIndex As Short
        Dim sTempStr As String ' Temp string holder

        ' Example: "PRJ@REQ-15" gives "REQ-15" after the "@" and "15" after the hyphen, converted
        ' to 15. Without a hyphen, the whole text after "@" is converted. A non-numeric tail
        ' raises a conversion error, which is logged, and the result stays 0.
        iIndex = InStr(1, obj_key, "@")
        sTempStr = Right(obj_key, Len(obj_key) - iIndex)

        iIndex = InStr(1, sTempStr, "-")
        obj_ID = Right(sTempStr, Len(sTempStr) - iIndex)
        Get_Object_ID = obj_ID

ErrHandler:
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Not Err.Number = 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & _
                            ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Object_ID"
            oErr.UserDesc = Trace & ", note:" & "Fail to get object id"
            oErr.Time = Now
            oErr.Push()
        End If

    End Function '' - Get_Object_ID

    ' --------------------------------------------------------------------------------------------------------------------
    ' for each solution , get the project IDs in the Solution and concatinate the IDs in to a String (Project_id_1,...) 
    ' --------------------------------------------------------------------------------------------------------------------
    Public Function Get_Solution_Project_String(ByRef oErr As cErr, ByRef RS As Recordset) As String
        ' The function joins the project_id of every row with commas, so rows 4 and 7 give "4,7"
        ' and an empty recordset gives "". The Filter is cleared first so every row counts, and
        ' the cursor is left at EOF.
        On Error GoTo ErrHandler
        Dim strTemp As String
        strTemp = "" ' Local Temp string
        ' Clear the filter
        RS.Filter = FilterGroupEnum.adFilterNone
        'Concatinate the projects ids into the string
        If RS.RecordCount > 0 Then
            RS.MoveFirst()
        End If

        While Not RS.EOF
            If strTemp = "" Then
                strTemp = CStr(RS.Fields("project_id").Value)
            Else : strTemp = strTemp & "," & RS.Fields("project_id").Value
            End If
            RS.MoveNext()
        End While
        Get_Solution_Project_String = strTemp
ErrHandler:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Not Err.Number = 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & _
                            ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Solution_Project_String"
            oErr.UserDesc = Trace & ", note:" & "Failed to get solution project "
            oErr.Time = Now
            oErr.Push()
        End If
    End Function '' - Get_Solution_Project_String

    ' --------------------------------------------------------------------------------------------------------------------
    ' for each solution , get the project versions in the Solution and concatinate them in to a String 
    ' --------------------------------------------------------------------------------------------------------------------

    Public Function Get_Solution_Project_Version_String(ByRef oErr As cErr, ByRef RS As Recordset) As String
        ' This is the same join over project_version, but the caller's current Filter is kept, so
        ' only the visible rows are included. The cursor is left at EOF.
        On Error GoTo ErrHandler
        ' Local Temp string
        Dim strTemp As String


        strTemp = ""

        If RS.RecordCount > 0 Then
            RS.MoveFirst()
        End If

        While Not RS.EOF
            If strTemp = "" Then
                strTemp = CStr(RS.Fields("project_version").Value)
            Else : strTemp = strTemp & "," & RS.Fields("project_version").Value
            End If
            RS.MoveNext()
        End While

        Get_Solution_Project_Version_String = strTemp
ErrHandler:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Not Err.Number = 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & _
                            ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Solution_Project_Version_String"
            oErr.UserDesc = Trace & ", note:" & "Failed to get solution project version"
            oErr.Time = Now
            oErr.Push()
        End If
    End Function '' - Get_Solution_Project_Version_String

    ''' <summary>
    ''' The function returns the tree-view column list using the aliases O (the node), O2 (its
    ''' parent object), V and V2, so the query it is joined into must define those aliases. Only
    ''' "RECYCLE BIN" adds columns, the constants -1 for Updated_date and Updated_by; any other type
    ''' gets the base list.
    ''' </summary>
    Public Function Set_Select_QRY_For_Treeview(ByVal Treeview_Type As String) As String
        Dim strprefix As String
        Dim sRetQry As String

        strprefix = "O."
        sRetQry = strprefix & "ID," & strprefix & "Project_id," & strprefix & "Obj_key," & strprefix & "Obj_name," & strprefix & "Obj_type," & strprefix & "Obj_version," & strprefix & "Obj_ver_release," & strprefix & "Obj_ver_build," & _
              strprefix & "Lock_user," & strprefix & "Obj_order, O2.obj_key AS ParentKey, V.view_version as Current_version , V2.ID AS ParentID  , V.Original_id," & _
              strprefix & "Text_Color," & strprefix & "Is_Bold"
        Select Case Treeview_Type
            Case "GENERAL", "TEST EXEC", "RECONNECT_DEFECT"
            Case "RECYCLE BIN"
                sRetQry = sRetQry & ",-1 as Updated_date,-1 as Updated_by"
        End Select
        Set_Select_QRY_For_Treeview = sRetQry

    End Function
    '--------------------------------------------------------------------------------
    ' Opens the connection according params found in the XML file.
    '   If error occurs - the error is pushed to oErr.
    '--------------------------------------------------------------------------------
    Public Sub Open_connection(ByRef oErr As cErr, ByRef oConn As Connection)
        ' The method reads the database, user, password and server from the XML parameter file in
        ' App_Directory_Parent and points oErr's log file to the same directory. It builds the
        ' connection with cConnection and opens it if it is still closed. The caller's oConn
        ' receives the connection because it is passed ByRef.
        On Error GoTo ErrHandler
        Dim conConnection As New cConnection 'Database connection object

        Dim sUserName As String
        Dim sPassword As String
        Dim sDBServer As String
        Dim sDB As String

        Dim initStr As String
        Dim Param_xml_path As String
        Dim sErrLoc As String

        sErrLoc = ""
        Param_xml_path = App_Directory_Parent & "qpack.xml"

        Dim oXMLDoc As MSXML2.DOMDocument

        ' Create the xml DOM object to handle with the params file

        oErr.LogFilePath = App_Directory_Parent & "docgen.log"

        ' Open the "qpack.xml" file
        '------------------------------------------------------
        On Error Resume Next
        ' Resume Next covers only the creation of the MSXML DOM, so a failure there is reported
        ' with its own location text before the normal trap is restored.
        oXMLDoc = New DOMDocument
        If Err.Number <> 0 Then
            sErrLoc = ": Fail to initialize MSXML2"
            GoTo ErrHandler
        End If

        On Error GoTo ErrHandler
        ' External references are not resolved while loading. If the file or a parameter is
        ' missing, selectSingleNode returns Nothing, and reading .text on it raises an error
        ' handled below.
        oXMLDoc.resolveExternals = False
        oXMLDoc.load(Param_xml_path)
        initStr = "/root/DB/"

        '' Read DB params
        sDB = oXMLDoc.selectSingleNode(initStr & "Param[@Name='DB']/@Value").text
        ' Each XPath picks the Value attribute of the Param element under /root/DB whose Name
        ' attribute is DB, User, Pass or Server.
        sUserName = oXMLDoc.selectSingleNode(initStr & "Param[@Name='User']/@Value").text
        sPassword = oXMLDoc.selectSingleNode(initStr & "Param[@Name='Pass']/@Value").text
        sDBServer = oXMLDoc.selectSingleNode(initStr & "Param[@Name='Server']/@Value").text

        oConn = conConnection.GetConn(sDB, sUserName, sPassword, sDBServer, "SQLSERVER", "", "ADO", oErr)
        If oErr.getNoOfErr > 0 Then GoTo ErrHandler
        ' Open with empty arguments uses the connection string already held by the connection
        ' object.
        If oConn.State = ObjectStateEnum.adStateClosed Then
            oConn.Open("", "", "", ConnectOptionEnum.adConnectUnspecified)
        End If


ErrHandler:
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Not Err.Number = 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & _
                            ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = "mGlobal"
            oErr.MethodName = "Open_connection"
            oErr.UserDesc = Trace & ", note:" & "Fail to initialize " & sErrLoc
            oErr.Time = Now
            oErr.Push()
        End If

        conConnection = Nothing

    End Sub '' - Open_connection
	
    ' -------------------------------------------------------------------------------------------------------------------
    ' Function	: Get_Distinct_Values
    ' Purpose	: returns the collection without repeated values.
    ' --------------------------------------------------------------------------------------------------------------------

    Public Function Get_Distinct_Values(ByVal sValues As String, Optional ByVal sSeperator As String = ",", _
            Optional ByVal sWithout As String = "") As String

        ' lIndex is a Short, so the list can hold at most 32,767 items.
        Dim lIndex As Short
        Dim sNewValues As String
        Dim arrRetrunCol() As String
        sNewValues = ""

        arrRetrunCol = Split(sValues, sSeperator)

        For lIndex = LBound(arrRetrunCol) To UBound(arrRetrunCol)
            ' Each kept item is stored wrapped in "~", so the InStr test matches whole items only:
            ' "1" is not found inside "~12~". Items equal to sWithout are dropped, which by
            ' default removes empty items. For example, "3,12,3,1" builds "~3~,~12~,~1~".
            If InStr(1, sNewValues, "~" & arrRetrunCol(lIndex) & "~") = 0 And arrRetrunCol(lIndex) <> sWithout Then
                sNewValues = sNewValues & IIf(sNewValues <> "", ",", "") & "~" & arrRetrunCol(lIndex) & "~"
            End If
        Next

        ' Removing the tildes gives "3,12,1". The output is joined with commas whatever sSeperator
        ' was, and any "~" inside an item is removed as well.
        Get_Distinct_Values = Replace(sNewValues, "~", "")

    End Function

    '' ******************************************************************************************
    '-------------------------------------------------------------------------------------
    '	Orders children nodes by TV_Order for the impacted Defect,or for DropTarget
    '   of RelatedItems TreeView, or when choosing Relate to item/ Coverage from
    '   RelatedItems tree view which are located by parameters relations
    '-------------------------------------------------------------------------------------
    Public Function Get_Children_By_TV_Order(ByRef oErr As cErr, ByRef oConn As Connection, ByVal lVerView As Integer, _
            ByVal lObjID As Integer, ByVal sChildren As String, ByRef rsItems As Recordset, ByVal strEntity As String, Optional ByVal sNodeOrderMode As String = "Custom") As String

        ' The function returns the subtree under lObjID as comma-separated entries
        ' "ID:level:order", listed depth-first so that each node is followed by its children.
        ' Siblings are ordered by Obj_order and name, or by type and name in "Alphabetic" mode.
        ' The order number is a counter over the whole walk, so each entry's order is unique and
        ' serves as the anchor for inserting its children.
        On Error GoTo ErrHandler
        'Gets children by TV_Order

        Dim sCurLevel As Short
        Dim oDL As New cDataLayer
        Dim rsChildren As New Recordset

        Dim comma As Integer
        Dim parentLevel As Short
        Dim ChildLev As Short
        Dim ParentOrder As Integer
        Dim childOrder As Integer
        Dim lastPos As Integer
        Dim nextPos As Integer
        Dim parentID As Integer
        Dim treeStr As String
        Dim pKey As String
        Dim cKey As String
        Dim allStr As String
        Dim firstLevel As Integer
        Dim lProjectID As Integer

        Get_Children_By_TV_Order = ""
        rsChildren = oDL.Get_Treeview_Nodes(oErr, oConn, CStr(lVerView), strEntity, False, "", "GENERAL", sChildren, False, True)

        If oErr.getNoOfErr > 0 Then GoTo ErrHandler
        rsChildren.Filter = "ID=" & lObjID

        ' If lObjID is not among the loaded nodes, the function returns "" without logging.
        If rsChildren.RecordCount = 0 Then GoTo ErrHandlerNORS

        rsChildren.MoveFirst()

        ParentOrder = 1
        treeStr = rsChildren.Fields("ID").Value & ":1:1"
        cKey = rsChildren.Fields("ID").Value & ":1:1"
        ' Children are kept to the root's project; the filter below applies this at every level.
        lProjectID = rsChildren.Fields("Project_Id").Value

        ''FRANTIC LOOP
        While cKey <> ""
            ''Checking the end of subtree of the lObjID (or to change for special Node passed)
            comma = InStr(1, cKey, ",")
            ' cKey is the queue of entries still to expand, and each entry is split at its two
            ' colons into ID, level and order. For example, "11:2:2" gives parentID 11,
            ' parentLevel 2 and childOrder 2.
            If comma = 0 Then
                lastPos = InStr(1, cKey, ":")
                parentID = VB.Left(cKey, lastPos - 1)
                nextPos = InStr(lastPos + 1, cKey, ":")
                parentLevel = (Mid(cKey, lastPos + 1, nextPos - lastPos - 1))
                childOrder = Mid(cKey, nextPos + 1)
                cKey = ""
            Else
                pKey = VB.Left(cKey, comma - 1)
                lastPos = InStr(1, pKey, ":")
                parentID = VB.Left(pKey, lastPos - 1)
                nextPos = InStr(lastPos + 1, pKey, ":")
                parentLevel = CShort(Mid(pKey, lastPos + 1, nextPos - lastPos - 1))
                childOrder = CInt(Mid(pKey, nextPos + 1))
                cKey = VB.Right(cKey, Len(cKey) - comma)
            End If

            'ListLev - index of level of the list
            ChildLev = ChildLev + 1

            'Filter nodes of children only nodes for parentID and level = level
            rsChildren.Filter = "ParentID = " & CStr(parentID) & " AND ID <> " & CStr(lObjID) & " AND Project_id = " & lProjectID
            allStr = ""
            If sNodeOrderMode = "Alphabetic" Then
                rsChildren.Sort = "obj_type , obj_name "
            Else
                rsChildren.Sort = " Obj_order , obj_name "
            End If
            ' Each child gets the next order number and the parent's level plus one. It is queued
            ' in cKey for expansion and collected in allStr for placement.
            While Not rsChildren.EOF
                ParentOrder = ParentOrder + 1
                pKey = rsChildren.Fields("ID").Value & ":" & CStr(parentLevel + 1) & ":" & CStr(ParentOrder)
                allStr = allStr & IIf((allStr <> ""), ",", "") & pKey
                cKey = cKey & IIf((cKey <> ""), ",", "") & pKey

                rsChildren.MoveNext()
            End While

            If allStr <> "" Then
                ' Children of the root are appended. For any other parent, the batch is inserted
                ' right after the parent's own entry, found by the text ":<order>,". That pattern
                ' can only match an order field, because the ID and level are always followed by a
                ' colon. If the parent is the last entry, there is no trailing comma and the batch
                ' is appended.
                If parentID = lObjID Then
                    treeStr = treeStr & "," & allStr
                Else

                    firstLevel = InStr(1, treeStr, ":" & CStr(childOrder) & ",", CompareMethod.Text)
                    If firstLevel = 0 Then
                        treeStr = treeStr & "," & allStr
                    Else

                        lastPos = firstLevel + Len(CStr(childOrder)) + 1
                        If lastPos = 0 Then
                            treeStr = treeStr & "," & allStr
                        Else
                            ' Example: in "10:1:1,11:2:2,12:2:3", child 13 of node 11 (order 2) is
                            ' placed by finding ":2," at 12. lastPos = 12 + 1 + 1 = 14, giving
                            ' "10:1:1,11:2:2,13:3:4,12:2:3".
                            treeStr = VB.Left(treeStr, lastPos) & allStr & "," & Mid(treeStr, lastPos + 1)
                        End If
                    End If
                End If
            End If

        End While
        Get_Children_By_TV_Order = treeStr

ErrHandler:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Not Err.Number = 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & _
                            ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Children_By_TV_Order"
            oErr.UserDesc = Trace & ", note:" & "Failed to order children"
            oErr.Time = Now
            oErr.Push()
        End If
ErrHandlerNORS:
        rsChildren = Nothing
        oDL = Nothing
    End Function '' - Get_Children_By_TV_Order

    ' --------------------------------------------------------------------------------------------------------------------------------------------------
    ' Type			: Function
    ' Name			: Set_Column_Visible_By_Filter
    ' Returns		: Collection of the visible columns (caption+column name)
    ' Purpose   	: Set the visible , order and wdeth of the Grid Columns for each loaded module
    '------------------------------------------------------------------------------------------------------------------------------------------
    Public Function Set_Column_Visible_By_Filter(ByRef oErr As cErr, ByVal sFilterXML As String, ByVal sFilterType As String, ByRef sRef_Table As String, ByVal lProjectID As Integer, Optional ByVal iExecLevel As Short = 0, Optional ByRef Groups As String = "", Optional ByRef bRelationCol As Boolean = False) As Microsoft.VisualBasic.Collection
        ' The function starts from the stored column definitions of the module's grid and drops
        ' custom-field columns that the item type does not define. It then applies captions,
        ' visibility, order and grouping from the filter XML, collects reference tables into
        ' sRef_Table and visible group settings into Groups, and returns the visible columns in
        ' grid order.
        On Error GoTo ErrHandler
        Dim Found As Boolean
        Dim cColCaption As Microsoft.VisualBasic.Collection
        Dim oDataLayer As cDataLayer
        Dim iVarOk As Integer
        Dim FCPos As Long
        Dim oFilterNode As IXMLDOMNode
        Dim oXMLFilter As New MSXML2.DOMDocument
        cColCaption = New Microsoft.VisualBasic.Collection
        oDataLayer = New cDataLayer
        Dim rsGridCol As New Recordset
        Dim rsCustomFieldCol As New Recordset
        Dim FieldName As String
        Dim sFormName As String
        Dim sGridID As String
        Dim sGridOrder As String
        Dim sRefTable As String
        Dim sItemType As String
        Dim sColShow As String
        Dim lIndex As Integer
        Dim sGroupOn As String
        Dim arrColParams() As String

        sFormName = ""
        sGridID = ""
        sItemType = ""
        iVarOk = 0

        ' get the grid of the module
        Select Case sFilterType
            ' The filter type picks the form and grid whose column definitions are loaded; an
            ' unlisted type leaves both names empty.
            Case gOrcaFilterTypes.Filter_AI, gOrcaFilterTypes.Filter_CR, gOrcaFilterTypes.Filter_Req, gOrcaFilterTypes.Filter_Risk, gOrcaFilterTypes.Filter_Search, gOrcaFilterTypes.Filter_TestCase
                sFormName = "frmSMSearch"
                sGridID = "grdObjects"
            Case gOrcaFilterTypes.Filter_Defects, gOrcaFilterTypes.Filter_Defects_Body
                sFormName = "Main"
                sGridID = "grdDefects"
            Case gOrcaFilterTypes.Filter_ExecHistory
                sFormName = "ctlExecHistoryFilter"
                sGridID = "grdExec"
            Case gOrcaFilterTypes.Filter_MR
                sFormName = "Main"
                sGridID = "grdMRs"
        End Select

        ' get the item type of the module
        Select Case sFilterType
            Case gOrcaFilterTypes.Filter_AI
                sItemType = "ACTION_ITEM"
            Case gOrcaFilterTypes.Filter_CR
                sItemType = "CR"
            Case gOrcaFilterTypes.Filter_Req
                sItemType = "REQ"
            Case gOrcaFilterTypes.Filter_Risk
                sItemType = "RISK"
            Case gOrcaFilterTypes.Filter_TestCase
                sItemType = "T_CASE"
            Case gOrcaFilterTypes.Filter_Defects, gOrcaFilterTypes.Filter_Defects_Body
                sItemType = "DEFECT"
            Case gOrcaFilterTypes.Filter_MR
                sItemType = "MR"
        End Select

        rsGridCol = oDataLayer.Get_SYS_GRID_COLUMNS(oErr, oConn, sFormName, sGridID)
        If oErr.getNoOfErr > 0 Then GoTo ErrHandler

        If sItemType = "" Then
            ' The filter's "Item Type" values come back comma-joined. More than one type resets
            ' sItemType to empty, which skips the custom-field pass below. Found records that the
            ' item data was already loaded.
            sItemType = Return_XML_Obj_ByFieldName(oErr, "Item Type", sFilterXML)
            If oErr.getNoOfErr > 0 Then GoTo ErrHandler
            If InStr(sItemType, ",", CompareMethod.Text) > 0 Then
                sItemType = ""
            End If
            rsCustomFieldCol = oDataLayer.Get_ITEM_DATA(oErr, oConn, lProjectID, sItemType, "")
            If oErr.getNoOfErr > 0 Then GoTo ErrHandler
            Found = True
        End If

        If sItemType <> "" Then
            If Not Found Then
                rsCustomFieldCol = oDataLayer.Get_ITEM_DATA(oErr, oConn, lProjectID, sItemType, "")
                If oErr.getNoOfErr > 0 Then GoTo ErrHandler
            End If

            ' remove the columns of the custom fields that are not defined
            For iVarOk = 1 To 60
                rsCustomFieldCol.Filter = "Column_name='CS" & iVarOk & "'"
                If rsCustomFieldCol.RecordCount = 0 Then
                    rsGridCol.Filter = "grd_column_name='CS" & iVarOk & "'"
                    While Not rsGridCol.EOF
                        rsGridCol.Delete(AffectEnum.adAffectCurrent)
                        rsGridCol.MoveNext()
                    End While
                End If
            Next iVarOk

            ' set the captions of the custom fields
            On Error Resume Next
            rsCustomFieldCol.Filter = FilterGroupEnum.adFilterNone
            If rsCustomFieldCol.RecordCount > 0 Then
                rsCustomFieldCol.MoveFirst()
            End If
            While Not rsCustomFieldCol.EOF
                rsGridCol.Filter = "grd_column_name='" & rsCustomFieldCol.Fields("Column_name").Value & "'"
                If rsGridCol.RecordCount > 0 Then
                    rsGridCol.Fields("col_caption").Value = rsCustomFieldCol.Fields("Item_data_name").Value
                End If
                sRefTable = HandleNullVar(rsCustomFieldCol.Fields("Ref_table").Value)
                If oErr.getNoOfErr > 0 Then GoTo ErrHandler
                If sRefTable <> "" Then
                    sRef_Table = sRef_Table & rsCustomFieldCol.Fields("Column_name").Value & "-" & sRefTable & "|"
                End If
                rsCustomFieldCol.MoveNext()
            End While
            On Error GoTo ErrHandler
        End If

        oXMLFilter.resolveExternals = False
        oXMLFilter.loadXML(sFilterXML)
        FCPos = InStr(1, sFilterXML, "<Column")
        ' Column settings are applied only when the filter text contains a Column element.
        If FCPos > 0 Then
            ' set the visibility, order and grouping of the columns that the filter holds
            On Error Resume Next
            ' Each /Filter/Column node names a grid column and holds text split on "-": the show
            ' flag, the grid order, then the grouping, which may itself contain hyphens. For
            ' example, "Y-3-A-B" gives show Y, order 3 and group "A-B". Errors are ignored here,
            ' so a failing statement for a malformed node is skipped and the loop continues.
            For Each oFilterNode In oXMLFilter.selectNodes("/Filter/Column")
                FieldName = oFilterNode.selectSingleNode("@Name").text
                arrColParams = Split(oFilterNode.selectSingleNode(".").text, "-")
                sGroupOn = ""
                lIndex = 0
                rsGridCol.Filter = "grd_column_name='" & FieldName & "'"
                If rsGridCol.RecordCount > 0 Then
                    For lIndex = 2 To UBound(arrColParams)
                        sGroupOn = sGroupOn & arrColParams(lIndex) & "-"
                    Next lIndex
                    sGroupOn = Mid(sGroupOn, 1, Len(sGroupOn) - 1)
                    sColShow = arrColParams(0)
                    rsGridCol.Fields("groupon").Value = sGroupOn
                    If sColShow = "Y" Then
                        ' Groups collects the grouping of each visible column followed by ";", and
                        ' bRelationCol reports a visible Relations column.
                        Groups = Groups + rsGridCol.Fields("groupon").Value + ";"
                    End If
                    rsGridCol.Fields("col_show").Value = sColShow
                    sGridOrder = arrColParams(1)
                    rsGridCol.Fields("grid_order").Value = sGridOrder
                    If UCase(sColShow) = "Y" And UCase(FieldName) = "RELATIONS" Then
                        bRelationCol = True
                    End If
                End If
            Next
            On Error GoTo ErrHandler
        End If

        ' The leading "|" makes every entry delimited on both sides, as in
        ' "|CS1-<table>|Status-<table>|", so a search for "|name-" matches a whole column name.
        sRef_Table = "|" & sRef_Table
        rsGridCol.Filter = FilterGroupEnum.adFilterNone
        rsGridCol.MoveFirst()
        While Not rsGridCol.EOF
            sRefTable = HandleNullVar(rsGridCol.Fields("col_ref_table").Value)
            If oErr.getNoOfErr > 0 Then GoTo ErrHandler
            If sRefTable <> "" Then
                sRef_Table = sRef_Table & rsGridCol.Fields("grd_column_name").Value & "-" & sRefTable & "|"
            End If
            rsGridCol.MoveNext()
        End While

        ' In exec history, level 1 hides the step columns and level 2 also hides the test status
        ' and name; level 0 keeps what the filter set.
        Select Case sFilterType
            Case gOrcaFilterTypes.Filter_ExecHistory
                On Error Resume Next
                Select Case iExecLevel
                    Case 0
                    Case 1
                        rsGridCol.Filter = "grd_column_name='Step_order'"
                        If rsGridCol.RecordCount > 0 Then
                            rsGridCol.Fields("col_show").Value = "N"
                        End If
                        rsGridCol.Filter = "grd_column_name='Step_status'"
                        If rsGridCol.RecordCount > 0 Then
                            rsGridCol.Fields("col_show").Value = "N"
                        End If
                        rsGridCol.Filter = "grd_column_name='Step_defect_id'"
                        If rsGridCol.RecordCount > 0 Then
                            rsGridCol.Fields("col_show").Value = "N"
                        End If

                    Case 2
                        rsGridCol.Filter = "grd_column_name='Step_order'"
                        If rsGridCol.RecordCount > 0 Then
                            rsGridCol.Fields("col_show").Value = "N"
                        End If
                        rsGridCol.Filter = "grd_column_name='Step_status'"
                        If rsGridCol.RecordCount > 0 Then
                            rsGridCol.Fields("col_show").Value = "N"
                        End If
                        rsGridCol.Filter = "grd_column_name='Step_defect_id'"
                        If rsGridCol.RecordCount > 0 Then
                            rsGridCol.Fields("col_show").Value = "N"
                        End If
                        rsGridCol.Filter = "grd_column_name='Test_status'"
                        If rsGridCol.RecordCount > 0 Then
                            rsGridCol.Fields("col_show").Value = "N"
                        End If
                        rsGridCol.Filter = "grd_column_name='Test_name'"
                        If rsGridCol.RecordCount > 0 Then
                            rsGridCol.Fields("col_show").Value = "N"
                        End If
                End Select
                On Error GoTo ErrHandler
        End Select

        ' collect the visible columns by the grid order
        rsGridCol.Filter = FilterGroupEnum.adFilterNone
        ' Visible columns, those whose col_show starts with "Y", are returned in Grid_order as
        ' "caption+column" and keyed by column name. A repeated column name makes Collection.Add
        ' fail, and the failure is logged.
        rsGridCol.Sort = "Grid_order"
        If rsGridCol.RecordCount > 0 Then
            rsGridCol.MoveFirst()
        End If
        While Not rsGridCol.EOF
            If Mid(rsGridCol.Fields("col_show").Value, 1, 1) = "Y" Then
                cColCaption.Add(rsGridCol.Fields("col_caption").Value & "+" & rsGridCol.Fields("grd_column_name").Value, rsGridCol.Fields("grd_column_name").Value)
            End If
            rsGridCol.MoveNext()
        End While

ErrHandler:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Not Err.Number = 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & _
                            ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Set_Column_Visible_By_Filter"
            oErr.UserDesc = Trace & ", note:" & "Failed to get column visibility"
            oErr.Time = Now
            oErr.Push()
        End If

        ' The collection is returned even after an error. Setting cColCaption to Nothing below
        ' only drops the local reference.
        Set_Column_Visible_By_Filter = cColCaption

        oXMLFilter = Nothing
        oFilterNode = Nothing
        cColCaption = Nothing
        rsGridCol = Nothing
        rsCustomFieldCol = Nothing
        oDataLayer = Nothing
    End Function '' - Set_Column_Visible_By_Filter

    '--------------------------------------------------------------------------------------
    ' Purpose	: Get filter value that relevant to Exec history 
    ' Return	: The string that holds the filter value 
    '--------------------------------------------------------------------------------------
    Public Function Get_Filter_Value_For_ExecHistory(ByRef oErr As cErr, ByRef oConn As Connection, ByVal lVerView As Integer, ByVal sFieldName As String, ByVal sOperator As String, ByVal sValue As String, ByVal sFilterType As String, Optional ByVal sParameterID As String = "", Optional ByVal bHistoryParameter As Boolean = True) As String
        ' The function builds one predicate for an execution-history search. sFilterType names the
        ' filter field and selects the branch; types with no branch, including "Grid Level Type",
        ' return an empty result. lOprValue marks the branch taken (5 for a group, 6 for a single
        ' user) and appears in the error text.
        On Error GoTo ErrHandler
        Dim lOprValue As Integer
        Dim lIndex As Integer
        Dim lDayInterval As Integer
        Dim sDayType As String
        Dim sGroupOfUsers As String
        Dim lUserID As Long
        Dim stmpParametersStr As String
        Dim sRuleStr As String

        Dim lPos As Long
        Dim strWorkplanType As String
        Dim sTempStr As String

        lOprValue = 1

        Select Case sFilterType
            Case "Cycle"
                ' Cycle compares numbers unquoted and other text quoted.
                Get_Filter_Value_For_ExecHistory = sFieldName & sOperator & Get_Numeric_Or_Quoted(sValue)
            Case "Grid Level Type", "Show Only Tests With Reported Defects"
            Case "Run By"

                lPos = InStr(1, sValue, "Group: ")
                If lPos <> 0 Then 'Group Run By

                    ' For a group value, the first 7 characters ("Group: ") are dropped, the
                    ' shared gRsProjectUsersList is filtered to that group, and the member IDs are
                    ' joined into IN or NOT IN. The group filter stays on that recordset
                    ' afterwards.
                    sValue = Right(sValue, Len(sValue) - 7)
                    gRsProjectUsersList.Filter = "Group_name='" & sValue & "'"
                    lOprValue = 5

                    sGroupOfUsers = ""
                    gRsProjectUsersList.MoveFirst()

                    While Not gRsProjectUsersList.EOF

                        sGroupOfUsers = sGroupOfUsers & IIf(sGroupOfUsers = "", "", ",") & gRsProjectUsersList.Fields("ID").Value

                        gRsProjectUsersList.MoveNext()

                    End While

                    If sOperator = "=" Then
                        Get_Filter_Value_For_ExecHistory = sFieldName & " IN (" & sGroupOfUsers & ")"
                    ElseIf sOperator = "<>" Then
                        Get_Filter_Value_For_ExecHistory = sFieldName & " NOT IN (" & sGroupOfUsers & ")"
                    End If
                Else
                    lOprValue = 6
                    ' A single user's ID is looked up by User_name in gRsAllUsersList and placed
                    ' directly after the operator, giving "<field>=42".
                    lUserID = Get_Column_Data_By_RS(oErr, sValue, "ID", "User_name", gRsAllUsersList)
                    If oErr.getNoOfErr > 0 Then GoTo ErrHandler

                    Get_Filter_Value_For_ExecHistory = sFieldName & sOperator & lUserID

                End If
            Case "Run Date"
                ' Run Date uses the relative-date parser with no column prefix.
                Get_Filter_Value_For_ExecHistory = Get_Filter_Date_Value(oErr, sFieldName, sValue, sOperator, "")
            Case "Run Status", "Step Status", "Test Run Status"
                ' The status display text is translated to its code in REF_T_RUN_STATUS through
                ' the shared combo recordset.
                Get_Filter_Value_For_ExecHistory = sFieldName & sOperator & "'" & GetRefCode(oErr, sValue, "REF_T_RUN_STATUS") & "'"
            Case "Run Version"
                ' sFieldName is passed as the version field, so "R.Run_version" selects test-run
                ' versions in Get_Version_Range_String.
                Get_Filter_Value_For_ExecHistory = sFieldName & " IN (" & Get_Version_Range_String(oErr, oConn, sOperator, sFieldName, sValue, lVerView) & " )"

            Case "Test Parameters", "Run Parameters"


                ' Parameter filters apply only when sParameterID is numeric. A concrete value (not
                ' "All" and not empty) is translated through the parameter's own reference table
                ' and becomes an extra Param_Value condition; otherwise any value of the parameter
                ' matches.
                If IsNumeric(sParameterID) Then 'If parameter that defined as Column found
                    If Not sValue = "All" And Not sValue = "" Then 'if value is for example not "red"

                        gRSTestParameters.Filter = "ID=" & sParameterID
                        If gRSTestParameters.RecordCount > 0 Then
                            sValue = GetRefCode(oErr, sValue, gRSTestParameters.Fields("Ref_table").Value)
                            If oErr.getNoOfErr > 0 Then GoTo ErrHandler
                            sRuleStr = " and Param_Value" & sOperator & "'" & Replace(sValue, "'", "''") & "' "

                        End If

                    End If

                    If sFilterType = "Test Parameters" Then 'If from Test Par

                        If bHistoryParameter Then
                            ' History searches match runs recorded with this parameter in
                            ' TEST_RUN_PARAMS_HISTORY. With bHistoryParameter False, the clause
                            ' starts with " and " and matches executions whose test instance has
                            ' the parameter set to sValue.
                            Get_Filter_Value_For_ExecHistory = sFieldName & " in (select distinct Test_Run_Case_ID from TEST_RUN_PARAMS_HISTORY where Param_ID=" & sParameterID & sRuleStr & ")"
                        Else
                            Get_Filter_Value_For_ExecHistory = " and E.ID in (select distinct T.Execution_id from TEST_EXEC_INSTANCE T,TEST_INSTANCE I  where T.Instance_id=I.ID and I.Param_id=" & sParameterID & " and I.Param_value='" & Replace(sValue, "'", "''") & "'" & ")"
                        End If
                    Else
                        ' Run Parameters use the execution-set parameter history instead.
                        Get_Filter_Value_For_ExecHistory = sFieldName & " in (select distinct Test_Run_ID from EXECUTION_SET_PARAMS_HISTORY where Param_ID=" & sParameterID & sRuleStr & ")"
                    End If
                End If

            Case "Work Plan Status"

                ' Work plan status is translated via REF_TEST_IN_EXEC_STATUS and compared on
                ' E.Workplan_Status.
                sValue = GetRefCode(oErr, sValue, "REF_TEST_IN_EXEC_STATUS")

                If oErr.getNoOfErr > 0 Then GoTo ErrHandler

                Get_Filter_Value_For_ExecHistory = "E.Workplan_Status " & sOperator & "'" & sValue & "'"

        End Select

ErrHandler:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Not Err.Number = 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & _
                            ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Filter_Value_For_ExecHistory"
            oErr.UserDesc = "Failed to get search filter" & vbCrLf & _
                     "Field name:" & sFieldName & _
                     "Operator:" & sOperator & _
                     "Value:" & sValue & _
                     "Look for the number:" & lOprValue
            oErr.Time = Now
            oErr.Push()
        End If

        ' The shared parameter recordset's filter is cleared on every exit, so later lookups see
        ' all parameters.
        gRSTestParameters.Filter = FilterGroupEnum.adFilterNone

    End Function '' - Get_Filter_Value_For_ExecHistory

    '--------------------------------------------------------------------------------------
    ' Purpose : Get reference code
    ' Return  : the reference code
    '--------------------------------------------------------------------------------------
    Public Function GetRefCode(ByRef oErr As cErr, ByVal comboDescription As String, ByVal tableName As String) As String
        ' The function looks up the code for a display description in the shared gRsFillCombo
        ' recordset. It returns the first match's code, or Nothing (an empty string when
        ' concatenated) when none matches.
        On Error GoTo ErrHandler

        gRsFillCombo.Filter = "Table_code='" & tableName & "' AND Description='" & comboDescription & "'"

        If gRsFillCombo.RecordCount > 0 Then
            GetRefCode = gRsFillCombo.Fields("code").Value
        End If
ErrHandler:
        ' Only a runtime error is logged here; errors already in oErr do not trigger another
        ' entry.
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number

            If Not Err.Number = 1 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & _
                            ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "GetRefCode"
            oErr.UserDesc = "Fail to fill combo"

            oErr.Time = Now
            oErr.Push()
        End If

        ' The filter is cleared on every exit, so later lookups start from the whole recordset.
        gRsFillCombo.Filter = FilterGroupEnum.adFilterNone
    End Function '' - GetRefCode

    '--------------------------------------------------------------------------------
    ' 	Purpose : Get the filter value for the start date ,end date , category date 
    '   Returns : Filter string 
    '   Parameters : sTableFieldName - the field to set the filter
    '                sValue - the value of the filter
    '                sOperator - the operator of the filter
    '                sPrefix - the prefix of the field
    '--------------------------------------------------------------------------------
    Private Function Get_Filter_Date_Value(ByRef oErr As cErr, ByVal sTableFieldName As String, ByVal sValue As String, ByVal sOperator As String, ByVal sPrefix As String) As String
        ' The function builds a date predicate for one column. Besides plain dates, "=" and "<>"
        ' accept relative values: "N-Unit" for the last N units, "Next-N-Unit", and
        ' "Current-Unit", "Follow up-Unit" or "Previous-Unit", where Unit is Day/s, Week/s,
        ' Month/s or Year/s.
        On Error GoTo ErrHandler

        Dim stemp As String
        Dim sConvertedDate As String
        ' Local declaretion
        Dim stempDay As String
        Dim stempMon As String
        Dim stempYear As String
        Dim idate As Date
        Dim iFromDate As Date
        Dim iToDate As Date
        Dim sDOLValue As String
        Dim sDOLType As String

        ' An empty value compares the column with ''.
        If sValue = "" Then
            Get_Filter_Date_Value = sPrefix & sTableFieldName & sOperator & "''"
            Exit Function
        End If

        Dim lSign As Long
        Dim lIndex As Long
        Dim lStartIndex As Long
        Dim lTodayDay As Integer
        Dim lTodayMonth As Integer
        Dim lTodayYear As Integer
        Dim llTodayDayOfWeek As Integer


        Select Case sOperator

            Case ">"
                ' ">" starts after 23:59:00 of the day, and "<" ends before the day's 00:00:00.
                Get_Filter_Date_Value = sPrefix & sTableFieldName & " > " & Format_Date(oErr, sValue, "23:59:00")
            Case "<"
                Get_Filter_Date_Value = sPrefix & sTableFieldName & " < " & Format_Date(oErr, sValue, "00:00:00")
            Case "=", "<>"
                ' Formate To SQL Statment
                lIndex = InStr(1, sValue, "-")
                Dim sDOLSign As String
                If lIndex <> 0 Then 'If relative day field
                    sDOLSign = VB.Left(sValue, lIndex - 1)

                    ' A numeric first part means the "N-Unit" form, which is treated as "Last".
                    ' Otherwise the first part is the keyword: a second hyphen marks a count, as
                    ' in "Next-2-Week/s", and without one only the unit follows.
                    If IsNumeric(sDOLSign) Then
                        sDOLValue = sDOLSign
                        sDOLSign = "Last"
                        sDOLType = VB.Right(sValue, Len(sValue) - lIndex)
                    Else

                        lStartIndex = InStr(lIndex + 1, sValue, "-", CompareMethod.Text)

                        If lStartIndex > 0 Then
                            sDOLValue = Mid(sValue, lIndex + 1, lStartIndex - lIndex - 1)
                            sDOLType = VB.Right(sValue, Len(sValue) - lStartIndex)
                        Else
                            sDOLType = VB.Right(sValue, Len(sValue) - lIndex)
                        End If

                    End If

                    ' The units count 1, 7, 30 and 365 days; an unknown unit leaves lSign at 0.
                    Select Case sDOLType
                        Case "Day/s"
                            lSign = 1
                        Case "Week/s"
                            lSign = 7
                        Case "Month/s"
                            lSign = 30
                        Case "Year/s"
                            lSign = 365
                    End Select

                    Select Case sDOLSign
                        Case "Last"
                            iToDate = Now
                            ' Last runs from N × unit days before now up to now. For example,
                            ' "3-Week/s" goes 21 days back at 00:00:00 up to today before
                            ' 23:59:59. Next mirrors this forward from now.
                            iFromDate = DateAdd("d", -CLng(sDOLValue) * lSign, Now)
                            If sOperator = "=" Then
                                Get_Filter_Date_Value = sPrefix & sTableFieldName & " >= " & Format_Date(oErr, iFromDate, "00:00:00")
                                Get_Filter_Date_Value = Get_Filter_Date_Value & " AND " & sPrefix & sTableFieldName & " < " & Format_Date(oErr, iToDate, "23:59:59")
                            ElseIf sOperator = "<>" Then
                                Get_Filter_Date_Value = sPrefix & sTableFieldName & " < " & Format_Date(oErr, iFromDate, "00:00:00")
                                Get_Filter_Date_Value = Get_Filter_Date_Value & " OR " & sPrefix & sTableFieldName & " > " & Format_Date(oErr, iToDate, "23:59:00")
                            End If
                        Case "Next"
                            iToDate = DateAdd("d", CLng(sDOLValue) * lSign, Now)
                            iFromDate = Now
                            If sOperator = "=" Then
                                Get_Filter_Date_Value = sPrefix & sTableFieldName & " < " & Format_Date(oErr, iToDate, "23:59:59")
                                Get_Filter_Date_Value = Get_Filter_Date_Value & " AND " & sPrefix & sTableFieldName & " >= " & Format_Date(oErr, iFromDate, "00:00:00")
                            ElseIf sOperator = "<>" Then
                                Get_Filter_Date_Value = sPrefix & sTableFieldName & " > " & Format_Date(oErr, iToDate, "23:59:00")
                                Get_Filter_Date_Value = Get_Filter_Date_Value & " OR " & sPrefix & sTableFieldName & " < " & Format_Date(oErr, iFromDate, "00:00:00")
                            End If
                        Case "Current", "Follow up", "Previous"
                            lTodayMonth = Month(Now)
                            lTodayYear = Year(Now)
                            ' Weekday with Sunday first returns 1 for Sunday through 7 for
                            ' Saturday, so weeks here run from Sunday to Saturday.
                            llTodayDayOfWeek = Weekday(Now, FirstDayOfWeek.Sunday)
                            Select Case sDOLType
                                Case "Day/s"
                                    Select Case sDOLSign
                                        Case "Current"
                                            iFromDate = Now
                                        Case "Follow up"
                                            iFromDate = DateAdd("d", 1, Today)
                                        Case "Previous"
                                            iFromDate = DateAdd("d", -1, Today)
                                    End Select
                                    iToDate = iFromDate


                                Case "Week/s"
                                    Select Case sDOLSign
                                        Case "Current"
                                            ' Example on a Wednesday (weekday 4): Current starts 1
                                            ' − 4 = −3 days back on Sunday, Follow up starts 8 − 4
                                            ' = +4 days ahead on the next Sunday, and Previous
                                            ' starts −6 − 4 = −10 days back, the Sunday before.
                                            ' Each week ends 6 days after its start.
                                            iFromDate = DateAdd("d", 1 - llTodayDayOfWeek, Today)
                                        Case "Follow up"
                                            iFromDate = DateAdd("d", 8 - llTodayDayOfWeek, Today)
                                        Case "Previous"
                                            iFromDate = DateAdd("d", -6 - llTodayDayOfWeek, Today)
                                    End Select
                                    iToDate = DateAdd("d", 6, iFromDate)

                                Case "Month/s"
                                    Select Case sDOLSign
                                        Case "Current"
                                            ' Months start on day 1. DateSerial rolls month 13
                                            ' into January of the next year and month 0 into
                                            ' December of the previous one. The end is set 30 days
                                            ' after the start.
                                            iFromDate = DateSerial(lTodayYear, lTodayMonth, 1)
                                        Case "Follow up"
                                            iFromDate = DateSerial(lTodayYear, lTodayMonth + 1, 1)
                                        Case "Previous"
                                            iFromDate = DateSerial(lTodayYear, lTodayMonth - 1, 1)
                                    End Select
                                    iToDate = DateAdd("d", 30, iFromDate)

                                Case "Year/s"
                                    Select Case sDOLSign
                                        Case "Current"
                                            ' Years cover January 1 to December 31 of the current,
                                            ' next or previous year.
                                            iFromDate = DateSerial(lTodayYear, 1, 1)
                                            iToDate = DateSerial(lTodayYear, 12, 31)
                                        Case "Follow up"
                                            iFromDate = DateSerial(lTodayYear + 1, 1, 1)
                                            iToDate = DateSerial(lTodayYear + 1, 12, 31)
                                        Case "Previous"
                                            iFromDate = DateSerial(lTodayYear - 1, 1, 1)
                                            iToDate = DateSerial(lTodayYear - 1, 12, 31)
                                    End Select
                            End Select
                            ''
                            If sOperator = "<>" Then
                                ' "<>" keeps rows outside the range, while "=" keeps rows from the
                                ' start day's midnight up to the end day's 23:59:59.
                                Get_Filter_Date_Value = sPrefix & sTableFieldName & " < " & Format_Date(oErr, iFromDate, "00:00:00")
                                Get_Filter_Date_Value = Get_Filter_Date_Value & " OR " & sPrefix & sTableFieldName & " > " & Format_Date(oErr, iToDate, "23:59:00")
                            ElseIf sOperator = "=" Then
                                Get_Filter_Date_Value = sPrefix & sTableFieldName & " >= " & Format_Date(oErr, iFromDate, "00:00:00")
                                Get_Filter_Date_Value = Get_Filter_Date_Value & " AND " & sPrefix & sTableFieldName & " < " & Format_Date(oErr, iToDate, "23:59:59")
                            End If
                            ''

                    End Select
                End If
                ' If no relative form produced a filter, sValue is treated as a plain date and its
                ' whole day is matched or excluded.
                If Get_Filter_Date_Value = "" Then
                    If sOperator = "<>" Then
                        Get_Filter_Date_Value = sPrefix & sTableFieldName & " < " & Format_Date(oErr, sValue, "00:00:00")
                        Get_Filter_Date_Value = Get_Filter_Date_Value & " OR " & sPrefix & sTableFieldName & " > " & Format_Date(oErr, sValue, "23:59:00")
                    ElseIf sOperator = "=" Then
                        Get_Filter_Date_Value = sPrefix & sTableFieldName & " < " & Format_Date(oErr, sValue, "23:59:59")
                        Get_Filter_Date_Value = Get_Filter_Date_Value & " AND " & sPrefix & sTableFieldName & " >= " & Format_Date(oErr, sValue, "00:00:00")
                    End If
                End If
            Case ">="
                ' ">=" starts at 00:00:00 of the day; "<=" ends before 23:59:59 of the day.
                Get_Filter_Date_Value = sPrefix & sTableFieldName & " >= " & Format_Date(oErr, sValue, "00:00:00")
            Case "<="
                Get_Filter_Date_Value = sPrefix & sTableFieldName & " < " & Format_Date(oErr, sValue, "23:59:59")
        End Select

ErrHandler:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Not Err.Number = 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & _
                            ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Filter_Date_Value"
            oErr.UserDesc = "Fail to get date filter "
            oErr.Time = Now
            oErr.Push()
        End If
    End Function '' - Get_Filter_Date_Value
	
	'--------------------------------------------------------------------------------------
    ' Purpose	: Get SQL sIF Qry For No Run Tests
    ' Return	: Qry String
    '--------------------------------------------------------------------------------------
    Public Function Get_Exec_History_Qry_For_No_Run_Tests(ByRef oErr As cErr, ByRef oConn As Connection, ByVal lVerView As Integer, ByVal sXML As String) As String
        ' The function returns a " union " clause that adds tests still in NO_RUN status to an
        ' execution-history query. Its columns use fixed values ('No Run', 0, empty text) so they
        ' line up with run-history rows. Only "Test Parameters" fields of the filter XML narrow
        ' this part.
        On Error GoTo ErrHandler
        Dim xmlLoadedFilter As New MSXML2.DOMDocument
        Dim IFQryString As String
        Dim sQryExcludeRun As String
        Dim bLockQuery As Boolean
        Dim ifilterCount As Integer
        Dim iOprValue As Integer
        Dim sRuleStr As String

        Dim lFilter As Integer
        Dim sFieldName As String
        Dim sFilterValues As String
        Dim sFilterType As String
        Dim sOperator As String
        Dim sValue As String
        Dim sSearchField As String

        Dim Node As MSXML2.IXMLDOMNode

        ' Cycle is the highest cycle number of the execution set, or 0 when it has none, since
        ' ISNUMERIC of the NULL maximum returns 0.
        IFQryString = " Cycle=case isnumeric(( SELECT max(cycle_number) From TEST_EXEC_CYCLE  WHERE Execution_set_id = OE.ID))  when 0 then 0  else (SELECT max(cycle_number) From TEST_EXEC_CYCLE  WHERE Execution_set_id = OE.ID) End"

        sQryExcludeRun = " Select OE.Obj_name as Exec_name,OE.Obj_status as Exec_status,OE.ID as Exec_id , OC.Obj_name as Test_name,'NO_RUN' as Test_status,OC.ID as Test_id , 'No Run' as Run_name,'NO_RUN' as Run_status,'No Run' as Run_version,'01/01/2000' as Run_date,0 as Run_id ,'No Run' as Run_by ," & IFQryString & ", '' as Step_expected,'' as Step_description , '' as Step_id , 0 as Step_order ,0 as Step_Run_ID,  '' as Step_defect_id, '' as Step_status ,'' as Step_actual , 0 as Test_Run_Case_ID  " & _
                " from TEST_EXEC E , OBJECTS OE , OBJECTS_VER_VIEW VE , OBJECTS OC " & _
                " Where E.Test_exec_id=OE.ID " & _
                " And OE.ID=VE.ID " & _
                " And VE.View_version=" & lVerView & _
                " And E.Test_case_id=OC.ID " & _
                " And E.Status='NO_RUN'"

        bLockQuery = False
        xmlLoadedFilter.resolveExternals = False
        xmlLoadedFilter.loadXML(sXML)

        ' The expected shape is /Filter/Field[@Name] containing Group elements with @ID 1, 2, ...
        ' and @Condition, each holding Search elements with @ID, @Condition, @Operator, @Type and
        ' @FieldName. The IDs must run from 1 without gaps, because the nodes are looked up by
        ' counter.
        If xmlLoadedFilter.selectSingleNode("/Filter").hasChildNodes Then

            For Each Node In xmlLoadedFilter.selectNodes("/Filter/Field")
                sFieldName = Node.selectSingleNode("@Name").text

                If sFieldName = "Test Parameters" Then
                    bLockQuery = True
                    For ifilterCount = 1 To Node.selectNodes("Group").length
                        sRuleStr = "Group[@ID='" & ifilterCount & "']/"

                        If ifilterCount = 1 Then
                            ' The groups form one bracketed block: the first opens " AND (", later
                            ' ones are joined by their And/Or condition, each group is wrapped in
                            ' parentheses, and the last also closes the block. Two groups with one
                            ' search each, the second using Or, give " AND ((c1) Or (c2))".
                            sQryExcludeRun = sQryExcludeRun & " AND ("
                        Else
                            sQryExcludeRun = sQryExcludeRun & Get_Logical_Action(Node.selectSingleNode(sRuleStr & "@Condition").text)
                        End If

                        sQryExcludeRun = sQryExcludeRun & "("
                        For lFilter = 1 To Node.selectNodes(sRuleStr & "Search").length
                            sFilterValues = Node.selectSingleNode(sRuleStr & "Search[@ID='" & lFilter & "']/@Condition").text
                            sOperator = Node.selectSingleNode(sRuleStr & "Search[@ID='" & lFilter & "']/@Operator").text
                            sValue = Node.selectSingleNode(sRuleStr & "Search[@ID='" & lFilter & "']/.").text

                            sFilterType = Node.selectSingleNode(sRuleStr & "Search[@ID='" & lFilter & "']/@Type").text
                            ' The operator is stored as display text and translated to its SQL
                            ' form through REF_FILTER_OPERATORS.
                            sOperator = GetRefCode(oErr, sOperator, "REF_FILTER_OPERATORS")
                            If oErr.getNoOfErr > 0 Then GoTo ErrHandler
                            sSearchField = Node.selectSingleNode(sRuleStr & "Search[@ID='" & lFilter & "']/@FieldName").text
                            If lFilter > 1 Then sQryExcludeRun = sQryExcludeRun & Get_Logical_Action(sFilterValues)
                            ' The call passes bHistoryParameter False, so each condition matches
                            ' test instances with the parameter value; the search's @FieldName
                            ' supplies the parameter ID.
                            sQryExcludeRun = sQryExcludeRun & Get_Filter_Value_For_ExecHistory(oErr, oConn, lVerView, CObj(""), sOperator, sValue, sFieldName, sSearchField, False)
                            If oErr.getNoOfErr > 0 Then GoTo ErrHandler
                        Next lFilter
                        sQryExcludeRun = sQryExcludeRun & ")"
                        If ifilterCount = Node.selectNodes("Group").length Then sQryExcludeRun = sQryExcludeRun & ")"

                    Next ifilterCount
                End If
            Next

        End If

        Get_Exec_History_Qry_For_No_Run_Tests = " union " & sQryExcludeRun

ErrHandler:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Not Err.Number = 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & _
                            ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Exec_History_Qry_For_No_Run_Tests"
            oErr.UserDesc = "Failed to get search filter"

            oErr.Time = Now
            ' This failure is flagged Critical.
            oErr.Severity = MsgBoxStyle.Critical
            oErr.Push()
        End If
        '' Clean - nothing
        xmlLoadedFilter = Nothing
        Node = Nothing

    End Function '' - Get_Exec_History_Qry_For_No_Run_Tests

    ''' <summary>
    ''' The function returns the text of every matching node joined by commas: the /Filter/Property
    ''' elements with the given name when sPropertyName is set, otherwise the Search children of the
    ''' named Field. Two Search values "REQ" and "RISK" give "REQ,RISK".
    ''' </summary>
    Public Function Return_XML_Obj_ByFieldName(ByRef oErr As cErr, ByVal sFieldName As String, ByVal sFilterXML As String, Optional ByVal sPropertyName As String = "") As String
        On Error GoTo ErrHandler
        Dim oFilterNode As IXMLDOMNode
        Dim oXMLFilter As New MSXML2.DOMDocument
        Dim strGroup As String
        If sPropertyName <> "" Then
            ' A plain text check runs before parsing, so the tag must appear exactly as <Property
            ' Name="X"> with double quotes and no other attributes; otherwise "" is returned
            ' without loading the XML.
            If InStr(1, sFilterXML, "<Property Name=""" & sPropertyName & """>") > 0 Then
                oXMLFilter.resolveExternals = False
                oXMLFilter.loadXML(sFilterXML)
                For Each oFilterNode In oXMLFilter.selectNodes("/Filter/Property[@Name='" & sPropertyName & "']")
                    If strGroup = "" Then
                        strGroup = oFilterNode.text
                    Else
                        strGroup = strGroup & "," & oFilterNode.text
                    End If
                Next
            End If
        Else
            ' The same exact-text check applies to <Field Name="X">.
            If InStr(1, sFilterXML, "<Field Name=""" & sFieldName & """>") > 0 Then
                oXMLFilter.resolveExternals = False
                oXMLFilter.loadXML(sFilterXML)
                For Each oFilterNode In oXMLFilter.selectNodes("/Filter/Field[@Name='" & sFieldName & "']/Search")
                    If strGroup = "" Then
                        strGroup = oFilterNode.text
                    Else
                        strGroup = strGroup & "," & oFilterNode.text
                    End If
                Next
            End If
        End If
        Return_XML_Obj_ByFieldName = strGroup
ErrHandler:
        ' Only runtime errors are logged here.
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Return_XML_Obj_ByFieldName"
            oErr.UserDesc = "Failed to get number of types."

            oErr.Time = Now
            oErr.Severity = MsgBoxStyle.Critical
            oErr.Push()
        End If
        oXMLFilter = Nothing
        oFilterNode = Nothing
    End Function '' - Return_XML_Obj_ByFieldName

    Private Function Get_Numeric_Or_Quoted(ByVal sValue As String) As String
        ' Text that IsNumeric accepts goes into the SQL unquoted. Anything else is quoted with its
        ' single quotes doubled, so it's becomes 'it''s'.
        If IsNumeric(sValue) Then
            Return sValue
        End If
        Return "'" & Replace(sValue, "'", "''") & "'"
    End Function

    Private Function Get_Logical_Action(ByVal sCondition As String) As String
        ' "or" in any case, with or without surrounding spaces, gives " Or "; any other text,
        ' including empty, gives " And ".
        If UCase(Trim(sCondition)) = "OR" Then
            Return OR_ACTION
        End If
        Return AND_ACTION
    End Function

    ''' <summary>
    ''' The method makes each grid column that belongs to a custom field visible and appends one ";"
    ''' to Groups per column found. It then clears both filters so callers see all rows.
    ''' </summary>
    Private Sub Set_Custom_Fields_Col_show(ByRef RSGridColumn As Recordset, ByRef RSCustomFields As Recordset, ByRef Groups As String)
        RSCustomFields.Filter = "Is_custom=1"
        While Not RSCustomFields.EOF
            RSGridColumn.Filter = "grd_Column_name='" & RSCustomFields.Fields("Column_name").Value & "'"
            If RSGridColumn.RecordCount > 0 Then
                RSGridColumn.Fields("col_show").Value = "Y"
                Groups = Groups & ";"
            End If
            RSCustomFields.MoveNext()
        End While
        RSCustomFields.Filter = FilterGroupEnum.adFilterNone
        RSGridColumn.Filter = FilterGroupEnum.adFilterNone
    End Sub
#End Region
End Class
