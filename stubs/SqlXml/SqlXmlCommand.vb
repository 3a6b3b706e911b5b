' Stand-in for the SQLXML library's command: runs SQL "... FOR XML AUTO" and template files on
' MariaDB through MySqlConnector, writing each row as an element named after its table.
Imports System.Data.Common
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports MySqlConnector

Public Enum SqlXmlCommandType
    Sql = 0
    TemplateFile = 5
End Enum

Public Class SqlXmlException
    Inherits Exception

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class

Public Class SqlXmlCommand
    Private Const SqlNs As String = "urn:schemas-microsoft-com:xml-sql"
    Private ConnectionString As String

    Public CommandText As String
    Public CommandType As SqlXmlCommandType = SqlXmlCommandType.Sql
    ' Template parameters by name; each overrides the template's sql:param default.
    Public ReadOnly Params As New Specialized.NameValueCollection

    Public Sub New(ByVal connectionString As String)
        ' An OLE DB connection string names its provider, which MySqlConnector does not take.
        Dim builder As New DbConnectionStringBuilder
        builder.ConnectionString = connectionString
        builder.Remove("Provider")
        Me.ConnectionString = builder.ConnectionString
    End Sub

    Public Sub ExecuteToStream(ByVal output As Stream)
        Dim bytes() As Byte = Encoding.UTF8.GetBytes(ExecuteXml())
        output.Write(bytes, 0, bytes.Length)
    End Sub

    Public Function ExecuteStream() As Stream
        Dim output As New MemoryStream
        ExecuteToStream(output)
        output.Position = 0
        Return output
    End Function

    Private Function ExecuteXml() As String
        ' Any command type other than TemplateFile runs CommandText as plain SQL here, while the
        ' real SqlXmlCommand treats types such as XPath differently.
        If CommandType <> SqlXmlCommandType.TemplateFile Then Return Query(CommandText, New Dictionary(Of String, String))

        Dim template As New XmlDocument
        template.Load(CommandText)
        Dim ns As New XmlNamespaceManager(template.NameTable)
        ns.AddNamespace("sql", SqlNs)
        Dim values As New Dictionary(Of String, String)
        For Each param As XmlElement In template.SelectNodes("//sql:header/sql:param", ns)
            values(param.GetAttribute("name")) = If(Params(param.GetAttribute("name")), param.InnerText)
        Next
        For Each header As XmlNode In template.SelectNodes("//sql:header", ns).Cast(Of XmlNode).ToList()
            header.ParentNode.RemoveChild(header)
        Next
        For Each node As XmlNode In template.SelectNodes("//sql:query", ns).Cast(Of XmlNode).ToList()
            Dim rows As XmlDocumentFragment = template.CreateDocumentFragment()
            rows.InnerXml = Query(node.InnerText, values)
            node.ParentNode.ReplaceChild(rows, node)
        Next
        Return template.DocumentElement.OuterXml
    End Function

    ' Runs one statement with the given values as parameters; a SELECT gives one element per row.
    Private Function Query(ByVal sql As String, ByVal values As Dictionary(Of String, String)) As String
        ' Only the first table after FROM names every row's element, so a join's rows come out
        ' flat, unlike SQL Server's FOR XML AUTO, which nests one element per table. A statement
        ' without FOR XML AUTO still runs, but it adds no XML.
        Dim forXml As Match = Regex.Match(sql, "\s+FOR\s+XML\s+AUTO\b.*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Dim table As String = Regex.Match(sql, "\bFROM\s+\[?(\w+)", RegexOptions.IgnoreCase).Groups(1).Value
        Dim result As New StringBuilder
        Try
            Using connection As New MySqlConnection(ConnectionString)
                connection.Open()
                Dim command As New MySqlCommand(If(forXml.Success, sql.Substring(0, forXml.Index), sql), connection)
                For Each name As String In values.Keys
                    command.Parameters.AddWithValue("@" + name, values(name))
                Next
                Using reader As MySqlDataReader = command.ExecuteReader()
                    Using writer As XmlWriter = XmlWriter.Create(result, New XmlWriterSettings With {.ConformanceLevel = ConformanceLevel.Fragment})
                        While forXml.Success AndAlso reader.Read()
                            writer.WriteStartElement(table)
                            For i As Integer = 0 To reader.FieldCount - 1
                                If Not reader.IsDBNull(i) Then writer.WriteAttributeString(reader.GetName(i), Convert.ToString(reader.GetValue(i), Globalization.CultureInfo.InvariantCulture))
                            Next
                            writer.WriteEndElement()
                        End While
                    End Using
                End Using
            End Using
        Catch ex As DbException
            Throw New SqlXmlException(ex.Message, ex)
        End Try
        Return result.ToString()
    End Function
End Class
