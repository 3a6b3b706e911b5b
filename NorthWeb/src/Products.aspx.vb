' Web page that shows product data through an Xml control, with one button for a local SQLXML
' query and another for a remote template fetched over HTTP. Both handlers load the returned XML
' into the control, apply the same XSLT stylesheet and set a label naming the source.
Imports System.Xml

Public Class Products
      Inherits System.Web.UI.Page

#Region " Codice generato da Progettazione Web Form "

    'Chiamata richiesta da Progettazione Web Form.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents btnLocalQuery As System.Web.UI.WebControls.Button
    Protected WithEvents btnRemoteQuery As System.Web.UI.WebControls.Button
    Protected WithEvents lblResults As System.Web.UI.WebControls.Label
    Protected WithEvents XmlControl As System.Web.UI.WebControls.Xml

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Il metodo richiesto da Progettazione Web Form utilizza il metodo Page_Init per inizializzare la pagina.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introdurre qui il codice utente per inizializzare la pagina
    End Sub

    Private Sub btnLocalQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLocalQuery.Click
        Dim oProduct As CProduct = New CProduct
        Dim Result As XmlDocument = oProduct.GetProducts()

        ' GetProducts returns Nothing when the query fails, so a message is shown and the Xml
        ' control is left unchanged.
        If Result Is Nothing Then
            lblResults.Text = "Errore nell'interrogazione locale"
            Exit Sub
        End If
        XmlControl.DocumentContent = Result.OuterXml
        XmlControl.TransformSource = "Xslt/Products.xslt"
        lblResults.Text = "Risultati Interrogazione Locale (SQLXML.net)"
    End Sub

    Private Sub btnRemoteQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoteQuery.Click
        Dim oProduct As CProduct = New CProduct

        ' The name includes its ".xml" extension because ExecuteRemoteTemplate appends nothing to
        ' it. The returned text is used as-is, without parsing.
        XmlControl.DocumentContent = oProduct.ExecuteRemoteTemplate("AllProducts.xml")
        XmlControl.TransformSource = "Xslt/Products.xslt"
        lblResults.Text = "Risultati Interrogazione Remota (SQL support for IIS)"
    End Sub
End Class
