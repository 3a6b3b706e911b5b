' Stand-in for the XML-over-HTTP template service: run from NorthWeb's folder, it reads Web.config and
' answers GET <IISConnectionURL>/Template/<name>?<params> by running that file of TemplateDirectory
' through the SQLXML stand-in, with the query-string values as the template's parameters.
Imports System.IO
Imports System.Net
Imports System.Xml
Imports Microsoft.Data.SqlXml

Module TemplateServer
    Sub Main()
        Dim config As New XmlDocument
        config.Load("Web.config")
        Dim setting As Func(Of String, String) = Function(key) config.SelectSingleNode("//appSettings/add[@key='" + key + "']/@value").Value
        Dim connectionString As String = setting("SQLConnectionString")
        Dim templateDirectory As String = setting("TemplateDirectory")
        Dim listener As New HttpListener
        listener.Prefixes.Add(setting("IISConnectionURL") + "/Template/")
        listener.Start()
        While True
            Dim context As HttpListenerContext = listener.GetContext()
            Dim command As New SqlXmlCommand(connectionString)
            command.CommandType = SqlXmlCommandType.TemplateFile
            command.CommandText = Path.Combine(templateDirectory, Path.GetFileName(context.Request.Url.AbsolutePath))
            command.Params.Add(context.Request.QueryString)
            Try
                Dim result As Stream = command.ExecuteStream()
                context.Response.ContentType = "text/xml"
                result.CopyTo(context.Response.OutputStream)
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
                context.Response.StatusCode = 500
            End Try
            context.Response.Close()
        End While
    End Sub
End Module
