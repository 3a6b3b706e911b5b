' Reads product data from SQL Server as XML, either locally through the SQLXML managed classes or
' remotely by fetching a template over HTTP. GetProducts runs an inline FOR XML query into a
' memory stream and wraps the rows in a document. ExecuteTemplate runs a template file from the
' configured directory. ExecuteRemoteTemplate returns the raw text from the IIS endpoint, and
' GetRemoteXMLDocument parses that text into a document.
Imports Microsoft.Data.SqlXml
Imports System.Xml.Xsl
Imports System.Xml
Imports System.IO
Imports System.Net

Public Class CProduct
    Public Function GetProducts() As XmlDocument
        Dim SqlxmlCMD As SqlXmlCommand

        ' Initializations
        Dim Output As XmlDocument = New XmlDocument
        Dim MemDS As MemoryStream = New MemoryStream
        Dim MmStrmRd As StreamReader = New StreamReader(MemDS)

        MemDS.Position = 0

        ' Call server-side template from our method
        SqlxmlCMD = New SqlXmlCommand(GlobalFunctions.SQLConnectionString)
        SqlxmlCMD.CommandText = "SELECT * FROM Products FOR XML AUTO"

        Try
            SqlxmlCMD.ExecuteToStream(MemDS)
            ' FOR XML AUTO yields one element per row with no single root, so the rows are placed
            ' inside a ROOT element to form a well-formed document.
            Dim root As XmlNode = Output.CreateElement("ROOT")
            Output.AppendChild(root)
            ' After ExecuteToStream the position sits at the end of the written data, so it is
            ' rewound before the reader can see the output.
            MemDS.Position = 0
            root.InnerXml = MmStrmRd.ReadToEnd()
            Return Output
        Catch ex As SqlXmlException
            ' A query failure yields Nothing instead of an exception, so callers must check the
            ' result.
            Return Nothing
        End Try

    End Function

    Public Function ExecuteTemplate(ByVal TemplateName As String) As String
        Dim sqlXCmd As SqlXmlCommand

        ' Initializations
        Dim xDoc As XmlDataDocument = New XmlDataDocument

        ' Call server-side template from our method
        sqlXCmd = New SqlXmlCommand(GlobalFunctions.SQLConnectionString)
        sqlXCmd.CommandType = SqlXmlCommandType.TemplateFile
        ' ".xml" is appended here, so TemplateName is given without an extension.
        sqlXCmd.CommandText = Path.Combine(GlobalFunctions.TemplateDirectory, TemplateName + ".xml")
        Dim Sqlstrm As Stream = sqlXCmd.ExecuteStream()
        Dim sReader As StreamReader = New StreamReader(Sqlstrm)
        Return sReader.ReadToEnd()

    End Function

    Public Function ExecuteRemoteTemplate(ByVal TemplateName As String) As String
        Dim Request As WebRequest
        Dim HttpResp As WebResponse
        Dim ResponseReader As StreamReader
        Dim ResponseStream As Stream
        Dim Result As String

        ' Call remote template from our method
        Dim TemplateUrl As String = GlobalFunctions.IISConnectionURL + "/Template/" + TemplateName
        Request = WebRequest.Create(TemplateUrl)
        ' The request authenticates with the identity the current process runs under.
        Request.Credentials = CredentialCache.DefaultCredentials

        HttpResp = Request.GetResponse()

        ResponseStream = HttpResp.GetResponseStream()
        ResponseReader = New StreamReader(ResponseStream, System.Text.Encoding.UTF8)

        Result = ResponseReader.ReadToEnd()
        ResponseStream.Close()

        Return Result
    End Function

    Public Function GetRemoteXMLDocument(ByVal TemplateName As String) As XmlDocument
        Dim sres As String = ExecuteRemoteTemplate(TemplateName)
        Dim Result As XmlDocument = New XmlDocument
        ' LoadXml throws if the response text is not a single well-formed XML document.
        Result.LoadXml(sres)
        Return Result
    End Function

End Class
