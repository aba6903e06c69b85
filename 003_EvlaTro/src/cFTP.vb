' Copies an FTP-stored attachment from one object to another by downloading it and uploading it
' again, using WinINet calls declared here. Copy_Attachment builds the source and target file
' names from the object keys and attachment name. Open_File then downloads the source file into
' the local Temp folder, and Add_Attach_To_FTP uploads that local copy under the target name into
' the current project's folder. Each step reports problems by pushing onto the shared oErr object,
' and the caller checks oErr.getNoOfErr after every step to decide whether to stop.
Imports System.Runtime.InteropServices

Friend Class cFTP

	Private Const CLASS_NAME As String = "cFTP"

	''' <summary>
	''' Declare without a charset modifier marshals strings as ANSI, matching the "A" entry points
	''' named in the aliases below.
	''' </summary>
	Private Declare Function InternetCloseHandle Lib "wininet.dll" (ByVal hInet As Integer) As Short
	Private Declare Function InternetOpen Lib "wininet.dll" Alias "InternetOpenA" (ByVal sAgent As String, ByVal lAccessType As Integer, ByVal sProxyName As String, ByVal sProxyBypass As String, ByVal lFlags As Integer) As Integer
	Private Declare Function InternetConnect Lib "wininet.dll" Alias "InternetConnectA" (ByVal hInternetSession As Integer, ByVal sServerName As String, ByVal nServerPort As Short, ByVal sUsername As String, ByVal sPassword As String, ByVal lService As Integer, ByVal lFlags As Integer, ByVal lContext As Integer) As Integer
	Private Declare Function InternetGetLastResponseInfo Lib "wininet.dll" Alias "InternetGetLastResponseInfoA" (ByRef lpdwError As Integer, ByVal lpszBuffer As String, ByRef lpdwBufferLength As Integer) As Boolean
	Private Declare Function FtpPutFile Lib "wininet.dll" Alias "FtpPutFileA" (ByVal hConnect As Integer, ByVal lpszLocalFile As String, ByVal lpszNewRemoteFile As String, ByVal dwFlags As Integer, ByVal dwContext As Integer) As Boolean
	Private Declare Function FtpDeleteFile Lib "wininet.dll" Alias "FtpDeleteFileA" (ByVal hFtpSession As Integer, ByVal lpszFileName As String) As Boolean
	Private Declare Function FtpCreateDirectory Lib "wininet.dll" Alias "FtpCreateDirectoryA" (ByVal hConnect As Integer, ByVal lpszDirectory As String) As Integer
	Private Declare Function FtpGetFile Lib "wininet.dll" Alias "FtpGetFileA" (ByVal hConnect As Integer, ByVal lpszRemoteFile As String, ByVal lpszNewFile As String, ByVal fFailIfExists As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal dwFlags As Integer, ByVal dwContext As Integer) As Boolean

	''' <summary>
	''' An attachment is stored remotely as a prefix derived from the object key followed by
	''' attachName. A sourceProjectID of 0 means the source lives in the current project,
	''' oParams.gProjectID. The target is always written to the current project.
	''' </summary>
	Public Sub Copy_Attachment(ByRef oParams As cParams, ByVal sourceProjectID As Long, ByVal targetObjKey As String, ByVal sourceObjKey As String, ByVal attachName As String)

		On Error GoTo ErrHandler

		Dim oFso As New Scripting.FileSystemObject
		Dim sObjType As String
		Dim oGlo As New cGlobal
		Dim sSourceAttachName As String
		Dim sTargetAttachName As String

		If sourceProjectID = 0 Then
			sourceProjectID = oParams.gProjectID
		End If

		' The object type picks the naming scheme below, so every failure recorded by the helpers
		' is checked before the name is used.
		sObjType = oGlo.Get_Object_Type(sourceObjKey)

		If oErr.getNoOfErr > 0 Then
			GoTo ErrHandler
		End If

		Select Case sObjType
			Case "DEFECT"
				' Defect keys keep their text with dashes turned to underscores, e.g. key "D-12"
				' and attachName "a.txt" give "D_12_a.txt".
				sSourceAttachName = Replace(sourceObjKey, "-", "_") & "_" & attachName
				sTargetAttachName = Replace(targetObjKey, "-", "_") & "_" & attachName
			Case "STEP"
				sSourceAttachName = "STEP_" & oGlo.Get_Object_ID(sourceObjKey) & "_" & attachName
				If oErr.getNoOfErr > 0 Then
					GoTo ErrHandler
				End If

				sTargetAttachName = "STEP_" & oGlo.Get_Object_ID(targetObjKey) & "_" & attachName
				If oErr.getNoOfErr > 0 Then
					GoTo ErrHandler
				End If

			Case Else
				sSourceAttachName = "OBJECT_" & oGlo.Get_Object_ID(sourceObjKey) & "_" & attachName
				If oErr.getNoOfErr > 0 Then
					GoTo ErrHandler
				End If

				sTargetAttachName = "OBJECT_" & oGlo.Get_Object_ID(targetObjKey) & "_" & attachName
				If oErr.getNoOfErr > 0 Then
					GoTo ErrHandler
				End If
		End Select
		' Open_File is given no sSaveTo, so it downloads into gQpackPath\Temp under the source
		' name, which is the path that the upload below reads from.
		Open_File(oParams, sSourceAttachName, sourceProjectID)
		If oErr.getNoOfErr > 0 Then
			GoTo ErrHandler
		End If

		' The upload is stored under the target name in the current project's folder, even when
		' the download came from another project.
		Add_Attach_To_FTP(oParams, sTargetAttachName, oParams.gProjectID, oParams.gQpackPath & "\Temp\" & sSourceAttachName)
		If oErr.getNoOfErr > 0 Then
			GoTo ErrHandler
		End If

		' cleanup - on error
		' delete the file from the client directory
		On Error Resume Next
		' Deleting the temporary copy is best effort: Resume Next plus the Err reset keep a failed
		' delete from being reported as a copy failure.
		Call oFso.DeleteFile(oParams.gQpackPath & "\temp\" & sSourceAttachName, 0)
		If Err.Number <> 0 Then
			Err.Number = 0
		End If

		On Error GoTo ErrHandler

' Normal completion also falls through here, so an entry is pushed only when oErr already holds
' errors or Err is set.
ErrHandler:
		If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
			oErr.Description = Err.Description
			oErr.Number = Err.Number
			oErr.ClassName = CLASS_NAME
			oErr.MethodName = "Copy_Attachment"
			oErr.UserDesc = "Fail to copy attachment"
			oErr.Time = Now
			oErr.Push()
		End If
		oFso = Nothing
		oGlo = Nothing

	End Sub


	''' <summary>
	''' Downloads sFileName from the FTP server. Failures are reported only through oErr, never as a
	''' return value. The labels L1 to L4 each record one failure kind, and L5 is the shared exit.
	''' </summary>
	Private Sub Open_File(ByRef oParams As cParams, ByVal sFileName As String, ByVal ProjectID As Long, Optional ByVal sSaveTo As String = "")
		' Download a file from the ftp server

		On Error GoTo L0

		Dim hFtpSession As Long
		Dim hInet As Long
		Dim rc As Boolean
		Dim sRemoteFile As String
		Dim sFileLocation As String
		Dim oFso As New Scripting.FileSystemObject

		' A zero handle from InternetOpen or InternetConnect compares equal to Nothing, which is
		' how each failure is detected.
		hInet = InternetOpen("Open File", 0, Nothing, Nothing, 0)
		If hInet = Nothing Then
			GoTo L1
		End If

		hFtpSession = InternetConnect(hInet, oParams.gFtpSite, oParams.gFtpPort, oParams.gFtpUserName, oParams.gFtpPass, 1, 134217728, 0)
		If hFtpSession = Nothing Then
			GoTo L2
		End If

		' An empty sSaveTo means the default local location in the Temp folder under the same file
		' name.
		If sSaveTo = "" Then
			sFileLocation = oParams.gQpackPath & "\Temp\" & sFileName
		Else
			sFileLocation = sSaveTo
		End If

		' ProjectID -1 selects the FTP root directory; otherwise the file sits in a per-project
		' folder, e.g. gFtpDir "/att", ID 7 and "x" give "/att/PROJECT_7/x".
		If ProjectID = -1 Then
			sRemoteFile = oParams.gFtpDir & "/" & sFileName
		Else
			sRemoteFile = oParams.gFtpDir & "/PROJECT_" & ProjectID & "/" & sFileName
		End If

		' Passing False for fail-if-exists lets the download overwrite a local file of the same
		' name left by an earlier copy.
		rc = FtpGetFile(hFtpSession, sRemoteFile, sFileLocation, False, 0, 0, 0)
		If oErr.getNoOfErr > 0 Then
			GoTo L0
		End If

		' Both handles are closed before the local existence check, so L3 has nothing left to
		' close.
		If rc Then
			Call InternetCloseHandle(hFtpSession)
			Call InternetCloseHandle(hInet)
			If oFso.FileExists(sFileLocation) Then
				GoTo L5
			Else
				GoTo L3
			End If
		Else
			GoTo L4
		End If

L0:
		If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
			oErr.Description() = Err.Description & vbCrLf & "Error number: " & Err.Number & " Last DLL error:" & Err.LastDllError
			oErr.Number = Err.Number
			oErr.ClassName = CLASS_NAME
			oErr.MethodName = "Open_File"
			oErr.UserDesc = "Fail to open file attachement"
			oErr.Time = Now
			oErr.Push()
			GoTo L5
		End If
L1:
		Err.Description() = "The system encountered a network connection failure.  Please contact your system administrator."
		oErr.Description() = "The system encountered a network connection failure.  Please contact your system administrator."
		oErr.ClassName = CLASS_NAME
		oErr.MethodName = "Open_File"
		oErr.UserDesc = "Fail to get internet connection"
		oErr.Time = Now
		oErr.Push()
		GoTo L5
L2:
		' Only the internet handle exists at this point, so only it is closed.
		Call InternetCloseHandle(hInet)
		Err.Description() = "The system was not able to connect to your ftp site. Please check your connection settings. "
		oErr.Description() = "The system was not able to connect to your ftp site. Please check your connection settings. "
		oErr.ClassName = CLASS_NAME
		oErr.MethodName = "Open_File"
		' The password is masked so gFtpPass never appears in the logged message.
		oErr.UserDesc = "Fail to connect to FTP server: " & vbCrLf & _
				  "       FTP server: " & oParams.gFtpSite & vbCrLf & _
				  "       FTP port: " & oParams.gFtpPort & vbCrLf & _
				  "       FTP user: " & oParams.gFtpUserName & vbCrLf & _
				  "       FTP password: ********"
		oErr.Time = Now
		oErr.Push()
		GoTo L5
L3:
		oErr.ClassName = CLASS_NAME
		oErr.MethodName = "Open_File"
		' This path is reached when FtpGetFile reported success but no file is found at the local
		' path.
		oErr.UserDesc = "The FTP operation succeeded, but file couldn't be open from client dir: " & oParams.gQpackPath & "\Temp\" & sFileName
		oErr.Time = Now
		oErr.Push()
		GoTo L5
L4:
		' FtpGetFile returned False after a successful connection, so both handles are still open
		' and are closed here.
		Call InternetCloseHandle(hFtpSession)
		Call InternetCloseHandle(hInet)
		oErr.ClassName = CLASS_NAME
		oErr.MethodName = "Open_File"
		oErr.UserDesc = "Fail to get file form FTP server. Connection was OK, Check if file exist: " & vbCrLf & _
				 "       FTP server: " & oParams.gFtpSite & vbCrLf & _
				 "       FTP port: " & oParams.gFtpPort & vbCrLf & _
				 "       FTP user: " & oParams.gFtpUserName & vbCrLf & _
				 "       FTP password: ********" & vbCrLf & _
				 "       File: " & sRemoteFile
		oErr.Time = Now
		oErr.Push()
L5:
		oFso = Nothing
	End Sub

	''' <summary>
	''' Uploads the local file at sourceLocation as sFileName into the PROJECT_&lt;ProjectID&gt;
	''' folder. It has no root-folder case and reports only through oErr.
	''' </summary>
	Private Sub Add_Attach_To_FTP(ByRef oParams As cParams, ByVal sFileName As String, ByVal ProjectID As Long, ByVal sourceLocation As String)

		On Error GoTo L0
		Dim hFtpSession As Long
		Dim hInet As Long
		Dim sRemoteFile As String
		Dim sErr As String
		Dim oFso As New Scripting.FileSystemObject
		Dim oFile As Scripting.File
		Dim size As Long
		Dim lResErr As Long

		hInet = InternetOpen("Add Attachement", 0, Nothing, Nothing, 0)
		If hInet = Nothing Then
			GoTo L1
		End If

		hFtpSession = InternetConnect(hInet, oParams.gFtpSite, oParams.gFtpPort, oParams.gFtpUserName, oParams.gFtpPass, 1, 134217728, 0)
		If hFtpSession = Nothing Then
			GoTo L2
		End If

		sRemoteFile = oParams.gFtpDir & "/PROJECT_" & ProjectID & "/" & sFileName

		' On failure, the server's last response text and the local file size are gathered before
		' jumping to L3 so that both appear in the logged message.
		If FtpPutFile(hFtpSession, sourceLocation, sRemoteFile, 0, 0) = False Then
			sErr = Show_FTP_Err(lResErr)
			oFile = oFso.GetFile(sourceLocation)
			' The size is reported in thousands of bytes and stored as a Long, e.g. 2600 bytes
			' gives 3.
			size = oFile.Size / 1000
			GoTo L3
		End If
		Call InternetCloseHandle(hFtpSession)
		Call InternetCloseHandle(hInet)

		GoTo L4
L0:
		If oErr.getNoOfErr > 0 Or Err.Number <> 0 Then
			oErr.Description() = Err.Description & vbCrLf & "Error number: " & Err.Number & " Last DLL error:" & Err.LastDllError
			oErr.Number = Err.Number
			oErr.ClassName = CLASS_NAME
			oErr.MethodName = "Add_Attach_To_FTP"
			oErr.UserDesc = "Fail to add new attachment"
			oErr.Time = Now
			oErr.Push()
			GoTo L4
		End If
L1:
		Err.Description() = "The system encountered a network connection failure.  Please contact your system administrator."
		oErr.Description() = "The system encountered a network connection failure.  Please contact your system administrator."
		oErr.ClassName = CLASS_NAME
		oErr.MethodName = "Add_Attach_To_FTP"
		oErr.UserDesc = "Fail to get internet connection"
		oErr.Time = Now
		oErr.Push()
		GoTo L4
L2:
		Err.Description() = "The system was not able to connect to your ftp site. Please check your connection settings. "
		oErr.Description() = "The system was not able to connect to your ftp site. Please check your connection settings. "
		oErr.ClassName = CLASS_NAME
		oErr.MethodName = "Add_Attach_To_FTP"
		oErr.UserDesc = "Fail to connect to FTP server: " & vbCrLf & _
				  "       FTP server: " & oParams.gFtpSite & vbCrLf & _
				  "       FTP port: " & oParams.gFtpPort & vbCrLf & _
				  "       FTP user: " & oParams.gFtpUserName & vbCrLf & _
				  "       FTP password: ********"
		oErr.Time = Now
		oErr.Push()
		GoTo L4
L3:
		' sErr is appended to UserDesc below, so the FTP server's own response text is kept with
		' the error.
		oErr.Description = "Operation Failure. The system was not able to complete this action successfully. "
		oErr.ClassName = CLASS_NAME
		oErr.MethodName = "Add_Attach_To_FTP"
		oErr.UserDesc = "Fail to put file in FTP server. Connection was Ok: " & vbCrLf & _
		   "       FTP server: " & oParams.gFtpSite & vbCrLf & _
				   "       FTP port: " & oParams.gFtpPort & vbCrLf & _
				   "       FTP user: " & oParams.gFtpUserName & vbCrLf & _
				   "       FTP password: ********" & vbCrLf & _
				   "       File name: " & sourceLocation & vbCrLf & _
				   "       FTP location: " & sRemoteFile & vbCrLf & _
				   "       File size: " & size & "KB" & vbCrLf & sErr

		oErr.Time = Now
		oErr.Push()
' oFile is set only on the upload-failure path; on other paths it is still Nothing when it is
' cleared here.
L4:
		oFile = Nothing
		oFso = Nothing
	End Sub

	''' <summary>
	''' Returns the text of the last FTP server response and passes its error code back through
	''' lResErr.
	''' </summary>
	Private Function Show_FTP_Err(ByRef lResErr As Long) As String
		Dim dwBufferLength As Long
		Dim dwTempError As Long
		Dim strBuffer As String

		' The first call runs with an empty buffer so that the API fills in dwBufferLength; the
		' buffer is then sized from it and the second call fills the text.
		InternetGetLastResponseInfo(dwTempError, strBuffer, dwBufferLength)
		strBuffer = New String(vbNullChar, dwBufferLength)
		InternetGetLastResponseInfo(dwTempError, strBuffer, dwBufferLength)
		lResErr = dwTempError
		Return strBuffer

	End Function

End Class
