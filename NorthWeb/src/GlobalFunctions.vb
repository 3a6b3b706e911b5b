Imports System.Configuration
imports System.Configuration.ConfigurationSettings

Public Class GlobalFunctions

    Public Shared Function SQLConnectionString() As String
        ' prepare return variable
        Dim ConnectionString As String = ""

        Try
            ' get application configuration file
            ConnectionString = ConfigurationSettings.AppSettings("SQLConnectionString")

        Catch ex As Exception
            ' do nothing
        End Try

        ' return the value
        Return ConnectionString
    End Function


    Public Shared Function IISConnectionURL() As String
        ' prepare return variable
        Dim URLConnection As String = ""

        Try
            ' get application configuration file
            URLConnection = ConfigurationSettings.AppSettings("IISConnectionURL")

        Catch ex As Exception
            ' do nothing
        End Try

        ' return the value
        Return URLConnection
    End Function

    Public Shared Function TemplateDirectory() As String
        ' prepare return variable
        Dim Directory As String = ""

        Try
            ' get application configuration file
            Directory = ConfigurationSettings.AppSettings("TemplateDirectory")

        Catch ex As Exception
            ' do nothing
        End Try

        ' return the value
        Return Directory
    End Function

End Class
