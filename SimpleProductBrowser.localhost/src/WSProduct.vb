' Wraps two SOAP operations of a product web service as a client proxy. One fetches a product's
' stock situation as an XML node, and the other posts product data as an XML node and returns a
' Boolean. Each operation has a blocking form and a Begin/End pair. The IAsyncResult from a Begin
' call must go to the matching End call to get the result. All calls target the Url set in the
' constructor unless callers reassign it first.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


<System.Web.Services.WebServiceBindingAttribute(Name:="WSProductSoap", [Namespace]:="http://tempuri.org/"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class WSProduct
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    Public Sub New()
        MyBase.New
        ' Default endpoint for every call made on this instance.
        Me.Url = "http://localhost/NorthWeb/WSProduct.asmx"
    End Sub
    
    ''' <summary>
    ''' The SOAPAction and namespaces must match the service's, and the Wrapped style sends
    ''' ProductID inside a GetProductSituation element.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProductSituation", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetProductSituation(ByVal ProductID As Integer) As System.Xml.XmlNode
        ' Invoke serializes the argument array by position, so its order must match the web
        ' method's parameters, and the response's return value comes back as element 0.
        Dim results() As Object = Me.Invoke("GetProductSituation", New Object() {ProductID})
        Return CType(results(0),System.Xml.XmlNode)
    End Function
    
    Public Function BeginGetProductSituation(ByVal ProductID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetProductSituation", New Object() {ProductID}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' EndInvoke blocks until the response arrives and throws any SOAP fault raised during the
    ''' call.
    ''' </summary>
    Public Function EndGetProductSituation(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),System.Xml.XmlNode)
    End Function
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateProduct", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UpdateProduct(ByVal ProductInfo As System.Xml.XmlNode) As Boolean
        Dim results() As Object = Me.Invoke("UpdateProduct", New Object() {ProductInfo})
        Return CType(results(0),Boolean)
    End Function
    
    Public Function BeginUpdateProduct(ByVal ProductInfo As System.Xml.XmlNode, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("UpdateProduct", New Object() {ProductInfo}, callback, asyncState)
    End Function
    
    ''' <summary>
    ''' Needs the IAsyncResult from BeginUpdateProduct, because the result is converted to
    ''' Boolean rather than to an XML node.
    ''' </summary>
    Public Function EndUpdateProduct(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
End Class
