' Shared state and helpers for a document generator. Initial_app reads database and FTP settings
' from qpack.xml, one folder above the application's base directory, and stores them in module
' fields. It also points the cErr log at docgen.log in that folder and opens the shared ADO
' connection oConn, so it must run before any code uses oConn or those settings. The helper
' functions turn keys, lists, version text, database nulls and dates into strings or collections
' for SQL text and recordset lookups. Every routine except SendCloseMessage and main takes an
' error object, and its closing handler fills and pushes an entry when the call raised an error or
' the object already holds one.
Option Strict Off
Option Explicit On

Imports InfraStructure
Imports System.IO
Imports System.Xml
Imports ADODB
Imports System
Imports System.Runtime.InteropServices
Module mGlobal
    'API to close the application
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, _
    ByVal lpWindowName As String) As Integer
    ''' <summary>
    ''' Puts the message in the window's queue and returns at once, without waiting for it to be
    ''' handled.
    ''' </summary>
    Private Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As Integer, _
    ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As VariantType) As Integer
    Public Const WM_CLOSE As Short = &H10 '&H10 is the window message for closing

    Public docType As String
    Public gQpackPath As String
    Public gUserID As Integer
    Public gLogFileName As String
    Public DocHTMLInit As String
    Public DocHTMLIndex As String
    Public DocHTMLBody As String
    Public DocHTMLend As String
    Public gRsFillCombo As Recordset
    Public gRSTestParameters As Recordset
    Private Const CLASS_NAME As String = "mGlobal"

    ''' <summary>
    ''' Holds the stack trace or fixed text built by the last error handler that set it.
    ''' HandleNullVar, HandleNullNum and HandleNullDate put it into their UserDesc without setting
    ''' it, so they report whatever an earlier handler left.
    ''' </summary>
    Public Trace As String = ""

    Public gRsProjectUsersList As Recordset
    Public gRsAllUsersList As Recordset
    Public gRsParamsHistory As Recordset

    Public sXMLFileName As String = ""
    ''' <summary>
    ''' After Initial_app this is the folder one level above the base directory and ends in "\"; the
    ''' log file and qpack.xml are both taken from it.
    ''' </summary>
    Public App_Directory_Parent As String = ""
    '**************************define gDb_name value******************************
    Public gDb_name As String
    '**************************define gDb_user value******************************
    Public gDb_user As String
    '**************************define gDb_pwd value*******************************
    Public gDb_pwd As String
    '**************************define gServer_name value**************************
    Public gServer_name As String
    '**************************define FTP related value***************************
    Public gFtpSite, gFtpUserName, gFtpPass, gFtpPort, gFtpDir As String
    '**************************define email related value***************************
    Public gSMTPServer, gSMTPPort, gToEmail, gFromEmail, gSendEmailInd As String

    Public objHTMLConst As New cHTMLConst()
    '*********************************************************
    '*        Define Ad_Con global variables                 *
    '*********************************************************
    Public oConn As New ADODB.Connection
    Public DrawHTMLine As String = ""
    ''' <summary>
    ''' Replaced by a fresh XmlDocument in each Initial_app call before qpack.xml is loaded into it.
    ''' </summary>
    Public objXML As New XmlDocument
    '*********************************************************
    '*        Function Format_Date - Purpose :               *
    '*                Handle the string date to make it fit  *
    '*                to db format.                          *
    '*********************************************************
    Public Function Format_Date(ByRef oErr As cErr, ByVal dateStr As Object, Optional ByRef timeStr As String = "") As String
        ' Builds SQL Server text rather than a date value: the date becomes dd/MM/yyyy wrapped in
        ' convert(smalldatetime,...,103), style 103 being the day-first form. With timeStr "14:30"
        ' the text is convert(smalldatetime,'dd/MM/yyyy 14:30',103), with the real digits in
        ' place. A Nothing input gives the bare word null, meant to go unquoted into a statement.
        On Error GoTo L0
        'output variable
        Dim lt_strDateForDb As String, lc_strDateForDb As String
        Dim ltFormattedDate As String
        Dim ltMonth As String, ltDay As String, ltYear As String
        If (IsNothing(dateStr)) Then
            lt_strDateForDb = "null"
            Format_Date = lt_strDateForDb
            Exit Function
        End If

        'Format Date
        ltFormattedDate = Format(dateStr, "dd/MM/yyyy")
        ' In .NET date formats "/" stands for the culture's date separator, so Format may return
        ' dd.MM.yyyy or dd-MM-yyyy. Taking the digits by position and rejoining them with "/"
        ' yields dd/MM/yyyy whatever the culture.
        ltDay = Left(ltFormattedDate, 2) & "/"
        ltMonth = Mid(ltFormattedDate, 4, 2) & "/"
        ltYear = Right(ltFormattedDate, 4)
        'Assign dd/MM/yyyy to ltFormattedDate
        ltFormattedDate = ltDay & ltMonth & ltYear
        'Create date string for db (convert(smalldatetime,'01/01/2005',103)
        If timeStr <> "" Then
            lc_strDateForDb = "convert(smalldatetime,'" & ltFormattedDate + " " + timeStr & "',103)"
        Else
            lc_strDateForDb = "convert(smalldatetime,'" & ltFormattedDate & "',103)"
        End If
        lt_strDateForDb = lc_strDateForDb
L0:
        ' Normal completion also falls through to this label, so this test decides whether
        ' anything is logged. An error raised before the result is assigned leaves the return
        ' value Nothing.
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            ' Number 1 is the value this module sets by hand in Initial_app. For it, and for an
            ' error held only in oErr (number 0), no exception stack trace is read, and a fixed
            ' text is logged instead.
            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException().StackTrace.ToString() & ". " & _
                    "Fail in Command: " & Err.GetException().TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Format_Date"
            ' The input, the intermediate dd/MM/yyyy text and the final SQL text all go into the
            ' entry, so a bad conversion can be traced.
            oErr.UserDesc = Trace + ", " + "note:Fail to format date: " + vbNewLine + _
            "Input date: " & dateStr & vbNewLine + "Formatted date: " & ltFormattedDate & vbNewLine + _
            "Date string to DB: " + lc_strDateForDb
            oErr.Time = Now()
            oErr.Push()
        End If
        Format_Date = lt_strDateForDb
    End Function
    '*********************************************************
    '*        Function Get_Object_Type - Purpose :           *
    '*                Get object type from its key           *
    '*********************************************************
    Public Function Get_Object_Type(ByRef oErr As cErr, ByVal obj_key As String) As String
        ' Keys look like prefix@TYPE-ID: the part after the first "@" is taken, then everything
        ' before its first "-". For "x@AB-42" the remainder is "AB-42", "-" is at position 3, and
        ' Left keeps 2 characters, giving "AB". With no "@", InStr returns 0 and the whole key is
        ' used.
        On Error GoTo L0
        'ouput variable
        Dim ltObjectType As String
        'general variable
        Dim ltPos As Short
        Dim ltKeyObject As String

        ltPos = InStr(1, obj_key, "@")
        ltKeyObject = Right(obj_key, Len(obj_key) - ltPos)

        ltPos = InStr(1, ltKeyObject, "-")
        ' With no "-" the position is forced to 1, so Left takes 0 characters and the type comes
        ' back empty instead of Left raising on a length of -1.
        If ltPos = 0 Then ltPos = 1

        ltObjectType = Left(ltKeyObject, ltPos - 1)

L0:
        If (Err.Number <> 0) Or oErr.getNoOfErr > 0 Then
            ' This handler appends to Description, MethodName and UserDesc using "\" and a new
            ' line, so an entry already in oErr keeps its earlier text and gains this one.
            oErr.Description = oErr.Description & "\" & Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException().StackTrace.ToString() & ". " & _
                    "Fail in Command: " & Err.GetException().TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If

            oErr.ClassName = CLASS_NAME
            oErr.MethodName = oErr.MethodName + "\" + "Get_Object_Type"
            oErr.UserDesc = oErr.UserDesc & vbNewLine + "FailFailed to get object type"
            oErr.Time = Now()
            oErr.Push()
        End If
        Get_Object_Type = ltObjectType
    End Function
    '*********************************************************
    '*        Function Get_Object_ID - Purpose :           *
    '*                Get object ID from its key           *
    '*********************************************************
    Public Function Get_Object_ID(ByRef oErr As cErr, ByVal obj_key As String) As Integer
        ' Reads the ID from the same key layout as Get_Object_Type: the text after the first "-"
        ' that follows "@" is converted to Integer implicitly, which Option Strict Off allows.
        ' "x@AB-42" gives "AB-42", "-" at position 3, Right takes 2 characters, and the result is
        ' 42.
        On Error GoTo L0
        'ouput variable
        Dim ltObjectID As Integer
        'general variable
        Dim ltPos As Short
        Dim ltKeyObject As String

        ltPos = InStr(1, obj_key, "@")
        ltKeyObject = Right(obj_key, Len(obj_key) - ltPos)

        ltPos = InStr(1, ltKeyObject, "-")
        ' With no "-" the whole remainder is converted. A tail that is not numeric raises on
        ' conversion; the handler logs it and 0, the variable's default, is returned.
        ltObjectID = Right(ltKeyObject, Len(ltKeyObject) - ltPos)
L0:
        If (Err.Number <> 0) Or oErr.getNoOfErr > 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException().StackTrace.ToString() & ". " & _
                    "Fail in Command: " & Err.GetException().TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Object_ID"
            oErr.UserDesc = Trace + ", " + "note:Fail to get object id"
            oErr.Time = Now()
            oErr.Push()
        End If
        Get_Object_ID = ltObjectID
    End Function

    '*********************************************************
    '*        Function HandleNullVar - Purpose :             *
    '*                change null value to empty value       *
    '*********************************************************
    Public Function HandleNullVar(ByRef oErr As cErr, ByVal StrVar As Object) As String
        ' Database nulls become an empty string; any other value is converted to text and trimmed
        ' of spaces at both ends.
        On Error GoTo L0
        If IsDBNull(StrVar) Then
            HandleNullVar = ""
        Else
            HandleNullVar = Trim(StrVar)
        End If
L0:
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "HandleNullVar"
            oErr.Description = Err.Description
            oErr.Time = Now()
            oErr.Number = oErr.Number
            oErr.UserDesc = Trace & ", " + "note:Failed to handle null var"
            oErr.Push()
        End If
    End Function
    '*********************************************************
    '*        Function HandleNullNum - Purpose :             *
    '*                change null value to zero value        *
    '*********************************************************
    Public Function HandleNullNum(ByRef oErr As cErr, ByVal StrVar As Object) As Object
        On Error GoTo L0
        ' OrElse keeps CStr from running on a DBNull. Both DBNull and empty text, including
        ' Nothing, whose CStr is "", give 0. Any other value comes back as the same object, not
        ' converted to a number.
        If IsDBNull(StrVar) OrElse CStr(StrVar) = "" Then
            HandleNullNum = 0
        Else
            HandleNullNum = StrVar
        End If
L0:
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "HandleNullNum"
            oErr.Description = Err.Description
            oErr.Time = Now()
            oErr.Number = oErr.Number
            oErr.UserDesc = Trace + ", " + "note:Fail to handle null number"
            oErr.Push()
        End If
    End Function
    '*********************************************************
    '*        Function Get_Ver - Purpose :             *
    '*                get version into a collection          *
    '*********************************************************
    Public Function Get_Ver(ByRef oErr As cErr, ByVal verStr As String) As Collection
        ' Splits on "." into a 1-based Collection of text parts, so "1.2.10" gives "1", "2", "10".
        ' An empty string gives one empty item, and a trailing "." adds an empty last item,
        ' because the buffer is always added after the loop.
        On Error GoTo L0
        Dim ltChr As String, ltpos As Short
        Dim ltBuff As String
        Dim lc_verCollection As New Collection
        ltBuff = ""
        For ltpos = 1 To Len(verStr)
            ltChr = Mid(verStr, ltpos, 1)
            If ltChr = "." Then
                lc_verCollection.Add(ltBuff)
                ltBuff = ""
            Else
                ltBuff = ltBuff & ltChr
            End If
        Next ltpos
        lc_verCollection.Add(ltBuff)
        Get_Ver = lc_verCollection
L0:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException().StackTrace.ToString() & ". " & _
                    "Fail in Command: " & Err.GetException().TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Ver"
            oErr.UserDesc = Trace + ", " + "note:Fail to get version"
            oErr.Time = Now()
            oErr.Push()
        End If
        ' Clearing the local does not touch the collection already assigned to Get_Ver, so the
        ' caller still receives it. If an error stops the loop, Get_Ver is never assigned and
        ' Nothing is returned.
        lc_verCollection = Nothing
    End Function
    Public Function Get_Column_Data_By_RS(ByRef oErr As cErr, ByVal comparisonText As String, ByVal dataColumn As String, _
                                          ByVal comparisonColumn As String, ByVal RS As Recordset) As String
        ' Linear lookup: each record's comparisonColumn value, trimmed and with null read as "",
        ' is compared with comparisonText, and the trimmed dataColumn of the first match is
        ' returned. Both normal exits after the scan move the cursor back to the first record, so
        ' a shared recordset is left at its start for the next caller. No match gives "0".
        On Error GoTo L0
        Dim ltValue As String = ""
        ' An empty recordset returns "" without moving. A RecordCount of -1, which ADO reports
        ' when it cannot count, is not 0, so the scan still runs and EOF ends it.
        If RS.RecordCount = 0 Then Return ltValue
        RS.MoveFirst()
        While Not RS.EOF
            If HandleNullVar(oErr, RS.Fields(comparisonColumn).Value) = comparisonText Then
                ltValue = HandleNullVar(oErr, RS.Fields(dataColumn).Value)
                RS.MoveFirst()
                Return ltValue
            End If
            RS.MoveNext()
        End While
        RS.MoveFirst()
        ltValue = "0"
L0:
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException().StackTrace.ToString() & ". " & _
                    "Fail in Command: " & Err.GetException().TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Column_Data_By_RS"
            oErr.UserDesc = Trace + ", " + "note:Fail to get code from rs"
            oErr.Time = Now()
            oErr.Push()
        End If
        Return ltValue
    End Function
    '*********************************************************
    '*        Function HandleNullDate - Purpose :             *
    '*                change null date to today date         *
    '*********************************************************
    Public Function HandleNullDate(ByRef oErr As cErr, ByVal StrVar As Object, Optional ByVal dateAndTime_Renamed As Boolean = False) As String
        ' A database null becomes the current date, or the current date and time when the flag is
        ' True, as text in the current culture's format. Other values are converted to text and
        ' trimmed but not reformatted.
        On Error GoTo L0
        If IsDBNull(StrVar) Then
            If Not dateAndTime_Renamed Then
                HandleNullDate = Today
            Else
                HandleNullDate = Now
            End If
        Else
            HandleNullDate = Trim(StrVar)
        End If
L0:
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "HandleNullDate"
            oErr.Description = Err.Description
            oErr.Time = Now()
            oErr.Number = oErr.Number
            oErr.UserDesc = Trace & ", " + "note:Failed to handle null dates"
            oErr.Push()
        End If
    End Function


    '*********************************************************
    '*        Function SendCloseMessage - Purpose :          *
    '*                Function to close application when     *
    '*                fired.                                 *
    '*********************************************************
    Public Sub SendCloseMessage(ByRef txt As String)
        ' Asks the top-level window with title txt to close by posting WM_CLOSE. Errors are
        ' ignored and the call does not wait, so the caller cannot tell whether the window closed.
        On Error Resume Next
        Dim WinHwnd As Integer
        WinHwnd = FindWindow(vbNullString, txt)

        If WinHwnd = 0 Then Exit Sub    'can't find the window specified

        ' WM_CLOSE uses neither wParam nor lParam, so the values passed carry nothing.
        Call PostMessage(WinHwnd, WM_CLOSE, 0&, VariantType.Empty)
    End Sub

    '*********************************************************
    '*        Function Initial_app - Purpose :               *
    '*                Initial appliocation                   *
    '*********************************************************
    Public Sub Initial_app(ByRef oErr As cErr)
        ' The log path is set before qpack.xml is read, so a missing or broken file is pushed with
        ' that path in place. The settings must be loaded before GetConn uses them. Any error
        ' jumps to the single handler at L1, including a missing Param node, for which
        ' SelectSingleNode returns Nothing.
        On Error GoTo L1
        Dim oConnection As New cConnection
        Dim rootpath As String
        'creating objXML object.
        objXML = New XmlDocument
        ' BaseDirectory normally ends in "\", and GetParent on such a path returns that same
        ' folder. Its Parent is therefore one level above the base: a base of C:\q\bin\ gives
        ' C:\q\.
        App_Directory_Parent = System.IO.Directory.GetParent(System.AppDomain.CurrentDomain.BaseDirectory).Parent.FullName + "\"
        ' Collapses the doubled separator produced when the parent is a drive root and "\" is
        ' appended; the leading "\\" of a network share path is kept.
        App_Directory_Parent = Left(App_Directory_Parent, 2) & Replace(Mid(App_Directory_Parent, 3), "\\", "\")
        oErr.LogFilePath = App_Directory_Parent + "docgen.log"
        sXMLFileName = App_Directory_Parent + "qpack.xml"
        'Verify the presence of the XLM file
        If System.IO.File.Exists(sXMLFileName) Then
            'Load the XML DB params
            objXML.Load(sXMLFileName)
            'loading DB parameters:
            rootpath = "/root/DB/"
            ' Each setting is the Value attribute of the Param element under /root/DB whose Name
            ' attribute matches; the FTP block below reads /root/FTP the same way.
            gDb_name = objXML.SelectSingleNode(rootpath & "Param[@Name='DB']/@Value").Value
            gDb_user = objXML.SelectSingleNode(rootpath & "Param[@Name='User']/@Value").Value
            gDb_pwd = objXML.SelectSingleNode(rootpath & "Param[@Name='Pass']/@Value").Value
            gServer_name = objXML.SelectSingleNode(rootpath & "Param[@Name='Server']/@Value").Value

            rootpath = "/root/FTP/"
            gFtpSite = objXML.SelectSingleNode(rootpath & "Param[@Name='FtpSite']/@Value").Value
            gFtpUserName = objXML.SelectSingleNode(rootpath & "Param[@Name='FtpUserName']/@Value").Value
            gFtpPass = objXML.SelectSingleNode(rootpath & "Param[@Name='FtpPass']/@Value").Value
            gFtpPort = objXML.SelectSingleNode(rootpath & "Param[@Name='FtpPort']/@Value").Value
            gFtpDir = objXML.SelectSingleNode(rootpath & "Param[@Name='FtpDir']/@Value").Value

        Else
            Err.Number = 1
            Err.Description = "No Initialization XML file found!"
            ' Setting Err does not transfer control, so the jump to the handler is made
            ' explicitly.
            GoTo L1
        End If
        oConn = oConnection.GetConn(gDb_name, gDb_user, gDb_pwd, gServer_name, "SQLSERVER", "", "ADO", oErr)
        ' oErr is checked as well as Err, because GetConn receives oErr and may record a failure
        ' there.
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            GoTo L1
        End If
        ' The connection is opened only when it is closed, so one that GetConn already opened is
        ' not opened again, which ADO would reject with an error.
        If oConn.State = ADODB.ObjectStateEnum.adStateClosed Then
            oConn.Open()
        End If

L1:
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException().StackTrace.ToString() & ". " & _
                    "Fail in Command: " & Err.GetException().TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Initial_app"
            oErr.UserDesc = Trace + ", " + "note:Fail to initialize"
            oErr.Time = Now()
            oErr.Push()
        End If
    End Sub
    '*********************************************************
    '*        Function get_list_values - Purpose :           *
    '*                Seperate list value by comma           *
    '*********************************************************
    Public Function get_list_values(ByRef oErr As Object, ByRef str_Renamed As String, ByRef seperator As String) As Collection
        ' Works like Get_Ver's split, but with a caller-chosen separator compared one character at
        ' a time. Only a single-character separator can match; a longer one leaves the whole
        ' string as one item. "a,,b" with "," gives "a", "", "b". oErr is typed Object, so its
        ' members are bound at run time under Option Strict Off.
        On Error GoTo L0
        Dim i As Short
        Dim lcValuesCollection As New Collection
        Dim lcBuff As String = ""
        For i = 1 To Len(str_Renamed)
            If Mid(str_Renamed, i, 1) = seperator Then
                lcValuesCollection.Add(lcBuff)
                lcBuff = ""
            Else
                lcBuff = lcBuff & Mid(str_Renamed, i, 1)
            End If

        Next i
        lcValuesCollection.Add(lcBuff)
        get_list_values = lcValuesCollection
L0:
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException().StackTrace.ToString() & ". " & _
                    "Fail in Command: " & Err.GetException().TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "get_list_values"
            ' The whole input string is logged to show which list failed to split.
            oErr.UserDesc = Trace + ", " + "note:Fail to seperate list by comma: " & str_Renamed
            oErr.Time = Now()
            oErr.Push()
        End If
    End Function


    ''' <summary>
    ''' Has no body, and Initial_app is not called from here.
    ''' </summary>
    Sub main()

    End Sub
End Module
