' Reads a product's situation from NorthWeb's WSProduct.asmx, orders ten more units of it, and
' reads it again. Argument: the service's URL, else the proxy's default.
Imports System.Xml
Imports SimpleProductBrowser.localhost

Module Example
    Sub Main(ByVal args() As String)
        Dim service As New WSProduct
        If args.Length > 0 Then service.Url = args(0)

        Dim situation As XmlNode = service.GetProductSituation(1)
        Console.WriteLine("Before: " + situation.OuterXml)
        Dim product As XmlElement = situation.SelectSingleNode("//Products")
        product.SetAttribute("UnitsOnOrder", (CInt(product.GetAttribute("UnitsOnOrder")) + 10).ToString())
        Console.WriteLine("UpdateProduct: " & service.UpdateProduct(situation))

        Dim pending As IAsyncResult = service.BeginGetProductSituation(1, Nothing, Nothing)
        Console.WriteLine("After: " + service.EndGetProductSituation(pending).OuterXml)
    End Sub
End Module
