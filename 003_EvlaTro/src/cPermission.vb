' Decides whether a control may be used by scanning the group-permission recordset in cParams for
' a matching row; runtime errors are pushed to the shared oErr log.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Friend Class cPermission
	
Const CLASS_NAME As String = "cPermission"

   ''' <summary>
   ''' Returns True on the first match and otherwise the default False, also after an error; the
   ''' shared recordset's cursor is left where the scan stopped.
   ''' </summary>
   Public Function Get_Permission(ByRef oParams As cParams, ByVal ctlName As String, ByVal Form As String, ByVal UserControl As String, ByVal entity As Integer, ByVal objType As String) As Boolean
        On Error GoTo ErrHandler

        ' Checked first because MoveFirst on an empty recordset raises an error.
        If oParams.gRsGroupPermissions.RecordCount = 0 Then
            Exit Function
        End If

        oParams.gRsGroupPermissions.MoveFirst()

        Do While Not oParams.gRsGroupPermissions.EOF
            ' Names compare case-insensitively, and a row whose obj_type is "0" matches any
            ' objType.
            If UCase(oParams.gRsGroupPermissions.Fields("control_name").Value) = UCase(ctlName) And UCase(oParams.gRsGroupPermissions.Fields("frm_name").Value) = UCase(Form) And UCase(oParams.gRsGroupPermissions.Fields("User_control").Value) = UCase(UserControl) And (UCase(oParams.gRsGroupPermissions.Fields("obj_type").Value) = UCase(objType) Or oParams.gRsGroupPermissions.Fields("obj_type").Value = "0") And oParams.gRsGroupPermissions.Fields("Entity_id").Value = entity Then
                Get_Permission = True
                Exit Function
            End If
            oParams.gRsGroupPermissions.MoveNext()
        Loop

ErrHandler:
        If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
            oErr.Description = Err.Description
            oErr.Number = Err.Number
            oErr.ClassName = CLASS_NAME
            oErr.MethodName = "Get_Permission"
            oErr.UserDesc = "Fail to search for permission"
            oErr.Time = Now()
            oErr.Push()
        End If
    End Function
	
End Class
