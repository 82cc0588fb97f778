' Client proxy for the FormManager SOAP web service. It sends form, PDF and prefill data and asks
' for the host name. The constructor fixes the endpoint URL, and every later call goes to it. Each
' operation packs its arguments into an object array and hands it to the SoapHttpClientProtocol
' base, which serializes it, posts it and returns the reply. Every upload operation also has a
' Begin/End pair for asynchronous use; GetHostname has only the synchronous form.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' The binding name and namespace must match those the service declares, or its requests will not
''' be recognized. DebuggerStepThrough makes the debugger step over these members.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="FormManagerSoap", [Namespace]:="http://vendor.example/webservices/")>  _
Public Class FormManager
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    Public Sub New(ByVal hostname As String, ByVal port As String)
        MyBase.New
        Me.Url = "http://" + hostname + ":" + port + "/MOD/FormManager.asmx"
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://vendor.example/webservices/UploadForm", RequestNamespace:="http://vendor.example/webservices/", ResponseNamespace:="http://vendor.example/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UploadForm(ByVal formId As String, ByVal mft64 As String, ByVal doPad As Boolean) As String
        ' Invoke finds the method by the name given, then reads its SOAP attribute and parameter
        ' list, so the name must match and the array must follow the parameter order. The return
        ' value comes back as results(0).
        Dim results() As Object = Me.Invoke("UploadForm", New Object() {formId, mft64, doPad})
        Return CType(results(0),String)
    End Function
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://vendor.example/webservices/GetHostname", RequestNamespace:="http://vendor.example/webservices/", ResponseNamespace:="http://vendor.example/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetHostname() As String
        ' New Object(-1) {} is a zero-length array, because the operation takes no arguments.
        Dim results() As Object = Me.Invoke("GetHostname", New Object(-1) {})
        Return CType(results(0),String)
    End Function
    
    Public Function BeginUploadForm(ByVal formId As String, ByVal mft64 As String, ByVal doPad As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The "UploadForm" name makes BeginInvoke use the attributes of the synchronous UploadForm
        ' method. The IAsyncResult returned must be passed to EndUploadForm to get the reply.
        Return Me.BeginInvoke("UploadForm", New Object() {formId, mft64, doPad}, callback, asyncState)
    End Function
    
    Public Function EndUploadForm(ByVal asyncResult As System.IAsyncResult) As String
        ' EndInvoke waits for the call to finish if it has not yet. It also raises any error or
        ' SOAP fault from the call here.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://vendor.example/webservices/UploadFormAndPDF", RequestNamespace:="http://vendor.example/webservices/", ResponseNamespace:="http://vendor.example/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UploadFormAndPDF(ByVal formId As String, ByVal pdf64 As String, ByVal mft64 As String) As String
        ' Arguments go in the order formId, pdf64, mft64, which differs from the order in
        ' UploadForm.
        Dim results() As Object = Me.Invoke("UploadFormAndPDF", New Object() {formId, pdf64, mft64})
        Return CType(results(0),String)
    End Function
    
    Public Function BeginUploadFormAndPDF(ByVal formId As String, ByVal pdf64 As String, ByVal mft64 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UploadFormAndPDF", New Object() {formId, pdf64, mft64}, callback, asyncState)
    End Function
    
    Public Function EndUploadFormAndPDF(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://vendor.example/webservices/UploadPrefill", RequestNamespace:="http://vendor.example/webservices/", ResponseNamespace:="http://vendor.example/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Sub UploadPrefill(ByVal formId As String, ByVal formInstanceId As String, ByVal xfdf64 As String)
        ' The operation returns nothing, so the result array is discarded, but a SOAP fault still
        ' surfaces as an exception from Invoke.
        Me.Invoke("UploadPrefill", New Object() {formId, formInstanceId, xfdf64})
    End Sub
    
    Public Function BeginUploadPrefill(ByVal formId As String, ByVal formInstanceId As String, ByVal xfdf64 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UploadPrefill", New Object() {formId, formInstanceId, xfdf64}, callback, asyncState)
    End Function
    
    Public Sub EndUploadPrefill(ByVal asyncResult As System.IAsyncResult)
        ' The call has no result, but EndInvoke is still needed to finish the call and to surface
        ' any fault.
        Me.EndInvoke(asyncResult)
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://vendor.example/webservices/UploadPrefillAndPrint", RequestNamespace:="http://vendor.example/webservices/", ResponseNamespace:="http://vendor.example/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Sub UploadPrefillAndPrint(ByVal formId As String, ByVal formInstanceId As String, ByVal destinationPrinter As String, ByVal xfdf64 As String)
        ' destinationPrinter sits third, between formInstanceId and xfdf64, matching the parameter
        ' order above.
        Me.Invoke("UploadPrefillAndPrint", New Object() {formId, formInstanceId, destinationPrinter, xfdf64})
    End Sub
    
    Public Function BeginUploadPrefillAndPrint(ByVal formId As String, ByVal formInstanceId As String, ByVal destinationPrinter As String, ByVal xfdf64 As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UploadPrefillAndPrint", New Object() {formId, formInstanceId, destinationPrinter, xfdf64}, callback, asyncState)
    End Function
    
    Public Sub EndUploadPrefillAndPrint(ByVal asyncResult As System.IAsyncResult)
        ' As with EndUploadPrefill, this completes the call and raises any fault, even though no
        ' value comes back.
        Me.EndInvoke(asyncResult)
    End Sub
    
End Class
