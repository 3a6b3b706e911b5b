Imports System.Web.Services
Imports System.Xml
Imports System.Xml.Xsl


<WebService(Namespace:="http://tempuri.org/")> _
Public Class WSProduct
    Inherits System.Web.Services.WebService

#Region " Codice generato da Progettazione componenti "

    'Richiesto da Progettazione servizi Web XML
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        MyBase.New()

        'INIZIO - Progettazione componenti
        'Chiamata richiesta da Progettazione servizi Web XML
        InitializeComponent()
        'FINE - Progettazione componenti
    End Sub

    'Richiesto da Progettazione servizi Web XML
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        'CODEGEN: Richiesta da Progettazione servizi Web XML
        'Non cancellare: il codice seguente esegue il metodo Dispose
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

    <WebMethod()> Public Function GetProductSituation(ByVal ProductID As Integer) As XmlDocument
        Dim oProduct As CProduct = New CProduct
        Return oProduct.GetRemoteXMLDocument("GetSingleProduct.xml?ProductID=" + ProductID.ToString())
    End Function

    <WebMethod()> Public Function UpdateProduct(ByVal ProductInfo As XmlNode) As Boolean
        Dim oProduct As CProduct = New CProduct
        Dim ProductID As String = ProductInfo.SelectSingleNode("Products").Attributes.GetNamedItem("ProductID").Value
        Dim UnitOnOrder As String = ProductInfo.SelectSingleNode("Products").Attributes.GetNamedItem("UnitsOnOrder").Value
        oProduct.ExecuteRemoteTemplate("UpdateProductOrder.xml?ProductID=" + System.Web.HttpUtility.UrlEncode(ProductID) + _
        "&UnitsOnOrder=" + System.Web.HttpUtility.UrlEncode(UnitOnOrder))
        Return True
    End Function

End Class
