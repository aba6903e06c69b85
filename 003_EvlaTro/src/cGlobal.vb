' Provides shared helpers for the application. These open the database connection from a settings
' file, convert field values while tolerating nulls, parse keys of the form prefix@type-id, build
' SQL date expressions and copy name/value pairs into parameter and value objects. They also walk
' the object tree and workflow tables to find parents, children and defaults. Most methods use one
' error pattern: On Error jumps to a label that, when Err or the shared oErr collection holds an
' error, fills oErr with this class and method name and pushes it, so callers test oErr.getNoOfErr
' after each call. Several lookups filter recordsets cached on cParams and clear the filter before
' returning, because every caller uses the same recordsets. The parent searches rely on
' cParams.gProjectID and gViewVersion being set first.
Option Strict Off
Option Explicit On
Imports System.IO
Imports MSXML2
Imports InfraStructure

Friend Class cGlobal


''' <summary>
''' Written into each pushed error entry as the class name.
''' </summary>
Const CLASS_NAME As String = "cGlobal"

''' <summary>
''' Settings are read from qpack.xml only while oParam.gDb_name is empty. The first call caches the
''' database and FTP settings in oParam, and later calls only obtain and open the connection. Both
''' the log file and the settings file sit in the parent folder of the application's base directory.
''' </summary>
Public Sub Open_connection(ByRef oParam As cParams)
    Dim sErrMsg As String
    On Error GoTo L1
    Dim oInfraConn As New cConnection
    Dim docThis As New DOMDocument
    Dim sConnStrXPath As String
    If oParam.gDb_name = "" Then
        oErr.LogFilePath = Directory.GetParent(AppDomain.CurrentDomain.BaseDirectory).Parent.FullName & "\QPack.log"
        On Error Resume Next
        If Err.Number <> 0 Then
            sErrMsg = ": Fail to initialize MSXML2"
            GoTo L1
        End If
        On Error GoTo L1
        ' A missing settings file becomes error number 1 with the file path as its description,
        ' and is logged through the L1 block.
        If Not File.Exists(Directory.GetParent(AppDomain.CurrentDomain.BaseDirectory).Parent.FullName & "\qpack.xml") Then
            Err.Description = Directory.GetParent(AppDomain.CurrentDomain.BaseDirectory).Parent.FullName & "\qpack.xml not found!"
            Err.Number = 1
            GoTo L1
        End If
        docThis.load(Directory.GetParent(AppDomain.CurrentDomain.BaseDirectory).Parent.FullName & "\qpack.xml")
        sConnStrXPath = "/root/DB/"
        ' Each value is the Value attribute of a Param element picked by its Name attribute, for
        ' example /root/DB/Param[@Name='Server']/@Value. A missing element makes selectSingleNode
        ' return Nothing, so reading .text raises an error that is logged at L1.
        oParam.gDb_name = docThis.selectSingleNode(sConnStrXPath & "Param[@Name='DB']/@Value").text
        oParam.gDb_user = docThis.selectSingleNode(sConnStrXPath & "Param[@Name='User']/@Value").text
        oParam.gDb_pwd = docThis.selectSingleNode(sConnStrXPath & "Param[@Name='Pass']/@Value").text
        oParam.gServer_name = docThis.selectSingleNode(sConnStrXPath & "Param[@Name='Server']/@Value").text
        
        sConnStrXPath = "/root/FTP/"
        oParam.gFtpSite = docThis.selectSingleNode(sConnStrXPath & "Param[@Name='FtpSite']/@Value").text
        oParam.gFtpUserName = docThis.selectSingleNode(sConnStrXPath & "Param[@Name='FtpUserName']/@Value").text
        oParam.gFtpPass = docThis.selectSingleNode(sConnStrXPath & "Param[@Name='FtpPass']/@Value").text
        oParam.gFtpPort = docThis.selectSingleNode(sConnStrXPath & "Param[@Name='FtpPort']/@Value").text
        oParam.gFtpDir = docThis.selectSingleNode(sConnStrXPath & "Param[@Name='FtpDir']/@Value").text
        
    End If
    ' GetConn is asked for a SQL Server connection through ADO. When it reports errors through
    ' oErr, the method jumps past the logging block, so those errors are not pushed a second time
    ' here.
    oParam.oConn = oInfraConn.GetConn(oParam.gDb_name, oParam.gDb_user, oParam.gDb_pwd, oParam.gServer_name, "SQLSERVER", "", "ADO", oErr)
    If oErr.getNoOfErr > 0 Then GoTo CleanUp
    ' A connection that is already open is left as it is.
    If oParam.oConn.State = ADODB.ObjectStateEnum.adStateClosed Then
        oParam.oConn.Open()
    End If
' Reached on success as well as on error; an entry is recorded only when Err or the shared oErr
' already holds an error. UserDesc ends with sErrMsg, which stays empty unless it was set above.
L1:
    If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
        oErr.Description = Err.Description
        oErr.Number = Err.Number
        oErr.ClassName = CLASS_NAME
        oErr.MethodName = "Open_connection"
        oErr.UserDesc = "Fail to initialize " & sErrMsg
        oErr.Time = Now
        oErr.Push()
    End If
CleanUp:
End Sub

''' <summary>
''' Turns a database field value into text: DBNull or Nothing give an empty string, and anything
''' else gives its trimmed string form, so " A1 " becomes "A1".
''' </summary>
Public Function HandleNullVar(ByVal StrVar) As String

    If IsDBNull(StrVar) Or StrVar Is Nothing Then
        HandleNullVar = ""
    Else
        HandleNullVar = Trim(StrVar.ToString)
    End If

End Function

''' <summary>
''' Returns 0 for DBNull, Nothing or text that IsNumeric rejects. Numeric text is converted to
''' Integer by implicit conversion, which rounds, so "12.6" gives 13.
''' </summary>
Public Function HandleNullNum(ByVal StrVar) As Integer

    If IsDBNull(StrVar) Or StrVar Is Nothing Then
        HandleNullNum = 0
    ElseIf IsNumeric(StrVar) Then
        HandleNullNum = StrVar.ToString
    Else
        HandleNullNum = 0
    End If

End Function

''' <summary>
''' Missing or unparsable values fall back to the current moment when bTime is True, and to today's
''' date at midnight otherwise. Callers therefore always get a usable Date instead of an error for
''' bad input.
''' </summary>
Public Function HandleNullDate(ByVal StrVar As Object, Optional ByVal bTime As Boolean = False) As Date

    If IsDBNull(StrVar) Or StrVar Is Nothing Then
        If bTime Then
            HandleNullDate = Now
        Else
            HandleNullDate = Today()
        End If
    ElseIf IsDate(StrVar) Then
        HandleNullDate = StrVar.ToString
    Else
        If bTime Then
            HandleNullDate = Now
        Else
            HandleNullDate = Today
        End If
    End If

End Function


''' <summary>
''' Builds a SQL Server expression rather than a date value, so the result is pasted straight into
''' query text; a Nothing input yields the word null for SQL NULL. Style 103 in convert reads the
''' text as dd/mm/yyyy, which matches the order produced below.
''' </summary>
Public Function Format_Date(ByRef oParams As cParams, ByVal dateStr As Object, Optional ByVal timeStr As String = "") As String
    Dim sDate As String
    Dim sStrRet As String
    On Error GoTo L0
    If dateStr = Nothing Then
        Format_Date = "null"
        Exit Function
    End If
    ' Day, month and year are cut out by position and rejoined with "/", so the text always uses
    ' slashes whatever date separator the current culture puts into Format's output. The positions
    ' assume a single-character separator.
    sDate = Format(dateStr, "dd/MM/yyyy")
    Dim sDay As String = Left(sDate, 2)
    Dim sMonth As String = Mid(sDate, 4, 2)
    Dim sYear As String = Right(sDate, 4)
    sDate = sDay & "/" & sMonth & "/" & sYear
    ' With timeStr, for example "14:30", the quoted text becomes the date followed by a space and
    ' 14:30. Without it, smalldatetime takes midnight as the time.
    If timeStr <> "" Then
        sStrRet = "convert(smalldatetime,'" & sDate & " " & timeStr & "',103)"
    Else
        sStrRet = "convert(smalldatetime,'" & sDate & "',103)"
    End If
    Format_Date = sStrRet
L0:
    If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
        oErr.Description = Err.Description
        oErr.Number = Err.Number
        oErr.ClassName = CLASS_NAME
        oErr.MethodName = "Format_Date"
        ' The entry carries the input, the reordered date and the SQL text built so far, so a bad
        ' value can be traced.
        oErr.UserDesc = "Fail to format date: " & vbCrLf & "Input date: " & dateStr & vbCrLf & "Formatted date: " & sDate & vbCrLf & "Date string to DB: " & sStrRet
        oErr.Time = Now
        oErr.Push()
    End If
End Function

''' <summary>
''' Reads the numeric part of a key shaped like prefix@type-id. For "P@TASK-42", the text after "@"
''' is "TASK-42", and the text after its "-" is "42", returned as 42. Without "@" the whole key is
''' used, and without "-" the whole section must be numeric. A non-numeric tail raises an error that
''' is logged, and 0 is returned.
''' </summary>
Public Function Get_Object_ID(ByVal obj_key As String) As Integer
    On Error GoTo L0
    Dim iObjID As Integer
    Dim seperator As Short
    seperator = InStr(1, obj_key, "@")
    Dim Section As String = Right(obj_key, Len(obj_key) - seperator)
    seperator = InStr(1, Section, "-")
    iObjID = Right(Section, Len(Section) - seperator)
L0:
    If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
        oErr.Description = Err.Description
        oErr.Number = Err.Number
        oErr.ClassName = CLASS_NAME
        oErr.MethodName = "Get_Object_ID"
        oErr.UserDesc = "Fail to get object id"
        oErr.Time = Now
        oErr.Push()
    End If
    ' Placed after the error block so that a failed conversion still returns iObjID, which is then
    ' 0.
    Get_Object_ID = iObjID
End Function

''' <summary>
''' Scans RS from the first row and returns the trimmed dataColumn value of the first row whose
''' trimmed comparisonColumn value equals comparisonText. The cursor is moved back to the first row
''' in both the found and not-found cases, so callers reusing the recordset start from a known
''' place. RecordCount honours any Filter already set, so only filtered rows are searched. An empty
''' recordset returns without setting a value and without moving the cursor.
''' </summary>
Public Function Get_Column_Data_By_RS(ByVal comparisonText As String, ByVal dataColumn As String, ByVal comparisonColumn As String, ByVal RS As ADODB.Recordset) As String
    On Error GoTo L0
    If RS.RecordCount = 0 Then
        Exit Function
    End If
    RS.MoveFirst()
    Do Until RS.EOF
        If HandleNullVar(RS.Fields(comparisonColumn).Value) = comparisonText Then
            Get_Column_Data_By_RS = HandleNullVar(RS.Fields(dataColumn).Value)
            RS.MoveFirst()
            Exit Function
        End If
        RS.MoveNext()
    Loop
    RS.MoveFirst()
    Get_Column_Data_By_RS = ""
L0:
    If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
        oErr.Description = Err.Description
        oErr.Number = Err.Number
        oErr.ClassName = CLASS_NAME
        oErr.MethodName = "Get_Column_Data_By_RS"
        oErr.UserDesc = "Fail to get code from rs"
        oErr.Time = Now
        oErr.Push()
    End If
End Function

''' <summary>
''' Text starting with "{\rtf" is treated as RTF and handed to cRTF2HTML.rtf2html3 with the "+CR"
''' option. Any other text is taken as HTML already and returned unchanged.
''' </summary>
Public Function Html_Control_Return_Html(ByVal sRtfOrHtml As String) As String
    On Error GoTo L0
    Dim objRTF2HTML As New cRTF2HTML
    Dim sRet As String
    If Left(sRtfOrHtml, 5) = "{\rtf" Then
        sRet = objRTF2HTML.rtf2html3(sRtfOrHtml, "+CR")
    Else
        sRet = sRtfOrHtml
    End If
    Html_Control_Return_Html = sRet
L0:
    If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
        oErr.Description = Err.Description
        oErr.Number = Err.Number
        oErr.ClassName = CLASS_NAME
        oErr.MethodName = "Html_Control_Return_Html"
        oErr.UserDesc = "Failed to return html"
        oErr.Time = Now
        oErr.Push()
    End If
    objRTF2HTML = Nothing
End Function

''' <summary>
''' sProjectVersions is a comma list of keys in the prefix@type-id form. The method returns the type
''' part of the first entry whose id part equals version_id, so "a@3-17,b@4-18" with version_id 18
''' gives "4". With no match the result is left unset.
''' </summary>
Public Function Get_Obj_Version(ByVal sProjectVersions As String, ByVal version_id As Short) As String
    Dim iArrObjects() As String
    Dim i As Object
    Dim iObjID As Integer
    Dim sObjType As String
    On Error GoTo L0
    iArrObjects = Split(sProjectVersions, ",")
    For i = LBound(iArrObjects) To UBound(iArrObjects)
        iObjID = Get_Object_ID(iArrObjects(i))
        sObjType = Get_Object_Type(iArrObjects(i))
        If version_id = iObjID Then
            Get_Obj_Version = sObjType
            Exit For
        End If
    Next
L0:
    If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
        oErr.Description = Err.Description
        oErr.Number = Err.Number
        oErr.ClassName = CLASS_NAME
        oErr.MethodName = "Get_Obj_Version"
        oErr.UserDesc = "Fail to get versions major, minor for version:" & version_id
        oErr.Time = Now
        oErr.Push()
    End If
    ReDim iArrObjects(0)
End Function

''' <summary>
''' Returns the text between "@" and the first "-" after it, so "P@TASK-42" gives "TASK". Without
''' "-", the separator is forced to 1, so Left takes zero characters and the result is an empty
''' string rather than an error.
''' </summary>
Public Function Get_Object_Type(ByVal obj_key As String) As String
    On Error GoTo L0
    Dim seperator As Short
    seperator = InStr(1, obj_key, "@")
    Dim Section As String = Right(obj_key, Len(obj_key) - seperator)
    seperator = InStr(1, Section, "-")
    If seperator = 0 Then seperator = 1
    Get_Object_Type = Left(Section, seperator - 1)
L0:
    If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
        oErr.Description = Err.Description
        oErr.Number = Err.Number
        oErr.ClassName = CLASS_NAME
        oErr.MethodName = "Get_Object_Type"
        oErr.UserDesc = "Failed to get object type"
        oErr.Time = Now
        oErr.Push()
    End If
End Function

''' <summary>
''' Copies one named value into the matching cParams field. Both sides are upper-cased, so
''' "gprojectid" and "gProjectID" match, and unknown names are ignored. Values arrive as text, and
''' any conversion to a field's type happens implicitly under Option Strict Off.
''' </summary>
Public Sub Fill_Params_By_XML(ByRef oParams As cParams, ByVal sParamName As String, ByVal sValue As String)
    Select Case UCase(sParamName)
        Case UCase("gViewVersion")
            oParams.gViewVersion = sValue
        Case UCase("sArrVersionDetails")
            oParams.sArrVersionDetails = sValue
        Case UCase("gProjectID")
            oParams.gProjectID = sValue
        Case UCase("gNotLockedUserID")
            oParams.gNotLockedUserID = sValue
        Case UCase("gSendEmailInd")
            oParams.gSendEmailInd = sValue
        Case UCase("sArrSolutionVersions")
            oParams.sArrSolutionVersions = sValue
        Case UCase("sCurrentProjectVersionIDs")
            oParams.sCurrentProjectVersionIDs = sValue
        Case UCase("gApplicationType")
            oParams.gApplicationType = sValue
        Case UCase("gMainMode")
            oParams.gMainMode = sValue
        Case UCase("gMRDManagerID")
            oParams.gMRDManagerID = sValue
        Case UCase("gCreatorUserID")
            oParams.gCreatorUserID = sValue
        Case UCase("gUserLoggedInID")
            oParams.gUserLoggedInID = sValue
    End Select
End Sub

''' <summary>
''' Sets one cObjectVO property from a field name and a text value. Matching ignores case, because
''' sFieldName is upper-cased and every Case label is upper-case. For numeric-style fields such as
''' Assigned_to, ID or Parent_ID, an empty string is replaced by 0 before assignment. Due_date,
''' Start_date, Created_date, CS8 and CS9 are skipped when empty, which leaves the previous property
''' value in place. Every other field, Updated_date included, takes the value as given, even when it
''' is empty.
''' </summary>
Public Sub Fill_VO_By_XML_Field(ByRef VO As cObjectVO, ByVal sFieldName As String, ByVal sValue As String)
    Select Case UCase(sFieldName)
        Case UCase("Assigned_to")
            If sValue = "" Then
                sValue = 0
                VO.Assigned_to = sValue
            Else
                VO.Assigned_to = sValue
            End If
        Case UCase("Approved_by")
            VO.Approved_by = sValue
        Case UCase("Created_by")
            If sValue = "" Then
                sValue = 0
                VO.Created_by = sValue
            Else
                VO.Created_by = sValue
            End If
        Case UCase("Created_date")
            ' CDate reads the text using the current culture's date format.
            If sValue <> "" Then VO.Created_date = CDate(sValue)
        Case "CS1"
            VO.CS1 = sValue
        Case "CS2"
            VO.CS2 = sValue
        Case "CS3"
            VO.CS3 = sValue
        Case "CS4"
            VO.CS4 = sValue
        Case "CS5"
            VO.CS5 = sValue
        Case "CS6"
            VO.CS6 = sValue
        Case "CS7"
            VO.CS7 = sValue
        Case "CS8"
            If sValue <> "" Then VO.CS8 = sValue
        Case "CS9"
            If sValue <> "" Then VO.CS9 = sValue
        Case "CS10"
            VO.CS10 = sValue
        Case "CS11"
            VO.CS11 = sValue
        Case "CS12"
            VO.CS12 = sValue
        Case "CS13"
            VO.CS13 = sValue
        Case "CS14"
            VO.CS14 = sValue
        Case "CS15"
            VO.CS15 = sValue
        Case UCase("Due_date")
            If sValue <> "" Then VO.Due_date = sValue
        Case UCase("Earned_value")
            If sValue = "" Then
                sValue = 0
                VO.Earned_value = sValue
            Else
                VO.Earned_value = sValue
            End If
        Case UCase("Effort_estimation")
            If sValue = "" Then
                sValue = 0
                VO.Effort_estimation = sValue
            Else
                VO.Effort_estimation = sValue
            End If
        Case "ID"
            If sValue = "" Then
                sValue = 0
                VO.ID = sValue
            Else
                VO.ID = sValue
            End If
        Case UCase("Is_Bold")
            If sValue = "" Then
                sValue = 0
                VO.Is_Bold = sValue
            Else
                VO.Is_Bold = sValue
            End If
        Case UCase("lock_user")
            If sValue = "" Then
                sValue = 0
                VO.lock_user = sValue
            Else
                VO.lock_user = sValue
            End If
        Case UCase("Obj_category")
            VO.Obj_category = sValue
        Case UCase("obj_Chart")
            VO.obj_Chart = sValue
        Case UCase("Obj_comment")
            VO.Obj_comment = sValue
        Case UCase("obj_DBChart")
            VO.obj_DBChart = sValue
        Case UCase("Obj_description")
            VO.Obj_description = sValue
        Case UCase("obj_key")
            VO.obj_key = sValue
        Case UCase("obj_name")
            VO.obj_name = sValue
        Case UCase("obj_NetChart")
            VO.obj_NetChart = sValue
        Case UCase("Obj_order")
            If sValue = "" Then
                sValue = 0
                VO.Obj_order = sValue
            Else
                VO.Obj_order = sValue
            End If
        Case UCase("Original_id")
            If sValue = "" Then
                sValue = 0
                VO.Original_id = sValue
            Else
                VO.Original_id = sValue
            End If
        Case UCase("obj_priority")
            VO.obj_priority = sValue
        Case UCase("obj_status")
            VO.obj_status = sValue
        Case UCase("obj_type")
            VO.obj_type = sValue
        Case UCase("Obj_ver_build")
            If sValue = "" Then
                sValue = 0
                VO.Obj_ver_build = sValue
            Else
                VO.Obj_ver_build = sValue
            End If
        Case UCase("Obj_ver_release")
            If sValue = "" Then
                sValue = 0
                VO.Obj_ver_release = sValue
            Else
                VO.Obj_ver_release = sValue
            End If
        Case UCase("Obj_version")
            VO.Obj_version = sValue
        Case UCase("Parent_ID")
            If sValue = "" Then
                sValue = 0
                VO.Parent_ID = sValue
            Else
                VO.Parent_ID = sValue
            End If
        Case UCase("pinEdit_Ind")
            If sValue = "" Then
                sValue = 0
                VO.pinEdit_Ind = sValue
            Else
                VO.pinEdit_Ind = sValue
            End If
        Case UCase("Project_id")
            If sValue = "" Then
                sValue = 0
                VO.Project_id = sValue
            Else
                VO.Project_id = sValue
            End If
        Case UCase("Start_date")
            If sValue <> "" Then VO.Start_date = sValue
        Case UCase("Text_Color")
            If sValue = "" Then
                sValue = 0
                VO.Text_Color = sValue
            Else
                VO.Text_Color = sValue
            End If
        Case UCase("Updated_by")
            If sValue = "" Then
                sValue = 0
                VO.Updated_by = sValue
            Else
                VO.Updated_by = sValue
            End If
        Case UCase("Updated_date")
            VO.Updated_date = sValue
        Case UCase("Version_label")
            VO.Version_label = sValue
    End Select
End Sub

''' <summary>
''' Joins the ids in oParams.sCurrentProjectVersionIDs into a comma list, optionally led by
''' gViewVersion. When endVersion is not 0, only ids below it are kept. For "3,5,,8" with
''' includeCurrentVer True, gViewVersion 9 and endVersion 6, the empty entry is skipped, 8 is
''' dropped and the result is "9,3,5". gViewVersion itself is never compared with endVersion.
''' </summary>
Public Function Get_Dependant_Version_String(ByRef oParams As cParams, Optional ByVal includeCurrentVer As Boolean = False, Optional ByVal endVersion As Long = 0) As String
    Dim iArrVersions() As String
    Dim sRet As String
    Dim i As Integer
    iArrVersions = Split(oParams.sCurrentProjectVersionIDs, ",")
    If includeCurrentVer Then
        sRet = oParams.gViewVersion
    End If
    For i = LBound(iArrVersions) To UBound(iArrVersions)
        If iArrVersions(i) <> "" Then
            If endVersion = 0 OrElse CDbl(iArrVersions(i)) < endVersion Then
                If sRet <> "" Then sRet = sRet & ","
                sRet = sRet & iArrVersions(i)
            End If
        End If
    Next
    Get_Dependant_Version_String = sRet
    ReDim iArrVersions(0)
End Function


''' <summary>
''' Finds the process-flow parent of type newObjType for ObjID, climbing the object tree one
''' Parent_ID at a time by recursion. The project id is the answer when ObjID is the project, when
''' the object is a PROJECT or MRD_PROJECT, or when the project has no workflow assignments. An
''' object of another type answers with its Original_id when an assignment row exists for it with
''' obj_type newObjType. An object of the same type returns its PF_Parent.
''' </summary>
Public Function Get_PF_ParentID(ByRef oParams As cParams, ByVal ObjID As Long, ByVal newObjType As String) As Long
    Dim nObjID As Long
    On Error GoTo L1
    Dim oData As New cDataLayer
    Dim oObjVO As New cObjectVO
    Dim RS As ADODB.Recordset
    Dim sCurrentObjType As String
    Dim nOrignalID As Long
    sCurrentObjType = ""
    If ObjID = oParams.gProjectID Then
        nObjID = oParams.gProjectID
        GoTo CleanUp
    End If

    ' The object is loaded for the current view version. An obj_type of Nothing is taken as not
    ' found, which leaves nObjID at 0.
    oObjVO = oData.Get_Objects_byPK(oParams, ObjID, oParams.gViewVersion, True, False, False)
    If oErr.getNoOfErr > 0 Then GoTo L1
    If oObjVO.obj_type = Nothing Then GoTo CleanUp

    nOrignalID = oObjVO.Original_id
    sCurrentObjType = oObjVO.obj_type

    If sCurrentObjType = "PROJECT" Or sCurrentObjType = "MRD_PROJECT" Then
        nObjID = oParams.gProjectID
        GoTo CleanUp
    End If

    ' Assignments are loaded again at every level of the recursion, so there is one data-layer
    ' call per ancestor.
    RS = oData.Get_Workflow_Assign_By_ProjID_AssignID(oParams, oParams.gProjectID, 0)
    If oErr.getNoOfErr > 0 Then GoTo L1

    If RS.RecordCount = 0 Then
        nObjID = oParams.gProjectID
        GoTo CleanUp
    End If
    If sCurrentObjType <> newObjType Then
        RS.MoveFirst()
        Do Until RS.EOF
            ' Rows are matched on the object's Original_id, not on the ObjID passed in.
            If RS.Fields("Item_id").Value = nOrignalID And RS.Fields("obj_type").Value = newObjType Then
                nObjID = nOrignalID
                GoTo CleanUp
            End If
            RS.MoveNext()
        Loop

        ' The chain of Parent_ID values must lead to one of the stopping cases above: the project,
        ' a matching assignment, an ancestor of the same type, or an object that cannot be loaded.
        nObjID = Get_PF_ParentID(oParams, oObjVO.Parent_ID, newObjType)
        If oErr.getNoOfErr > 0 Then GoTo L1
    Else
        nObjID = oObjVO.PF_Parent
        GoTo CleanUp
    End If
L1:
    If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
        oErr.Description = Err.Description
        oErr.Number = Err.Number
        oErr.ClassName = CLASS_NAME
        oErr.MethodName = "get_PF_ParentID"
        oErr.UserDesc = "Fail to get process flow parent id"
        oErr.Time = Now
        oErr.Push()
    End If
' Every exit, including the early answers, passes here, so the return value is set in one place.
CleanUp:
    oObjVO = Nothing
    oData = Nothing
    RS = Nothing
    Get_PF_ParentID = nObjID
End Function

''' <summary>
''' Finds the earned value for a status of an object type. The type's ref_status, returned through
''' the fifth argument of Get_Default_Data_For_Obj_Type, names the reference table, and the shared
''' gRsFillCombo is filtered to that table and status code. With no matching row, or a stored
''' Earned_value of -1, iOldValue is returned unchanged, so -1 means keep the current value.
''' </summary>
Public Function Get_Earned_Value(ByRef oParams As cParams, ByVal sObj_type As String, ByVal sStatus As String, ByVal iOldValue As Integer) As Integer
    Dim sTableCode As String
    On Error GoTo L0
    Call Get_Default_Data_For_Obj_Type(oParams, sObj_type, 0, "", sTableCode)
    If oErr.getNoOfErr > 0 Then GoTo CleanUp
    oParams.gRsFillCombo.Filter = "Table_code='" & sTableCode & "' And Code='" & sStatus & "'"
    If oParams.gRsFillCombo.RecordCount = 0 Then
        Get_Earned_Value = iOldValue
    Else
        If oParams.gRsFillCombo.Fields("Earned_value").Value = -1 Then
            Get_Earned_Value = iOldValue
        Else
            Get_Earned_Value = oParams.gRsFillCombo.Fields("Earned_value").Value
        End If
    End If
L0:
    If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
        oErr.Description = Err.Description
        oErr.Number = Err.Number
        oErr.ClassName = CLASS_NAME
        oErr.MethodName = "Get_Earned_Value"
        oErr.UserDesc = "Fail to get earned value"
        oErr.Time = Now
        oErr.Push()
    End If
CleanUp:
    ' The filter is cleared on every path, because gRsFillCombo is shared and a filter left behind
    ' would hide rows from the next lookup.
    oParams.gRsFillCombo.Filter = ADODB.FilterGroupEnum.adFilterNone
End Function

''' <summary>
''' Reads the defaults row for an object type from the cached gRsObjTypeData. The default entity
''' comes back as a number, and ref_category and ref_status as trimmed text, all through ByRef
''' arguments. When the type has no row, the arguments keep the values the caller passed in.
''' </summary>
Public Sub Get_Default_Data_For_Obj_Type(ByRef oParams As cParams, ByVal obj_type As String, Optional ByRef Entity_id As Integer = 0, Optional ByRef ref_category As String = "", Optional ByRef ref_status As String = "")
    On Error GoTo L0
    oParams.gRsObjTypeData.Filter = "obj_type='" & obj_type & "'"
    If oParams.gRsObjTypeData.RecordCount = 0 Then
        GoTo CleanUp
    End If
    Entity_id = HandleNullNum(oParams.gRsObjTypeData.Fields("Default_entity").Value)
    ref_category = HandleNullVar(oParams.gRsObjTypeData.Fields("ref_category").Value)
    ref_status = HandleNullVar(oParams.gRsObjTypeData.Fields("ref_status").Value)
L0:

    If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
        oErr.ClassName = CLASS_NAME
        oErr.MethodName = "Get_Default_Data_For_Obj_Type"
        oErr.Description = Err.Description
        oErr.Time = Now
        oErr.Number = Err.Number
        oErr.UserDesc = "Failed to get default entity."
        oErr.Push()
    End If
CleanUp:
    ' Cleared on every path for the same reason as gRsFillCombo: other lookups share this
    ' recordset.
    oParams.gRsObjTypeData.Filter = ADODB.FilterGroupEnum.adFilterNone
End Sub

''' <summary>
''' Performs the same climb as Get_PF_ParentID, but against the project's workflow notification user
''' rows. These rows are fetched before any other check, so a project without them answers with the
''' project id for any object. A failure to fetch them goes straight to CleanUp and returns 0
''' without a log entry here.
''' </summary>
Public Function Get_Notif_ParentID(ByRef oParams As cParams, ByVal ObjID As Long, ByVal newObjType As String) As Long
    Dim nObjID As Long
    On Error GoTo L1
    Dim oData As New cDataLayer
    Dim oObjVO As New cObjectVO
    Dim RS As ADODB.Recordset
    Dim sCurrentObjType As String
    Dim nOrignalID As Long
    RS = oData.Get_All_WORKFLOW_NOTIF_UsersIDs(oParams, oParams.gProjectID)
    If oErr.getNoOfErr > 0 Then GoTo CleanUp
    If RS.RecordCount = 0 Then
        nObjID = oParams.gProjectID
        GoTo CleanUp
    End If
    If ObjID = oParams.gProjectID Then
        nObjID = oParams.gProjectID
        GoTo CleanUp
    End If
    oObjVO = oData.Get_Objects_byPK(oParams, ObjID, oParams.gViewVersion, True, False, False)
    If oErr.getNoOfErr > 0 Then GoTo L1
    If oObjVO.obj_type = Nothing Then GoTo CleanUp

    nOrignalID = oObjVO.Original_id
    sCurrentObjType = oObjVO.obj_type

    If sCurrentObjType = "PROJECT" Or sCurrentObjType = "MRD_PROJECT" Then
        nObjID = oParams.gProjectID
        GoTo CleanUp
    End If

    If sCurrentObjType <> newObjType Then
        RS.MoveFirst()
        Do Until RS.EOF
            If RS.Fields("Item_id").Value = nOrignalID And RS.Fields("obj_type").Value = newObjType Then
                nObjID = nOrignalID
                GoTo CleanUp
            End If
            RS.MoveNext()
        Loop

        nObjID = Get_Notif_ParentID(oParams, oObjVO.Parent_ID, newObjType)
        If oErr.getNoOfErr > 0 Then GoTo L1
    Else
        nObjID = oObjVO.PF_Parent
        GoTo CleanUp
    End If
L1:
    If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
        oErr.Description = Err.Description
        oErr.Number = Err.Number
        oErr.ClassName = CLASS_NAME
        oErr.MethodName = "Get_Notif_ParentID"
        oErr.UserDesc = "Fail to get process flow parent id"
        oErr.Time = Now
        oErr.Push()
    End If
CleanUp:
    oObjVO = Nothing
    oData = Nothing
    RS = Nothing
    Get_Notif_ParentID = nObjID
End Function

''' <summary>
''' Returns the default status of an object type, and its assignment id through assignID. Rows with
''' from_val "DEFAULT_STATUS" are searched first among the project's workflow assignments for the
''' given PF_Parent item, then among the process-flow parameters of the user's group. The first
''' matching row supplies to_val and assign_id. When the group parameter set is empty, the search
''' ends with no result even if a PF_Parent row would match. A failed parameter fetch exits at once,
''' without logging or cleanup here.
''' </summary>
Public Function Get_Default_Status_By_ObjType(ByRef oParams As cParams, ByVal objType As String, Optional ByVal PF_Parent As Long = 0, Optional ByRef assignID As Long = 0) As String
    On Error GoTo L1
    Dim oData As New cDataLayer
    Dim RSParams As ADODB.Recordset
    Dim RSwf As ADODB.Recordset
    RSParams = oData.Get_Process_Flow_Params_By_Group(oParams, oParams.gUserGroup)
    If oErr.getNoOfErr > 0 Then Exit Function
    If RSParams.RecordCount = 0 Then GoTo CleanUp
    RSwf = oData.Get_Workflow_Assign_By_ProjID_AssignID(oParams, oParams.gProjectID, 0)
    If oErr.getNoOfErr > 0 Then GoTo L1
    If PF_Parent > 0 Then
        ' MoveFirst is called only when rows exist, since ADO rejects it on an empty recordset. An
        ' empty set has EOF True, so the loop is skipped.
        If RSwf.RecordCount > 0 Then RSwf.MoveFirst()
        Do Until RSwf.EOF
            If RSwf.Fields("from_val").Value = "DEFAULT_STATUS" And objType = RSwf.Fields("Obj_type").Value And RSwf.Fields("Item_id").Value = PF_Parent Then
                Get_Default_Status_By_ObjType = RSwf.Fields("to_val").Value
                assignID = RSwf.Fields("assign_id").Value
                GoTo CleanUp
            End If
            RSwf.MoveNext()
        Loop
    End If
    RSParams.MoveFirst()
    Do Until RSParams.EOF
        If RSParams.Fields("from_val").Value = "DEFAULT_STATUS" And objType = RSParams.Fields("Obj_type").Value Then
            Get_Default_Status_By_ObjType = RSParams.Fields("to_val").Value
            assignID = RSParams.Fields("assign_id").Value
            GoTo CleanUp
        End If
        RSParams.MoveNext()
    Loop

L1:
    If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
        oErr.ClassName = CLASS_NAME
        oErr.MethodName = "Get_Default_Status_By_ObjType"
        oErr.Description = Err.Description
        oErr.Time = Now
        oErr.Number = Err.Number
        oErr.UserDesc = "Fail to get default status"
        oErr.Push()
    End If
CleanUp:
    RSwf = Nothing
    RSParams = Nothing
    oData = Nothing
End Function

''' <summary>
''' Fills the VO's custom combo fields with their default values for objType. The item data is
''' filtered to ComboNum and ComboString columns, and each column name is read as two letters
''' followed by the field number. "CS12" has length 4, so its last 2 characters, "12", select
''' VO.CS12. Numbers 8, 9 and any above 15 match no Case and are not assigned. VO is typed Object,
''' so the CS properties are resolved at run time.
''' </summary>
Public Sub Get_Default_Custom_Field_Value(ByRef oParams As cParams, ByRef VO As Object, ByVal objType As String)
    On Error GoTo L1
    Dim oData As cDataLayer = New cDataLayer
    Dim RsCustField As ADODB.Recordset
    Dim iColNum As Long
    RsCustField = oData.Get_All_Item_Data(oParams, False, False, True, oParams.gProjectID, False)
    If oErr.getNoOfErr > 0 Then
        GoTo CleanUp
    End If
    RsCustField.Filter = "Column_Type='ComboNum' Or Column_Type='ComboString'"
    If RsCustField.RecordCount > 0 Then RsCustField.MoveFirst()
    Dim CustFieldNumber As Long
    Do Until RsCustField.EOF
        If RsCustField.Fields("obj_type").Value = objType Then
            Dim NumOfDigits As Long = Len(RsCustField.Fields("Column_Name").Value) - 2
            CustFieldNumber = CLng(Right(CStr(RsCustField.Fields("Column_Name").Value), CInt(NumOfDigits)))
            Select Case CustFieldNumber
                Case 1
                    VO.CS1 = RsCustField.Fields("Default_ref_value").Value
                Case 2
                    VO.CS2 = RsCustField.Fields("Default_ref_value").Value
                Case 3
                    VO.CS3 = RsCustField.Fields("Default_ref_value").Value
                Case 4
                    VO.CS4 = RsCustField.Fields("Default_ref_value").Value
                Case 5
                    VO.CS5 = RsCustField.Fields("Default_ref_value").Value
                Case 6
                    VO.CS6 = RsCustField.Fields("Default_ref_value").Value
                Case 7
                    VO.CS7 = RsCustField.Fields("Default_ref_value").Value
                Case 10
                    VO.CS10 = RsCustField.Fields("Default_ref_value").Value
                Case 11
                    VO.CS11 = RsCustField.Fields("Default_ref_value").Value
                Case 12
                    VO.CS12 = RsCustField.Fields("Default_ref_value").Value
                Case 13
                    VO.CS13 = RsCustField.Fields("Default_ref_value").Value
                Case 14
                    VO.CS14 = RsCustField.Fields("Default_ref_value").Value
                Case 15
                    VO.CS15 = RsCustField.Fields("Default_ref_value").Value
            End Select
        End If
        RsCustField.MoveNext()
    Loop
L1:
    If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
        oErr.Description = Err.Description
        oErr.Number = Err.Number
        oErr.ClassName = CLASS_NAME
        oErr.MethodName = "Get_Default_Custom_Field_Value"
        oErr.UserDesc = "Fail toget CS default val"
        oErr.Time = Now
        oErr.Push()
    End If
CleanUp:
    RsCustField = Nothing
    oData = Nothing
End Sub

''' <summary>
''' Returns the trimmed Description of a code within a reference table from the shared gRsFillCombo,
''' or an empty string when the pair is not found. The filter is cleared afterwards for the next
''' user of the recordset.
''' </summary>
Public Function GetRefDescription(ByRef oParams As cParams, ByVal Code As String, ByVal tableName As String) As String
    On Error GoTo L0
    Dim sDescription As String = ""
    oParams.gRsFillCombo.Filter = "Table_code='" & tableName & "' AND code='" & Code & "'"
    If oParams.gRsFillCombo.RecordCount > 0 Then
        sDescription = Trim(oParams.gRsFillCombo.Fields("Description").Value)
    End If
    GetRefDescription = sDescription
    
L0:
    If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
        oErr.Description = Err.Description
        oErr.Number = Err.Number
        oErr.ClassName = CLASS_NAME
        oErr.MethodName = "GetRefDescription"
        oErr.UserDesc = "Failed to to get the description of the code."
        oErr.Time = Now
        oErr.Push()
    End If
    oParams.gRsFillCombo.Filter = ADODB.FilterGroupEnum.adFilterNone
End Function

''' <summary>
''' Uses the object type's ref_category, returned through the fourth argument, as the reference
''' table. Returns the code of the first row of that table with is_default=1, or an empty string
''' when there is none.
''' </summary>
Public Function Get_Default_Category_By_ObjType(ByRef oParams As cParams, ByVal obj_type As String) As String
    On Error GoTo L0
    Dim sDefaultCategory As String = ""
    Dim sTableCode As String
    ' The literal 0 fills the ByRef Entity_id slot, so the default entity read there is discarded.
    Call Get_Default_Data_For_Obj_Type(oParams, obj_type, 0, sTableCode)
    If oErr.getNoOfErr > 0 Then GoTo CleanUp
    oParams.gRsFillCombo.Filter = "table_code='" & sTableCode & "' And is_default=1"
    If oParams.gRsFillCombo.RecordCount > 0 Then sDefaultCategory = oParams.gRsFillCombo.Fields("code").Value
L0:
    If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
        oErr.Description = Err.Description
        oErr.Number = Err.Number
        oErr.ClassName = CLASS_NAME
        oErr.MethodName = "Get_Default_Category_By_ObjType"
        oErr.UserDesc = "Fail to get default category"
        oErr.Time = Now
        oErr.Push()
    End If
CleanUp:
    oParams.gRsFillCombo.Filter = ADODB.FilterGroupEnum.adFilterNone
    Get_Default_Category_By_ObjType = sDefaultCategory
End Function

''' <summary>
''' Works in the reverse direction from Get_Obj_Version. In a comma list of prefix@project-version
''' keys, it finds the first entry whose type part equals lProjectID and returns its id part, so
''' "s@12-300,s@14-310" with lProjectID 14 gives 310. The type part is held as Object, so the text
''' "14" is compared numerically with 14. With no match the result stays 0.
''' </summary>
Public Function Get_Project_Version_in_Solution(ByVal sSolutionVersions As String, ByVal lProjectID As Integer) As Integer
    Dim iArrVersionDetails() As String
    Dim i, iCurrProjID As Object
    Dim lCurrentVersionID As Integer
    On Error GoTo L0
    iArrVersionDetails = Split(sSolutionVersions, ",")
    For i = LBound(iArrVersionDetails) To UBound(iArrVersionDetails)
        lCurrentVersionID = Get_Object_ID(iArrVersionDetails(i))
        iCurrProjID = Get_Object_Type(iArrVersionDetails(i))
        If lProjectID = iCurrProjID Then
            Get_Project_Version_in_Solution = lCurrentVersionID
            Exit For
        End If
    Next
L0:
    If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
        oErr.Description = Err.Description
        oErr.Number = Err.Number
        oErr.ClassName = CLASS_NAME
        oErr.MethodName = "Get_Project_Version_in_Solution"
        oErr.UserDesc = "Fail to get project " & lProjectID & " version"
        oErr.Time = Now
        oErr.Push()
    End If
    ReDim iArrVersionDetails(0)
End Function

''' <summary>
''' Returns sValue unchanged.
''' </summary>
Public Function Set_XML_Result(ByVal sResult_Status As String, ByVal sValue As String) As String
    Dim sXMLResult As String
    sXMLResult = sValue
    Set_XML_Result = sXMLResult
End Function


''' <summary>
''' Returns Parent_ID followed by its descendants as a comma string in breadth-first order,
''' optionally limited to depthLevel levels below it; -1 means no limit. It works on one recordset
''' of tree nodes with ID and ParentID columns, loaded for lVersionID (gViewVersion by default) or
''' taken from RSExist. That recordset is filtered again for each node instead of being queried
''' again. When Parent_ID is not in the set, the result is an empty string.
''' </summary>
Public Function Get_All_Children(ByRef oParams As cParams, ByVal Parent_ID As Long, Optional ByVal lVersionID As Long = -1, Optional ByVal depthLevel As Integer = -1, Optional ByVal bGetOnlyDeleted As Boolean = False, Optional ByVal bIncludingHead As Boolean = False, Optional ByRef RSExist As ADODB.Recordset = Nothing, Optional ByVal bIncludeLinkedItems As Boolean = True) As String
    On Error GoTo L1

    Dim oData As New cDataLayer
    Dim startNode As Integer
    Dim sRetStr As String
    Dim children As String
    Dim depthFlag As String
    Dim infinateLoop As Boolean
    Dim RS As New ADODB.Recordset
    Dim CurrentNodeStr As String
    Dim sLinkFilter As String = ""
    ' When linked items are excluded, LINK rows are left out of both the start-node check and
    ' every child search, so subtrees reached only through a link are not followed.
    If Not bIncludeLinkedItems Then sLinkFilter = " and action_type<>'LINK'"
    If lVersionID = -1 Then lVersionID = oParams.gViewVersion
    If depthLevel = -1 Then infinateLoop = True
    If RSExist Is Nothing Then
        RS = oData.Get_Treeview_Nodes(oParams, lVersionID, "", bGetOnlyDeleted, "O.ID, V2.ID AS ParentID", "GENERAL", "", bIncludingHead)
        If oErr.getNoOfErr > 0 Then GoTo L1
    Else
        ' The caller's recordset is used directly, so it goes back to the caller with this
        ' method's last filter still applied.
        RS = RSExist
    End If
    RS.Filter = "ID=" & Parent_ID & sLinkFilter
    If RS.RecordCount = 0 Then
        GoTo CleanUp
    End If
    RS.MoveFirst()
    CurrentNodeStr = RS.Fields("ID").Value
    Dim tempChildren As String
    tempChildren = ""
    children = ""
    depthFlag = 1
    ' CurrentNodeStr is a queue of ids waiting to be visited. Each batch of children is appended
    ' after a marker "L<n>", where n is the depth at which the batch was found. Popping a marker
    ' sets depthFlag to n+1 for the nodes that follow it. With depthLevel 1 and node 100 having
    ' children 101 and 102: 100 is popped and "L1,101,102" queued. L1 sets depthFlag to 2 and 101
    ' is popped, but its children are not queued because 2 > 1. Then 102 is popped, giving
    ' "100,101,102".
    Do Until CurrentNodeStr = ""
        startNode = InStr(1, CurrentNodeStr, ",")
        If startNode = 0 Then
            tempChildren = CurrentNodeStr
            CurrentNodeStr = ""
            If children = "" Then
                children = tempChildren
            Else
                children = children & "," & tempChildren
            End If

        Else
            tempChildren = Left(CurrentNodeStr, startNode - 1)
            CurrentNodeStr = Right(CurrentNodeStr, Len(CurrentNodeStr) - startNode)

            ' Node ids are numeric, so a token containing "L" is a level marker, and the token
            ' after it is the real node.
            If InStr(1, tempChildren, "L") <> 0 Then
                depthFlag = CInt(Right(tempChildren, Len(tempChildren) - 1)) + 1
                startNode = InStr(1, CurrentNodeStr, ",")
                If startNode = 0 Then
                    tempChildren = CurrentNodeStr
                    CurrentNodeStr = ""
                Else
                    tempChildren = Left(CurrentNodeStr, startNode - 1)
                    CurrentNodeStr = Right(CurrentNodeStr, Len(CurrentNodeStr) - startNode)
                End If
            End If
            If children = "" Then
                children = tempChildren
            Else
                children = children & "," & tempChildren
            End If
        End If

        ' Excluding Parent_ID keeps the start node from being queued again as a child of one of
        ' its own descendants.
        RS.Filter = "ParentID = " & tempChildren & " AND ID <> " & Parent_ID & sLinkFilter
        If RS.RecordCount > 0 Then
            RS.MoveFirst()
            startNode = 0
            Do Until RS.EOF
                ' With no limit every child is queued; otherwise a child is queued only while
                ' depthFlag is at most depthLevel.
                If (depthFlag <= depthLevel And Not infinateLoop) Or infinateLoop Then
                    If CurrentNodeStr <> "" Then CurrentNodeStr = CurrentNodeStr & ","
                    ' startNode is reused here as a flag, so each batch gets a single marker in
                    ' front of its first id.
                    If startNode = 0 Then
                        CurrentNodeStr = CurrentNodeStr & "L" & depthFlag & ","
                        startNode = 1
                    End If
                    CurrentNodeStr = CurrentNodeStr & RS.Fields("ID").Value
                End If
                RS.MoveNext()
            Loop
        End If
    Loop
    sRetStr = children


L1:
    If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
        oErr.Description = Err.Description
        oErr.Number = Err.Number
        oErr.ClassName = CLASS_NAME
        oErr.MethodName = "Get_All_Children"
        oErr.UserDesc = "Fail to all object's childrens defects"
        oErr.Time = Now
        oErr.Push()
    End If
CleanUp:

    oData = Nothing
    RS = Nothing
    Get_All_Children = sRetStr

End Function

''' <summary>
''' Builds the select column list for treeview queries from the aliases O, O2, V and V2, so the
''' query it is placed into must define those aliases. "RECYCLE BIN" adds constant -1 columns named
''' Updated_date and Updated_by. "GENERAL", "TEST EXEC", "RECONNECT_DEFECT" and any other value get
''' the base list unchanged.
''' </summary>
Public Function Set_Select_QRY_For_Treeview(ByVal Treeview_Type As String) As String
    Dim sSelectBase As String
    Dim OPrefix As String = "O."
    sSelectBase = OPrefix & "ID," & OPrefix & "Project_id," & OPrefix & "Obj_key," & OPrefix & "Obj_name," & OPrefix & "Obj_type," & OPrefix & "Obj_version," & OPrefix & "Obj_ver_release," & OPrefix & "Obj_ver_build," & OPrefix & "Lock_user," & OPrefix & "Obj_order, O2.obj_key AS ParentKey, V.view_version as Current_version , V2.ID AS ParentID  , V.Original_id," & OPrefix & "Text_Color," & OPrefix & "Is_Bold"
    Select Case Treeview_Type
        Case "GENERAL", "TEST EXEC", "RECONNECT_DEFECT"
        Case "RECYCLE BIN"
            sSelectBase = sSelectBase & ",-1 as Updated_date,-1 as Updated_by"
    End Select
    Return sSelectBase
End Function

End Class
