' Builds an XPath query from paramType and paramVal and returns the inner text of the matching
' node in the shared mGlobal.objXML document. On any runtime error, or when oErr already holds
' errors, it fills oErr with class, method, trace and time and pushes it. itemType feeds only the
' error note.
Imports InfraStructure

Friend Class cXMLManager

    Const CLASS_NAME As String = "cXMLManager"

    Function getXMLParams(ByRef oErr As cErr, ByRef paramType As String, ByRef paramVal As String, Optional ByRef itemType As String = "", Optional ByRef sectionId As Int16 = 0) As String
        On Error GoTo ErrHandler
        Dim ParamQuery, Value As String
        ParamQuery = ""

        Select Case paramType

            Case "GeneralParams"
                ParamQuery = "/DocGen/General/" & paramVal

            Case "SectionParams"
                ' For example, sectionId 2 with paramVal "header" gives
                ' /DocGen/section[@id='2']/header.
                ParamQuery = "/DocGen/section[@id='" & CInt(sectionId) & "']/" & paramVal

        End Select

        With mGlobal.objXML
            Value = .SelectSingleNode(ParamQuery).InnerText
        End With

' Success also falls through into this label, so the check below decides whether anything is
' logged.
ErrHandler:
        If (Err.Number <> 0 Or oErr.getNoOfErr > 0) Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            ' Err.Number 0 here means only earlier errors were pending, so there is no exception
            ' to trace.
            If Err.Number <> 1 And Err.Number <> 0 Then
                mGlobal.Trace = "Stack Trace: " & Err.GetException.StackTrace.ToString & ". Fail in Command: " & Err.GetException.TargetSite.Name
            Else
                mGlobal.Trace = "Message custome by System"
            End If

            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "getXMLParams"
            oErr.UserDesc = mGlobal.Trace & ", note:Failed in get XML value for " & paramType & ", " & paramVal & ", " & itemType
            oErr.Time = Now()
            oErr.Push()
        End If

        ' After an error Value was never assigned, so the caller gets Nothing.
        Return Value

    End Function

End Class
