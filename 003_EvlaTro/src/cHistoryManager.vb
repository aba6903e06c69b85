Option Strict Off
Option Explicit On

''' <summary>
''' Writes the history rows of a saved object: one SYS_HISTORY row for each field whose value
''' differs from the copy taken into OBJECT_TEMP when the object was locked.
''' </summary>
Friend Class cHistoryManager
    Private Const CLASS_NAME As String = "cHistoryManager"

    ''' <summary>
    ''' Compares vo with oOldVO, or with the OBJECT_TEMP copy where oOldVO is Nothing, and writes
    ''' the changed fields under the next change number, with vo's comment. No mail is sent here:
    ''' the code holds no mailer, so bSendEmailNotif is not read.
    ''' </summary>
    Public Sub Handle_History(ByRef oParams As cParams, ByVal vo As cObjectVO, ByVal objType As String, ByVal oOldVO As cObjectVO, ByVal bSendEmailNotif As Boolean)
        On Error GoTo L0
        Dim oDataLayer As New cDataLayer
        Dim historyVO As cSYS_HISTORYVO
        Dim iChangeNo As Integer
        Dim i As Integer

        If oOldVO Is Nothing Then
            oOldVO = oDataLayer.Get_Old_Obj_Data(oParams, vo.ID, oParams.gViewVersion)
            If oErr.getNoOfErr > 0 Then GoTo L0
        End If
        iChangeNo = oDataLayer.Get_History_Max_Change_No(oParams, "OBJECTS", vo.ID)
        If oErr.getNoOfErr > 0 Then GoTo L0

        ' Column name, old value, new value.
        Dim fields(,) As Object = { _
            {"obj_name", oOldVO.obj_name, vo.obj_name}, _
            {"obj_description", oOldVO.Obj_description, vo.Obj_description}, _
            {"obj_status", oOldVO.obj_status, vo.obj_status}, _
            {"obj_priority", oOldVO.obj_priority, vo.obj_priority}, _
            {"obj_category", oOldVO.Obj_category, vo.Obj_category}, _
            {"assigned_to", oOldVO.Assigned_to, vo.Assigned_to}, _
            {"approved_by", oOldVO.Approved_by, vo.Approved_by}, _
            {"due_date", oOldVO.Due_date, vo.Due_date}, _
            {"start_date", oOldVO.Start_date, vo.Start_date}, _
            {"effort_estimation", oOldVO.Effort_estimation, vo.Effort_estimation}, _
            {"CS1", oOldVO.CS1, vo.CS1}, {"CS2", oOldVO.CS2, vo.CS2}, {"CS3", oOldVO.CS3, vo.CS3}, _
            {"CS4", oOldVO.CS4, vo.CS4}, {"CS5", oOldVO.CS5, vo.CS5}, {"CS6", oOldVO.CS6, vo.CS6}, _
            {"CS7", oOldVO.CS7, vo.CS7}, {"CS8", oOldVO.CS8, vo.CS8}, {"CS9", oOldVO.CS9, vo.CS9}, _
            {"CS10", oOldVO.CS10, vo.CS10}, {"CS11", oOldVO.CS11, vo.CS11}, {"CS12", oOldVO.CS12, vo.CS12}, _
            {"CS13", oOldVO.CS13, vo.CS13}, {"CS14", oOldVO.CS14, vo.CS14}, {"CS15", oOldVO.CS15, vo.CS15}}

        For i = 0 To fields.GetUpperBound(0)
            If CStr(fields(i, 1)) <> CStr(fields(i, 2)) Then
                historyVO = New cSYS_HISTORYVO
                historyVO.Change_no = iChangeNo
                historyVO.ChangeComment = vo.Obj_comment
                historyVO.FieldName = fields(i, 0)
                historyVO.Column_name = fields(i, 0)
                historyVO.OriginalValue = CStr(fields(i, 1))
                historyVO.NewValue = CStr(fields(i, 2))
                historyVO.Obj_id = vo.ID
                historyVO.Obj_version = vo.Obj_version
                historyVO.Project_id = vo.Project_id
                historyVO.TableChanged = "OBJECTS"
                historyVO.UserChangedBy = oParams.gUserLoggedInID
                oDataLayer.Ins_Sys_History(oParams, historyVO)
                If oErr.getNoOfErr > 0 Then GoTo L0
            End If
        Next i
L0:
        If Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Handle_History"
            oErr.UserDesc = "Fail to write the history of object " & vo.ID
            oErr.Time = Now()
            oErr.Push()
        End If
    End Sub
End Class
