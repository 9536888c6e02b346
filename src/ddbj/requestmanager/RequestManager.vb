' Client proxy for one remote operation, getAsyncResult, offered as a blocking call and as a
' Begin/End pair. All three go through SoapHttpClientProtocol, which serializes the request
' identifier and returns the reply as a single string.
Namespace ddbj.requestmanager
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="RequestManager", [Namespace]:="http://www.themindelectric.com/wsdl/RequestManager/"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RequestManager
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' Default endpoint, read on every call; assign Url after construction to use another
            ' server.
            Me.Url = "http://xml.nig.ac.jp/xddbj/RequestManager"
        End Sub
        
        ''' <summary>
        ''' The SOAPAction here is the bare operation name, and the request and response namespaces
        ''' differ from the binding namespace declared on the class.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("getAsyncResult", RequestNamespace:="http://tempuri.org/RequestManager", ResponseNamespace:="http://tempuri.org/RequestManager")>  _
        Public Function getAsyncResult(ByVal requestID As String) As <System.Xml.Serialization.SoapElementAttribute("Result")> String
            Dim results() As Object = Me.Invoke("getAsyncResult", New Object() {requestID})
            Return CType(results(0),String)
        End Function
        
        Public Function BegingetAsyncResult(ByVal requestID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getAsyncResult", New Object() {requestID}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Pass only the IAsyncResult from BegingetAsyncResult; this blocks until the reply arrives
        ''' and rethrows any fault.
        ''' </summary>
        Public Function EndgetAsyncResult(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
    End Class
    
End Namespace
