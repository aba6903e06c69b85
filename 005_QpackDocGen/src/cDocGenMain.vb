' Builds an HTML document for a user and returns it as a string, or returns an HTML error report
' if any step fails. GenerateDoc gets the user's data as XML from cDocGenServices and loads it
' into objXML, then has the same helper build the HTML pieces in order: init_html,
' handle_sections, end_doc. It then joins those pieces into one page. Every error goes to the
' errHandler label, where the error is stored in the shared oErr, logged through oLogManager, and
' then cleared.
Imports InfraStructure
Public Class cDocGenMain
    Private Const CLASS_NAME As String = "cDocGenmain"
    Private oErr As New cErr
    Private oLogManager As cLogManager


    Public Function GenerateDoc(ByVal UserID As Integer, Optional ByRef UserName As String = "") As String
        On Error GoTo errHandler

        Dim sMethodStep As String
        Dim sResult As String
        Dim sPath As String
        sResult = ""
        sPath = ""

        Const METHOD_NAME As String = "GenerateDoc"
        Dim ODocHelper As New QpackDocGen.cDocGenServices
        Dim sResult2 As String = ""
        Dim sErrors As String = ""
        Dim sCurrentTime As String

        sCurrentTime = "_" & DateTime.Now.Day & DateTime.Now.Month & DateTime.Now.Year & "_" & DateTime.Now.Hour & DateTime.Now.Minute & DateTime.Now.Second

        'Add a time stamp to end of directory name, to avoid name clashes
        sMethodStep = "Initial_app"
        Call Initial_app(oErr)
        ' Either a runtime error or an error that the call pushed into oErr sends control to
        ' errHandler.
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            GoTo errHandler
        End If

        sMethodStep = "GetFromDBXML"
        sResult = ODocHelper.GetFromDBXML(oErr, UserID)
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            GoTo errHandler
        End If
        ' Wrapping the title text in a CDATA section keeps LoadXml from parsing it as markup, so
        ' the title is kept as it was written.
        sResult = Replace(sResult, "<docTitle>", "<docTitle><![CDATA[")
        sResult = Replace(sResult, "</docTitle>", "]]></docTitle>")
        sMethodStep = "LoadXML"
        Call objXML.LoadXml(sResult)
        If Err.Number <> 0 Then GoTo errHandler

        sMethodStep = "init_html"
        Call ODocHelper.init_html(oErr, UserID)
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            GoTo errHandler
        End If

        sMethodStep = "handle_sections"
        Call ODocHelper.handle_sections(oErr)
        If Err.Number <> 0 Or oErr.getNoOfErr > 0 Then
            GoTo errHandler
        End If

        sMethodStep = "end_doc"
        Call ODocHelper.end_doc(oErr)

        sMethodStep = "Html"
        ' The index and the body are separate, and the mso page-break style on the line break
        ' makes Office start the body on a new page.
        sResult = DocHTMLInit & DocHTMLIndex & "<p class=NormalSmall><br clear=all style='mso-special-character:line-break;page-break-before:always'>" + vbCrLf + DocHTMLBody & "</p>" & DocHTMLend
        ' The ByRef UserName is only filled on success; on failure it keeps the caller's value.
        UserName = ODocHelper.strUserName
        GenerateDoc = sResult

' A successful run also falls through to this label, and the block below only runs if an error was
' raised or recorded. So end_doc, which has no check of its own, is still covered here.
errHandler:
        'forward error
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            ' Error number 1, and an error held only in oErr (number 0), get fixed text instead of a
            ' stack trace.
            If Err.Number <> 1 And Err.Number <> 0 Then
                Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString() & _
                    ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                Trace = "Message custome by System"
            End If
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "GenerateDoc: " & sMethodStep
            oErr.UserDesc = Trace & ", note:Active DLL"
            oErr.Time = Now
            oErr.Push()

            'error logmanager
            sResult2 = "<b>Error Caught in Document generator </b><hr>" & _
               "<br><br><b>Error in: </b>" & oErr.ReadNextErr(1).mMethodName & _
               "<br><b>Error Message: </b>" & oErr.ReadNextErr(1).mDescription & _
               "<br><b>Stack Trace:</b><br>" & oErr.ReadNextErr(1).mUserDesc

            sMethodStep = sResult2
            GenerateDoc = sMethodStep

            oLogManager.PopLogFile(oErr)
            ' Clearing comes after logging, so the stored errors reach the log and the shared oErr
            ' is empty for the next call.
            oErr.Clear()
        End If
        ODocHelper = Nothing
    End Function 'Active

    ' Class Constructor
    Private Sub Class_Initialize_Renamed()
        oErr = New cErr
        oLogManager = New cLogManager
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ' Class Deconstructor
    Private Sub Class_Terminate_Renamed()
        oErr = Nothing
        oLogManager = Nothing
        Call SendCloseMessage("QpackDocGen")
    End Sub

End Class
