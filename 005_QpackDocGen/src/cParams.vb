''' <summary>
''' Holds the database name, user, password, server, login URL and the four project version parts as
''' public fields, along with a shared ADO connection, a combo recordset and error and log objects;
''' it is registered for COM under this ProgId, and Class_Terminate_Renamed releases those objects.
''' </summary>
<System.Runtime.InteropServices.ProgId("cParams_NET.cParams")> _
Friend Class cParams
    Public gDb_name As String
    Public gDb_user As String
    Public gDb_pwd As String
    Public gServer_name As String
    Public gLoginUrl As String
    Public oErr As New InfraStructure.cErr
    Public conn As New ADODB.Connection
    Public gRsFillCombo As New ADODB.Recordset
    Public gLogManager As New InfraStructure.cLogManager
    Public gProject_ver_release As String
    Public gProject_ver_build As String
    Public gProject_ver_Major As String
    Public gProject_ver_minor As String

    Enum TraceType
        TraceStart
        TraceEnd
    End Enum

    Private Sub Class_Terminate_Renamed()
        oErr = Nothing
        conn = Nothing
        gRsFillCombo = Nothing
        gLogManager = Nothing
    End Sub
End Class
