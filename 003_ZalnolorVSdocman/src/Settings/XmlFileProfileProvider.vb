Imports EnvDTE
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports System.Text


' This profile provider uses the XML file.

Namespace Settings

    ''' <summary>
    ''' This class implements the profile persistence to XML file.
    ''' </summary>
    Friend Class XmlFileProfileProvider
        Inherits ProjectSettings

        ' Name of the main configuration tag which contains all settings.
        Private Const MAIN_TAG As String = "appSettings"


        Sub New(ByVal configFile As String, ByVal enabledWarning As Boolean)
            MyBase.New(configFile, enabledWarning)
        End Sub


        ''' <summary>
        ''' Initial file content in case that the file does not exist.
        ''' </summary>
        Protected Overrides ReadOnly Property InitialConfigFileContents() As String
            Get
                ' Used when the file does not exist. The root element must be MAIN_TAG because
                ' GetProfileXpath always selects it.
                Dim sb As New StringBuilder
                sb.AppendLine("<?xml version=""1.0"" encoding=""utf-8""?>")
                sb.AppendLine("<!--   VSdocman config file.-->")
                ' Every profile name resolves to this one element, so all keys share it and must
                ' be unique across the file.
                sb.AppendLine("<" & MAIN_TAG & ">")
                sb.AppendLine("</" & MAIN_TAG & ">")

                Return sb.ToString()
            End Get
        End Property

        ''' <summary>
        ''' Returns XPath for given profile name.
        ''' </summary>
        Protected Overrides Function GetProfileXpath(ByVal profileName As String) As String
            ' The profile name is always constant (appSettings).
            Return "/" & MAIN_TAG
        End Function

    End Class

End Namespace
