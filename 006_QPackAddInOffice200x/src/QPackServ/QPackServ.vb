Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace QPackServ

    ''' <summary>
    ''' Proxy of the QPackServ web service, with the web methods that the add-in calls. It starts
    ''' from the address in the add-in's settings.
    ''' </summary>
    <WebServiceBinding(Name:="QPackServSoap", [Namespace]:=QPackServ.ServiceNamespace)>
    Public Class QPackServ
        Inherits SoapHttpClientProtocol

        ''' <summary>
        ''' Serves as both the SOAPAction prefix and the XML namespace of each request and response,
        ''' so it has to equal the namespace that the service declares.
        ''' </summary>
        Friend Const ServiceNamespace As String = "http://zaltavel.com/"

        Public Sub New()
            ' Each new proxy starts from the saved address, and the toolbar's settings dialog may
            ' later change Url on the shared instance.
            Me.Url = My.Settings.QPackAddInOffice200x_WebReference1_QPackServ
        End Sub

        <SoapDocumentMethod(ServiceNamespace & "About", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace)>
        Public Function About() As String
            ' Invoke returns the response's values as an array, and element 0 of that array is the
            ' method's return value.
            Return CStr(Me.Invoke("About", New Object() {})(0))
        End Function

        <SoapDocumentMethod(ServiceNamespace & "GetTree", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace)>
        Public Function GetTree(ByVal userName As String, ByVal userPWD As String, ByVal verID As Long, ByVal ObjID As Long, ByVal iLevelDep As Long, ByVal Entety As Long) As Tree()
            ' The values are matched to the web method's parameters by position, so this array
            ' must keep the parameter order of the signature above.
            Return CType(Me.Invoke("GetTree", New Object() {userName, userPWD, verID, ObjID, iLevelDep, Entety})(0), Tree())
        End Function
    End Class

End Namespace
