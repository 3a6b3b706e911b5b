' Runs from the repository's root against the database and NorthWeb that start.sh started.
Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Xml
Imports CProduct = NorthWeb.CProduct
Imports SimpleProductBrowser.localhost

Module Tests
    Const Site As String = "http://localhost:8080/NorthWeb/"
    ''' <summary>
    ''' Run adds to these counters after each test. Main turns them into the exit code, which is 0
    ''' only when no test failed.
    ''' </summary>
    Dim Passed, Failed As Integer

    Function Main() As Integer
        Run("GetProducts reads a ROOT of the seeded products", AddressOf GetProducts)
        Run("GetProducts gives Nothing when the database refuses", AddressOf GetProductsRefused)
        Run("ExecuteTemplate runs a template file", AddressOf ExecuteTemplate)
        Run("Products.aspx opens with both buttons", AddressOf PageOpens)
        Run("the local query shows the products", Sub() ProductsTable("btnLocalQuery", "Risultati Interrogazione Locale"))
        Run("the remote query shows the products", Sub() ProductsTable("btnRemoteQuery", "Risultati Interrogazione Remota"))
        Run("GetProductSituation gives the product", AddressOf Situation)
        Run("UpdateProduct changes UnitsOnOrder", AddressOf UpdateProduct)
        Run("Begin/EndGetProductSituation give the same answer", AddressOf SituationAsync)
        Run("an unknown ProductID gives no product", AddressOf UnknownProduct)
        Console.WriteLine("{0} passed, {1} failed", Passed, Failed)
        Return If(Failed = 0, 0, 1)
    End Function

    ''' <summary>
    ''' Any exception from a test, Assert's included, counts as one failure and is printed with its
    ''' stack trace. The run then goes on to the next test.
    ''' </summary>
    Sub Run(ByVal name As String, ByVal test As Action)
        Try
            test()
            Passed += 1
            Console.WriteLine("ok   " + name)
        Catch ex As Exception
            Failed += 1
            Console.WriteLine("FAIL " + name + ": " + ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Callers pass the XML or page they received as the message, so a failure shows what actually
    ''' came back.
    ''' </summary>
    Sub Assert(ByVal condition As Boolean, ByVal what As String)
        If Not condition Then Throw New Exception(what)
    End Sub

    Sub GetProducts()
        Dim result As XmlDocument = New CProduct().GetProducts()
        Assert(result.DocumentElement.Name = "ROOT", result.OuterXml)
        Assert(result.SelectSingleNode("ROOT/Products[@ProductID='2']/@ProductName").Value = "Chang", result.OuterXml)
        Assert(result.SelectNodes("ROOT/Products").Count >= 4, result.OuterXml)
    End Sub

    Sub GetProductsRefused()
        Dim config As String = Path.GetTempFileName()
        ' Copies this program's config to a temporary file with the database password changed.
        ' This works only if the config holds exactly "Password=northweb". Otherwise nothing is
        ' replaced, GetProducts succeeds and the test fails.
        File.WriteAllText(config, File.ReadAllText(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile).Replace("Password=northweb", "Password=wrong"))
        ' The new domain loads assemblies from the same folder but reads the altered config, so
        ' CProduct there gets a connection string the database refuses.
        Dim refused As AppDomain = AppDomain.CreateDomain("refused", Nothing, New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = config})
        ' DoCallBack runs GetProductsInDomain inside the other domain. Its Boolean answer comes
        ' back through SetData and GetData rather than a return value.
        refused.DoCallBack(AddressOf GetProductsInDomain)
        Assert(refused.GetData("Nothing"), "GetProducts gave a document")
    End Sub

    Sub GetProductsInDomain()
        AppDomain.CurrentDomain.SetData("Nothing", New CProduct().GetProducts() Is Nothing)
    End Sub

    Sub ExecuteTemplate()
        Dim result As New XmlDocument
        result.LoadXml(New CProduct().ExecuteTemplate("AllProducts"))
        Assert(result.SelectSingleNode("ROOT/Products[@ProductID='1']/@ProductName").Value = "Chai", result.OuterXml)
    End Sub

    Sub PageOpens()
        Dim page As String = New WebClient().DownloadString(Site + "Products.aspx")
        Assert(page.Contains("name=""btnLocalQuery""") AndAlso page.Contains("name=""btnRemoteQuery"""), page)
    End Sub

    ' Posts the page back, as a browser does, with its hidden fields and the button that was clicked.
    Sub ProductsTable(ByVal button As String, ByVal label As String)
        Dim client As New WebClient
        Dim form As New NameValueCollection
        ' The pattern expects the attributes in the order type, name, id, value. A hidden field
        ' written in another order is not copied, and the postback would lack it.
        For Each hidden As Match In Regex.Matches(client.DownloadString(Site + "Products.aspx"), "type=""hidden"" name=""(\w+)"" id=""\w+"" value=""([^""]*)""")
            form(hidden.Groups(1).Value) = hidden.Groups(2).Value
        Next
        ' The clicked button is identified by its name being present among the posted fields, so
        ' any value will do.
        form(button) = "x"
        ' UploadValues posts the fields as a form. The reply is decoded as UTF-8 so that "Pâté
        ' chinois" can match.
        Dim page As String = Text.Encoding.UTF8.GetString(client.UploadValues(Site + "Products.aspx", form))
        Assert(page.Contains(label) AndAlso page.Contains("<table") AndAlso page.Contains("<td>Chai</td>") AndAlso page.Contains("<td>Aniseed Syrup</td>") AndAlso page.Contains("<td>Pâté chinois</td>"), page)
    End Sub

    ''' <summary>
    ''' Each call gives a new proxy aimed at the running site instead of the URL the proxy was built
    ''' with.
    ''' </summary>
    Function Service() As WSProduct
        Return New WSProduct With {.Url = Site + "WSProduct.asmx"}
    End Function

    Sub Situation()
        Dim product As XmlElement = Service().GetProductSituation(3).SelectSingleNode("//Products")
        Assert(product.GetAttribute("ProductName") = "Aniseed Syrup" AndAlso product.GetAttribute("UnitsInStock") = "13", product.OuterXml)
    End Sub

    Sub UpdateProduct()
        Dim situation As XmlNode = Service().GetProductSituation(2)
        Dim unitsOnOrder As XmlNode = situation.SelectSingleNode("//Products/@UnitsOnOrder")
        ' Adds 5 to whatever is stored, for example "0" becomes "5". The check therefore holds on
        ' every run, though each run leaves product 2 changed in the database.
        Dim wanted As String = (CInt(unitsOnOrder.Value) + 5).ToString()
        unitsOnOrder.Value = wanted
        ' The whole situation node, with only UnitsOnOrder edited, is sent back. The next line
        ' reads it through a new proxy to prove the change was stored.
        Assert(Service().UpdateProduct(situation), "UpdateProduct gave False")
        Assert(Service().GetProductSituation(2).SelectSingleNode("//Products/@UnitsOnOrder").Value = wanted, "UnitsOnOrder not " + wanted)
    End Sub

    Sub SituationAsync()
        Dim proxy As WSProduct = Service()
        ' Uses no callback or state. EndGetProductSituation waits for the reply, so the result can
        ' be compared with the synchronous call's output.
        Dim answer As XmlNode = proxy.EndGetProductSituation(proxy.BeginGetProductSituation(1, Nothing, Nothing))
        Assert(answer.OuterXml = proxy.GetProductSituation(1).OuterXml, answer.OuterXml)
    End Sub

    Sub UnknownProduct()
        ' The seeded data is expected to have no product 999. The service still returns a node,
        ' just without any Products element in it.
        Dim answer As XmlNode = Service().GetProductSituation(999)
        Assert(answer.SelectSingleNode("//Products") Is Nothing, answer.OuterXml)
    End Sub
End Module
