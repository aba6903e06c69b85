Option Strict Off
Option Explicit On


Imports ADODB
Imports VB = Microsoft.VisualBasic

Friend Class cProcessFlow
	
	Private Const CLASS_NAME As String = "cProcessFlow"

	''' <summary>
	''' Returns comma-separated e-mail addresses. lCreator and lLastAssigned are overwritten only
	''' when that user is among the notified rows.
	''' </summary>
	Public Function Get_Users_Notifications_Emails(ByRef oParams As cParams, ByVal Frm_name As String, ByVal from_val As String, ByVal to_val As String, ByVal objType As String, ByVal lLoggedInUserID As Long, ByVal Notif_Parent As Long, Optional ByRef lCreator As Long = 0, Optional ByRef lLastAssigned As Long = 0) As String 
   On Error GoTo ErrHandler

		Dim rs As New Recordset
        Dim rsNotif As New Recordset
		Dim oDal As cDataLayer
        Dim lPF_ID As Long
        Dim sEmailList As String
		
		oDal = New cDataLayer
		
        If from_val <> to_val Then           ' if values were changed
            rs = oDal.Get_Process_Flow_Params_By_Group(oParams, oParams.gUserGroup)
            ' If an error is already recorded, nothing more runs and an empty result is returned.
            If oErr.getNoOfErr > 0 Then
            ElseIf rs.RecordCount = 0 Then
                Exit Function
            Else                                'found notifications related to previous item value in Process FLow
                rsNotif = oDal.Get_All_WORKFLOW_NOTIF_UsersIDs(oParams, oParams.gProjectID)    'get users and its mail id
                If oErr.getNoOfErr > 0 Then
                    GoTo ErrHandler
                End If

                If rsNotif.RecordCount = 0 Then
                    Exit Function
                End If

                rs.MoveFirst()
                ' Only the first match is used: MoveLast then MoveNext leaves the cursor at EOF,
                ' ending the loop.
                Do While Not rs.EOF                  'get the matching PF_ID
                    ' These comparisons are case-sensitive, unlike those in Get_Permission.
                    If Frm_name = rs.Fields("frm_name").Value And from_val = rs.Fields("from_val").Value And to_val = rs.Fields("to_val").Value And objType = rs.Fields("Obj_type").Value Then
                        lPF_ID = rs.Fields("PF_ID").Value
                        rs.MoveLast()
                    End If
                    rs.MoveNext()
                Loop
                ' A PF_ID of 0 counts as not found.
                If lPF_ID = 0 Then                   'pf_id not found
                    Exit Function
                Else
                    If Notif_Parent = 0 Then    'this incase of editing a project ,the id sent from dll is  0 , so send the project id as the project id
                        Notif_Parent = oParams.gProjectID
                    End If
                    ' With PF_ID 12 and item 5 the filter is "PF_ID=12 And Item_id=5". If no row
                    ' matches, EOF is true and the loop is skipped.
                    rsNotif.Filter = "PF_ID=" & lPF_ID & " And Item_id=" & Notif_Parent 'get users as needed according to PF_ID

                    Do While Not rsNotif.EOF

                        ' Duplicate addresses are not removed, and the order follows the
                        ' recordset.
                        If rsNotif.Fields("user_email").Value <> "" And rsNotif.Fields("user_id").Value <> lLoggedInUserID Then       'Every notificed user will recieve email except the logged in user
                            If sEmailList = "" Then
                                sEmailList = rsNotif.Fields("user_email").Value
                            Else
                                sEmailList = sEmailList & "," & rsNotif.Fields("user_email").Value
                            End If
                        End If
                        ' A -1 sentinel matches no real user, so the caller's value is kept.
                        If rsNotif.Fields("user_id").Value = oParams.gCreatorUserID Then    'this id can be -1 to indicate not creator or can be an id
                            lCreator = oParams.gCreatorUserID
                        End If
                        If rsNotif.Fields("user_id").Value = oParams.gLastAssignedUserID Then    'this id can be -1 to indicate not last assigned user or can be an id
                            lLastAssigned = oParams.gLastAssignedUserID
                        End If

                        rsNotif.MoveNext()
                    Loop

                End If               'pf_id not found
            End If
        End If           'if values were changed

ErrHandler:
		If Err.Number Then
			oErr.ClassName = CLASS_NAME
			oErr.MethodName = "Get_Users_Notifications_Emails"
			oErr.Description = Err.Description
			oErr.Time = VB.Now
			oErr.Number = Err.Number
			oErr.UserDesc = "Fail to get process flow notifications"
			oErr.Push()
		End If
		
		' The early Exit Function paths skip this cleanup and return the function's default
		' instead of sEmailList.
		rs = Nothing
        rsNotif = Nothing
		oDal = Nothing
        Return sEmailList

	End Function
	
End Class
