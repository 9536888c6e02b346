' Client-side proxy for a remote SOAP service. Each server operation gets a blocking method plus a
' Begin/End pair for asynchronous use. Every call goes through the base SoapHttpClientProtocol,
' which serializes the arguments under the operation name and deserializes the reply. The three
' classes at the bottom are the SOAP-encoded message types: inputParams carries the settings, data
' carries string content for runWUBlast, and WSFile describes a result entry. runWUBlast returns a
' string under the element name jobid, and checkStatus, poll, getResults, getIds, polljob and test
' all take a jobid string parameter; doWUBlast instead sends bytes and gets bytes back.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace EBIWUBlast
    
    ''' <summary>
    ''' SoapInclude registers data and WSFile with the serializer, so arrays of these types can be
    ''' encoded and decoded in RPC-style messages; the binding name and namespace identify the
    ''' binding that these methods belong to.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="WSWUBlastSoapBinding", [Namespace]:="http://www.ebi.ac.uk/WSWUBlast"),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(data)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(WSFile))>  _
    Public Class WSWUBlastService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' Default endpoint, read by the base class on every call; callers can assign Url after
            ' construction to target another server.
            Me.Url = "http://www.ebi.ac.uk/cgi-bin/webservices/WSWUBlast"
        End Sub
        
        ''' <summary>
        ''' SoapRpcMethod makes this an RPC/encoded call: the action string goes into the SOAPAction
        ''' header, and the arguments are wrapped in an element named after the operation in the
        ''' request namespace. The Begin/End pair below passes the same operation name, so it reuses
        ''' this method's attribute mapping.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.ebi.ac.uk/WSWUBlast#runWUBlast", RequestNamespace:="http://www.ebi.ac.uk/WSWUBlast", ResponseNamespace:="http://www.ebi.ac.uk/WSWUBlast")>  _
        Public Function runWUBlast(ByVal params As inputParams, ByVal content() As data) As <System.Xml.Serialization.SoapElementAttribute("jobid")> String
            ' Invoke returns the return value first, followed by any out or ByRef values; there
            ' are none here, so only index 0 is read. A SOAP fault surfaces as a SoapException
            ' thrown from Invoke rather than as a return value.
            Dim results() As Object = Me.Invoke("runWUBlast", New Object() {params, content})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts the same request without blocking; callback runs when the reply arrives, and
        ''' asyncState comes back through the returned IAsyncResult.
        ''' </summary>
        Public Function BeginrunWUBlast(ByVal params As inputParams, ByVal content() As data, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("runWUBlast", New Object() {params, content}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Must receive the IAsyncResult from BeginrunWUBlast on this same instance; EndInvoke
        ''' blocks until the reply is in and rethrows any fault raised by the call.
        ''' </summary>
        Public Function EndrunWUBlast(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Takes a job identifier string and returns the server's status text as-is, with no
        ''' parsing on the client side.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.ebi.ac.uk/WSWUBlast#checkStatus", RequestNamespace:="http://www.ebi.ac.uk/WSWUBlast", ResponseNamespace:="http://www.ebi.ac.uk/WSWUBlast")>  _
        Public Function checkStatus(ByVal jobid As String) As <System.Xml.Serialization.SoapElementAttribute("status")> String
            Dim results() As Object = Me.Invoke("checkStatus", New Object() {jobid})
            Return CType(results(0),String)
        End Function
        
        Public Function BegincheckStatus(ByVal jobid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("checkStatus", New Object() {jobid}, callback, asyncState)
        End Function
        
        Public Function EndcheckStatus(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' The base64Binary data type means the reply arrives as base64 text, and the serializer
        ''' decodes it into the returned byte array, so callers get raw bytes and must apply their
        ''' own text decoding; type is passed through unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.ebi.ac.uk/WSWUBlast#poll", RequestNamespace:="http://www.ebi.ac.uk/WSWUBlast", ResponseNamespace:="http://www.ebi.ac.uk/WSWUBlast")>  _
        Public Function poll(ByVal jobid As String, ByVal type As String) As <System.Xml.Serialization.SoapElementAttribute("output", DataType:="base64Binary")> Byte()
            Dim results() As Object = Me.Invoke("poll", New Object() {jobid, type})
            Return CType(results(0),Byte())
        End Function
        
        Public Function Beginpoll(ByVal jobid As String, ByVal type As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("poll", New Object() {jobid, type}, callback, asyncState)
        End Function
        
        Public Function Endpoll(ByVal asyncResult As System.IAsyncResult) As Byte()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Returns an array of WSFile entries, each holding only a type and an extension string,
        ''' decoded using the SoapInclude registration on the class.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.ebi.ac.uk/WSWUBlast#getResults", RequestNamespace:="http://www.ebi.ac.uk/WSWUBlast", ResponseNamespace:="http://www.ebi.ac.uk/WSWUBlast")>  _
        Public Function getResults(ByVal jobid As String) As <System.Xml.Serialization.SoapElementAttribute("results")> WSFile()
            Dim results() As Object = Me.Invoke("getResults", New Object() {jobid})
            Return CType(results(0),WSFile())
        End Function
        
        Public Function BegingetResults(ByVal jobid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getResults", New Object() {jobid}, callback, asyncState)
        End Function
        
        Public Function EndgetResults(ByVal asyncResult As System.IAsyncResult) As WSFile()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),WSFile())
        End Function
        
        ''' <summary>
        ''' Same request shape and base64 decoding as poll, but bound to a separate server
        ''' operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.ebi.ac.uk/WSWUBlast#test", RequestNamespace:="http://www.ebi.ac.uk/WSWUBlast", ResponseNamespace:="http://www.ebi.ac.uk/WSWUBlast")>  _
        Public Function test(ByVal jobid As String, ByVal type As String) As <System.Xml.Serialization.SoapElementAttribute("output", DataType:="base64Binary")> Byte()
            Dim results() As Object = Me.Invoke("test", New Object() {jobid, type})
            Return CType(results(0),Byte())
        End Function
        
        Public Function Begintest(ByVal jobid As String, ByVal type As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("test", New Object() {jobid, type}, callback, asyncState)
        End Function
        
        Public Function Endtest(ByVal asyncResult As System.IAsyncResult) As Byte()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Same request shape as getResults, but the reply element result is decoded as an array of
        ''' strings.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.ebi.ac.uk/WSWUBlast#getIds", RequestNamespace:="http://www.ebi.ac.uk/WSWUBlast", ResponseNamespace:="http://www.ebi.ac.uk/WSWUBlast")>  _
        Public Function getIds(ByVal jobid As String) As <System.Xml.Serialization.SoapElementAttribute("result")> String()
            Dim results() As Object = Me.Invoke("getIds", New Object() {jobid})
            Return CType(results(0),String())
        End Function
        
        Public Function BegingetIds(ByVal jobid As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getIds", New Object() {jobid}, callback, asyncState)
        End Function
        
        Public Function EndgetIds(ByVal asyncResult As System.IAsyncResult) As String()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String())
        End Function
        
        ''' <summary>
        ''' Unlike poll, the second argument goes out under the name outformat and the reply element
        ''' is named result; both differences matter because RPC encoding matches elements by name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.ebi.ac.uk/WSWUBlast#polljob", RequestNamespace:="http://www.ebi.ac.uk/WSWUBlast", ResponseNamespace:="http://www.ebi.ac.uk/WSWUBlast")>  _
        Public Function polljob(ByVal jobid As String, ByVal outformat As String) As <System.Xml.Serialization.SoapElementAttribute("result", DataType:="base64Binary")> Byte()
            Dim results() As Object = Me.Invoke("polljob", New Object() {jobid, outformat})
            Return CType(results(0),Byte())
        End Function
        
        Public Function Beginpolljob(ByVal jobid As String, ByVal outformat As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("polljob", New Object() {jobid, outformat}, callback, asyncState)
        End Function
        
        Public Function Endpolljob(ByVal asyncResult As System.IAsyncResult) As Byte()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' The only operation that sends binary input: content is base64-encoded on the way out and
        ''' the result is base64-decoded on the way back, so both sides are byte arrays rather than
        ''' data records.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://www.ebi.ac.uk/WSWUBlast#doWUBlast", RequestNamespace:="http://www.ebi.ac.uk/WSWUBlast", ResponseNamespace:="http://www.ebi.ac.uk/WSWUBlast")>  _
        Public Function doWUBlast(ByVal params As inputParams, <System.Xml.Serialization.SoapElementAttribute(DataType:="base64Binary")> ByVal content() As Byte) As <System.Xml.Serialization.SoapElementAttribute("result", DataType:="base64Binary")> Byte()
            Dim results() As Object = Me.Invoke("doWUBlast", New Object() {params, content})
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' content carries no base64 attribute here, but serialization still follows doWUBlast's
        ''' parameter mapping because the operation name is the same.
        ''' </summary>
        Public Function BegindoWUBlast(ByVal params As inputParams, ByVal content() As Byte, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("doWUBlast", New Object() {params, content}, callback, asyncState)
        End Function
        
        Public Function EnddoWUBlast(ByVal asyncResult As System.IAsyncResult) As Byte()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Byte())
        End Function
    End Class
    
    ''' <summary>
    ''' Public fields are serialized as SOAP-encoded child elements named after the fields, so
    ''' renaming a field changes the wire format.
    ''' </summary>
    <System.Xml.Serialization.SoapTypeAttribute("inputParams", "http://www.ebi.ac.uk/WSWUBlast")>  _
    Public Class inputParams
        Public program As String
        Public database As String
        Public matrix As String
        ''' <summary>
        ''' Value-type fields such as exp, echofilter, numal, scores, topcombon and async are always
        ''' written; if left unset they go out as 0 or False rather than being omitted.
        ''' </summary>
        Public exp As Single
        Public echofilter As Boolean
        Public filter As String
        Public numal As Integer
        Public scores As Integer
        Public sensitivity As String
        Public sort As String
        Public stats As String
        Public strand As String
        Public outformat As String
        Public topcombon As Integer
        ''' <summary>
        ''' The brackets escape the identifier because Async is a Visual Basic keyword; the element
        ''' name on the wire stays async.
        ''' </summary>
        Public [async] As Boolean
        Public email As String
    End Class
    
    ''' <summary>
    ''' Describes one result entry by a type and an extension; it carries no content field of its
    ''' own.
    ''' </summary>
    <System.Xml.Serialization.SoapTypeAttribute("WSFile", "http://www.ebi.ac.uk/WSWUBlast")>  _
    Public Class WSFile
        Public type As String
        Public ext As String
    End Class
    
    ''' <summary>
    ''' Element type of runWUBlast's content array; its payload travels as a string, whereas
    ''' doWUBlast sends bytes.
    ''' </summary>
    <System.Xml.Serialization.SoapTypeAttribute("data", "http://www.ebi.ac.uk/WSWUBlast")>  _
    Public Class data
        Public type As String
        Public content As String
    End Class
End Namespace
