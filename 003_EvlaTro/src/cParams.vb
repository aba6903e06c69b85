' Holds one session's settings and context in public fields, plus the ADODB connection and
' recordsets that other classes share by receiving this object ByRef.
Imports ADODB
Friend Class cParams
    Public gDb_name As String = ""
    Public gDb_user As String = ""
    Public gDb_pwd As String = ""
    Public gServer_name As String = ""
    Public gSMTPServer As String = ""
    Public gSMTPPort As Short = 0
    Public gFromEmail As String = ""
    Public gToEmail As String = ""
    Public gSendEmailInd As String = ""
    Public gFtpSite As String
    Public gFtpUserName As String
    Public gFtpPass As String
    Public gFtpPort As Short
    Public gFtpDir As String
    Public gUserLoggedInID As Integer
    Public gProjectID As Integer
    Public gMainMode As String
    Public gApplicationType As Short
    Public gMRDManagerID As Integer
    Public gMRDGroupID As Integer
    Public gUserGroup As Integer
    Public gCreatorUserID As Integer
    Public gNotLockedUserID As Integer
    Public gLastAssignedUserID As Integer
    Public gQpackPath As String
    Public gViewVersion As Integer
    Public sArrVersionDetails As String
    Public sCurrentProjectVersionIDs As String
    Public sArrSolutionVersions As String 'used for project locked objects
    ''' <summary>
    ''' Declared without New, so these stay Nothing until assigned.
    ''' </summary>
    Public gRsFillCombo As Recordset
    Public gRsObjTypeData As Recordset
    ''' <summary>
    ''' Created along with the instance but not opened here.
    ''' </summary>
    Public oConn As New ADODB.Connection
    ''' <summary>
    ''' Get_Permission scans this recordset, so it must be filled with its expected columns before
    ''' that call.
    ''' </summary>
    Public gRsGroupPermissions As New ADODB.Recordset    'group of user
End Class
