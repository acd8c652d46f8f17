' Keeps a Visual Studio project's or solution's settings in an XML file beside it, acting as a
' settings provider on top of ProfileProviderBase. Each named profile is an appSettings element
' under the configuration root; the default profile is the one without a profile attribute. A
' profile holds add elements with CDATA values, either directly or inside SettingsGroup elements,
' and metadata such as activeProfile sit beside them as direct root children. Reads run
' GetPropertyValues, GetPropertyValue, the one-profile cache in Item (filled by getStoredProfile),
' then DeserializePropertyValue. Writes run SetPropertyValue, which updates both that cache and
' the shared XmlDocument, before saveConfigDoc writes the file. The constructors must set
' ConfigFilePath, which loads the document, before any of this works.
Imports System.Drawing
Imports System.Xml
Imports System.Configuration
Imports System.Collections.Generic
Imports EnvDTE
Imports EnvDTE80
Imports System.IO


Namespace Settings
    Friend Class VsdocConfigProvider
        Inherits ProfileProviderBase


        ''' <summary>
        ''' Profile name that maps to the appSettings element with no profile attribute;
        ''' removeProfileNode refuses to delete it and DeleteProfile falls back to it.
        ''' </summary>
        Protected Const DefaultProfileName As String = "default"

        ''' <summary>
        ''' Set by the constructors; together with m_showedWarning it gates showWarning.
        ''' </summary>
        Private ReadOnly m_enabledWarning As Boolean = False
        ''' <summary>
        ''' The whole file lives in this document: every read queries it and every write changes it
        ''' in memory until saveConfigDoc writes it. With XmlResolver set to Nothing, loading
        ''' resolves no external resources such as DTDs.
        ''' </summary>
        Private xmlDoc As New XmlDocument() With {.XmlResolver = Nothing}
        Private m_config As String

        ''' <summary>
        ''' Holds the one profile last parsed; its initially empty name forces the first Item access
        ''' to parse the document.
        ''' </summary>
        Private m_cachedProfile As New ProfileProperties()
        Private m_dte As DTE
        Private m_showedWarning As Boolean = False

        ''' <summary>
        ''' Loaded into memory only when neither the config file nor its .vbdoc sibling exists, and
        ''' it reaches disk only with the first save. Its activeProfile element is what
        ''' ReadMetadata("activeProfile") returns for a fresh file.
        ''' </summary>
        Protected Overridable ReadOnly Property InitialConfigFileContents() As String
            Get
                Dim sb As New System.Text.StringBuilder()
                sb.AppendLine("<?xml version=""1.0"" encoding=""utf-8""?>")
                sb.AppendLine("<configuration>")
                sb.AppendLine("  <!--   VSdocman config file for current project/solution.-->")
                sb.AppendLine("  <activeProfile>default</activeProfile>")
                sb.AppendLine("  <appSettings>")
                sb.AppendLine("  </appSettings>")
                sb.AppendLine("</configuration>")

                Return sb.ToString()
            End Get
        End Property

        ''' <summary>
        ''' Same path as ConfigFilePath, used by DeleteStorage.
        ''' </summary>
        Private ReadOnly Property StoragePath() As String
            Get
                Return ConfigFilePath
            End Get
        End Property

        Protected Property ConfigFilePath() As String
            Get
                Return m_config
            End Get
            Set(ByVal value As String)

                ' The document is replaced only when loading succeeds. A missing file or malformed
                ' XML is swallowed and leaves the previous contents (an empty document on first
                ' use), which InitializeConfigFile then fills in.
                m_config = value
                Try
                    xmlDoc.Load(value)
                Catch
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Returns the cached profile when the names match; otherwise it parses the requested
        ''' profile from xmlDoc and makes that the cache. Only one profile is cached, so alternating
        ''' between names reparses each time. SetPropertyValue and RemovePropertyValue change this
        ''' cache together with the document, so later reads agree without reparsing.
        ''' </summary>
        Protected Default ReadOnly Property Item(ByVal profileName As String) As ProfileProperties
            Get
                If String.IsNullOrEmpty(m_cachedProfile.ProfileName) OrElse (Not m_cachedProfile.ProfileName.Equals(profileName)) Then

                    m_cachedProfile = getStoredProfile(profileName)
                    m_cachedProfile.ProfileName = profileName
                End If

                Return m_cachedProfile
            End Get
        End Property

        Private ReadOnly Property CurrentDte() As DTE
            Get
                Return m_dte
            End Get
        End Property


        ''' <summary>
        ''' Constructor with specified config file path.
        ''' </summary>
        ''' <param name="configFile">Config file path.</param>
        ''' <param name="enabledWarning">Enable settings warning.</param>
        Public Sub New(ByVal configFile As String, ByVal enabledWarning As Boolean)

            ' Any failure, such as a Nothing path reaching InitializeConfigFile, is swallowed, so
            ' the instance is still created.
            Try
                Me.m_enabledWarning = enabledWarning
                Me.ConfigFilePath = configFile

                Me.InitializeConfigFile()
            Catch
            End Try

        End Sub

        ''' <summary>
        ''' Constructor - configFile is created for specified project.
        ''' </summary>
        ''' <param name="project">Project.</param>
        ''' <param name="configFile">Config file path.</param>
        ''' <param name="enabledWarning">Enable settings warning.</param>
        Public Sub New(ByVal project As Project, ByVal configFile As String, ByVal enabledWarning As Boolean)

            Try
                ' Keeping the DTE lets saveConfigDoc check the file out of source control and lets
                ' showWarning hand it to the dialog. The path-only constructor leaves it Nothing,
                ' which skips the checkout.
                Me.m_dte = project.DTE
                Me.m_enabledWarning = enabledWarning
                Me.ConfigFilePath = configFile

                Me.InitializeConfigFile()
            Catch

            End Try

        End Sub

        Public Sub New(ByVal project As Project, ByVal enabledWarning As Boolean)
            ' getConfigFilePath returns Nothing when no path can be built. The instance then has
            ' no document, and later saves fail; WriteMetadata then returns False.
            Me.New(project, getConfigFilePath(project), enabledWarning)
        End Sub

        ''' <summary>
        ''' Constructor - configFile is created for specified solution.
        ''' </summary>
        ''' <param name="solution">Solution.</param>
        ''' <param name="configFile">Config file path.</param>
        ''' <param name="enabledWarning">Enable settings warning.</param>
        Public Sub New(ByVal solution As EnvDTE.Solution, ByVal configFile As String, ByVal enabledWarning As Boolean)

            Try
                Me.m_dte = solution.DTE
                Me.m_enabledWarning = enabledWarning
                Me.ConfigFilePath = configFile

                Me.InitializeConfigFile()
            Catch

            End Try

        End Sub

        Public Sub New(ByVal solution As EnvDTE.Solution, ByVal enabledWarning As Boolean)
            Me.New(solution, getConfigFilePath(solution), enabledWarning)
        End Sub


        ''' <summary>
        ''' For a normal project the extension is replaced. For "C:\src\App.vbproj", InStrRev gives
        ''' the position of the last dot and Left keeps everything up to and including it, giving
        ''' "C:\src\App.vsdoc"; a name with no dot just gets ".vsdoc" appended. For a solution
        ''' folder the file goes in the solution's directory, named after the folder. Any exception
        ''' yields Nothing.
        ''' </summary>
        Private Shared Function getConfigFilePath(ByVal project As Project) As String
            Dim filePath As String
            Dim index As Integer

            Try
                filePath = project.FullName

                If (Not DteProjectHelper.IsSolutionFolder(project)) Then
                    If filePath Is Nothing OrElse filePath.Length = 0 Then
                        Return Nothing
                    End If

                    index = InStrRev(filePath, ".")

                    If index = 0 Then
                        Return filePath + ".vsdoc"
                    Else
                        Return Left(filePath, index) + "vsdoc"
                    End If

                Else


                    Try
                        Dim projectName As String = DteProjectHelper.GetFolderName(filePath)

                        filePath = System.IO.Path.GetDirectoryName(DteProjectHelper.GetSolutionPath(project.DTE.Solution))
                        ' Path.GetDirectoryName returns the directory without a trailing
                        ' separator, so one is added before the folder name.
                        If (Not filePath.EndsWith("\")) Then
                            filePath += "\"
                        End If

                        Return filePath + projectName + ".vsdoc"

                    Catch
                        Return Nothing
                    End Try

                End If


            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Appends ".vsdoc" to the full path that GetSolutionPath returns. A closed solution, an
        ''' empty path or any exception yields Nothing.
        ''' </summary>
        Private Shared Function getConfigFilePath(ByVal solution As EnvDTE.Solution) As String
            Try
                If (Not solution.IsOpen Or String.IsNullOrEmpty(DteProjectHelper.GetSolutionPath(solution))) Then
                    Return Nothing
                End If

                Return DteProjectHelper.GetSolutionPath(solution) & ".vsdoc"
            Catch
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Runs after the ConfigFilePath setter has loaded any existing file, so an existing file
        ''' needs no work here. A path that is empty or only the extension is skipped and the
        ''' document stays empty. A Nothing path throws on Length and is swallowed.
        ''' </summary>
        Protected Overridable Sub InitializeConfigFile()
            Try
                If Me.ConfigFilePath = ".vsdoc" OrElse Me.ConfigFilePath.Length = 0 Then
                    Exit Sub
                End If

                'OK, let's create config file.
                If Not File.Exists(Me.ConfigFilePath) Then
                    Dim oldConfigFile As String = Me.ConfigFilePath
                    ' For example, "C:\src\App.vsdoc" becomes "C:\src\App.vbdoc". If the copied
                    ' file exists it is copied into place and loaded; otherwise the template is
                    ' loaded in memory only.
                    If oldConfigFile.EndsWith(".vsdoc") Then
                        oldConfigFile = oldConfigFile.Substring(0, oldConfigFile.Length - ".vsdoc".Length)
                        oldConfigFile &= ".vbdoc"
                    End If

                    If Not File.Exists(oldConfigFile) Then
                        xmlDoc.LoadXml(Me.InitialConfigFileContents)
                    Else
                        Try
                            'Create the new config file from the old one.
                            File.Copy(oldConfigFile, Me.ConfigFilePath)
                        Catch

                        End Try
                        ' If the copy failed, this load throws and the outer Catch swallows it,
                        ' leaving the document as the setter left it.
                        xmlDoc.Load(Me.ConfigFilePath)
                    End If
                    Exit Sub
                End If

            Catch

            End Try

        End Sub

        Protected Overridable Function GetProfileXpath(ByVal profileName As String) As String
            If profileName = DefaultProfileName Then
                Return "/configuration/appSettings[not(@profile)]"
            End If

            Return "/configuration/appSettings[@profile=""" & profileName & """]"
        End Function

        ''' <summary>
        ''' The list always starts with the default name, then holds each profile attribute in
        ''' document order; a name repeated in the file appears twice. If a query fails, the list
        ''' holds what was gathered before the failure.
        ''' </summary>
        Private Function getAvailableProfiles() As LineList
            Dim list As New LineList()
            Try
                list.Add(DefaultProfileName)
                Dim nodes As XmlNodeList
                nodes = xmlDoc.SelectNodes("/configuration/appSettings[@profile]")

                For i As Integer = 0 To nodes.Count - 1
                    Dim name As String = nodes(i).Attributes.GetNamedItem("profile").Value

                    If name IsNot Nothing Then
                        list.Add(name)
                    End If
                Next

            Catch
            End Try
            Return list
        End Function

        ''' <summary>
        ''' Deletes the profile's appSettings element and saves at once; a save failure is
        ''' swallowed.
        ''' </summary>
        Private Sub removeProfileNode(ByVal profileName As String)
            'Prevents of storing name of default profile.
            If profileName = DefaultProfileName Then
                Return
            End If

            Try
                Dim element As XmlElement = CType(xmlDoc.DocumentElement.SelectSingleNode(GetProfileXpath(profileName)), XmlElement)
                If (element IsNot Nothing) Then
                    element.ParentNode.RemoveChild(element)
                End If
                'Save the doc.
                saveConfigDoc(xmlDoc, ConfigFilePath)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' The // step reaches add elements inside SettingsGroup children as well as direct ones,
        ''' so one pass fills every group of the profile.
        ''' </summary>
        Private Function getStoredProfile(ByVal profileName As String) As ProfileProperties

            Dim profileProps As New ProfileProperties()

            Try


                Dim nodes As XmlNodeList
                nodes = xmlDoc.SelectNodes(GetProfileXpath(profileName) & "//add")

                For i As Integer = 0 To nodes.Count - 1

                    Dim propertyName, propertyValue, groupName As String

                    Dim node As XmlNode = nodes(i)
                    'Get the value as XML
                    propertyValue = node.InnerXml()
                    'Property value is stored as XML.
                    If propertyValue.Length <> 0 Then
                        'Prevents from white characters, but is not usable in cases, where the
                        'setting has more than one child node.
                        If (node.ChildNodes.Count = 1 AndAlso node.FirstChild.NodeType = XmlNodeType.CDATA) Then
                            propertyValue = node.FirstChild.InnerText()
                            propertyValue = propertyValue.Replace("vsdocman_escaped_]_]_>", "]]>")
                        End If
                    Else

                        'Property value is stored as XML attribute.
                        Dim attValue As XmlNode = node.Attributes.GetNamedItem("value")
                        If (Not attValue Is Nothing) Then
                            propertyValue = node.Attributes.GetNamedItem("value").Value
                        End If
                    End If

                    propertyName = node.Attributes.GetNamedItem("key").Value

                    If (Not propertyName Is Nothing) And (Not propertyValue Is Nothing) Then

                        ' Removes as many leading characters as the prefix that setConfigProperty
                        ' adds, so the prefix plus "Title" becomes "Title". The stored key is
                        ' assumed to carry that prefix.
                        propertyName = propertyName.Substring("VBdocman_".Length)

                        groupName = ""
                        ' Only an add whose direct parent is a SettingsGroup gets that group's
                        ' name attribute as its group; every other add lands in group "".
                        If node.ParentNode.Name = "SettingsGroup" Then
                            Dim attribute As XmlNode = node.ParentNode.Attributes.GetNamedItem("name")

                            If (Not attribute Is Nothing) Then
                                groupName = attribute.Value
                            End If
                        End If

                        profileProps.SetProperty(propertyName, groupName, propertyValue)

                    End If
                Next

            Catch
            End Try

            ' Returned even after an exception, holding whatever was parsed before it.
            Return profileProps


        End Function

        ''' <summary>
        ''' Looks up the profile's appSettings and searches it. For a profile that isn't in the
        ''' document the other overload receives Nothing and throws, which removeConfigProperty's
        ''' Catch absorbs.
        ''' </summary>
        Private Function selectAddNode(ByVal key As String, ByVal settingsGroup As String, ByVal profileName As String) As XmlElement
            Return selectAddNode(xmlDoc.DocumentElement.SelectSingleNode(GetProfileXpath(profileName)), key, settingsGroup)
        End Function

        ''' <summary>
        ''' Searches direct children only. With a group name it first finds the SettingsGroup whose
        ''' name matches and then scans that group's add children, so an add with the same key
        ''' outside the group is not matched. Returns Nothing when the group or the key is absent.
        ''' </summary>
        Private Function selectAddNode(ByVal xmlNode As XmlNode, ByVal key As String, ByVal settingsGroup As String) As XmlElement

            Dim children As XmlNodeList = xmlNode.ChildNodes

            If Not String.IsNullOrEmpty(settingsGroup) Then
                Dim groupNode As XmlNode = Nothing

                For Each node As XmlNode In children
                    If node.Name <> "SettingsGroup" Then
                        Continue For
                    End If
                    Dim attrib As XmlNode = node.Attributes.GetNamedItem("name")

                    If (Not attrib Is Nothing) AndAlso (attrib.Value = settingsGroup) Then
                        groupNode = node
                        Exit For
                    End If
                Next

                If groupNode Is Nothing Then
                    Return Nothing
                End If

                children = groupNode.ChildNodes
            End If


            For Each node As XmlNode In children
                If node.Name <> "add" Then
                    Continue For
                End If

                If node.Attributes.GetNamedItem("key").Value = key Then
                    'Node found.
                    Return CType(node, XmlElement)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' When the DTE is known and the file is under source control but not checked out, it is
        ''' checked out first so that the write can proceed.
        ''' </summary>
        Private Sub saveConfigDoc(ByVal xmlDocument As XmlDocument, ByVal path As String)

            Try

                'Getting source control checkout.
                If Not CurrentDte Is Nothing AndAlso CurrentDte.SourceControl.IsItemUnderSCC(path) AndAlso Not CurrentDte.SourceControl.IsItemCheckedOut(path) Then
                    CurrentDte.SourceControl.CheckOutItem(path)
                End If

                ' Any exception, from the checkout or the save, is passed on to the caller.
                xmlDocument.Save(path)

            Catch
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' Changes only the in-memory document; SetPropertyValues saves once after all properties.
        ''' Every error is swallowed, including the wrapped one thrown below, so the value is simply
        ''' not written.
        ''' </summary>
        Private Sub setConfigProperty(ByVal key As String, ByVal propValue As String, ByVal settingsGroup As String, ByVal profileName As String)

            Try
                ' For example, "a]]>b" becomes "<![CDATA[a", then the placeholder, then "b]]>".
                ' Left unreplaced, the inner "]]>" would close the CDATA section early.
                ' getStoredProfile reverses the replacement.
                propValue = propValue.Replace("]]>", "vsdocman_escaped_]_]_>")
                propValue = "<![CDATA[" & propValue & "]]>"

                Dim xmlElement As XmlElement = Nothing
                'When cannot find settingsGroup node, then insert the new 'add' node to 'appSetting' node.
                Dim parentNode As XmlNode = xmlDoc.DocumentElement.SelectSingleNode(GetProfileXpath(profileName))

                ' The prefix is added here and stripped by length in getStoredProfile, so the two
                ' must stay in step.
                key = "VBdocman_" & key

                If Not parentNode Is Nothing Then
                    xmlElement = selectAddNode(parentNode, key, settingsGroup)
                End If

                ' A key not yet stored gets a new add element under its group inside the profile's
                ' appSettings, and either of those is created when missing. An existing add is
                ' rewritten in place.
                If xmlElement Is Nothing Then
                    xmlElement = xmlDoc.CreateElement("add")
                    xmlElement.SetAttribute("key", key)

                    xmlElement.InnerXml = propValue
                    Try
                        If parentNode Is Nothing Then
                            parentNode = insertProfileXml(profileName)
                        End If

                        Dim groupNode As XmlNode = insertSettingsGroup(settingsGroup, parentNode)
                        groupNode.AppendChild(xmlElement)

                    Catch ex As Exception
                        Throw New Exception("Could not set value", ex)
                    End Try

                Else
                    Dim valueAtt As XmlNode = xmlElement.Attributes.GetNamedItem("value")

                    ' Dropping the value attribute leaves the CDATA content as the only stored
                    ' form, which is also the form getStoredProfile checks first.
                    If Not valueAtt Is Nothing Then
                        xmlElement.Attributes.Remove(CType(valueAtt, XmlAttribute))
                    End If

                    xmlElement.InnerXml = propValue
                End If

            Catch
                'Write nothing when an error occurs.
            End Try

        End Sub

        Private Function insertProfileXml(ByVal profileName As String) As XmlNode

            'Getting xml node to put settings.
            Dim xmlInsertPoint As XmlNode = xmlDoc.DocumentElement.SelectSingleNode("/configuration")
            Dim appSettings As XmlElement = xmlDoc.CreateElement("appSettings")

            If profileName = DefaultProfileName Then
            Else
                appSettings.SetAttribute("profile", profileName)
            End If
            xmlInsertPoint.AppendChild(appSettings)

            Return appSettings
        End Function

        ''' <summary>
        ''' An empty or Nothing group means the add goes straight into appSettings. Otherwise the
        ''' first SettingsGroup with a matching name is reused, or a new one is appended.
        ''' </summary>
        Private Function insertSettingsGroup(ByVal settingsGroup As String, ByVal appSettingsNode As XmlNode) As XmlNode
            If String.IsNullOrEmpty(settingsGroup) Then
                Return appSettingsNode
            End If

            For Each node As XmlNode In appSettingsNode.ChildNodes
                If node.Name <> "SettingsGroup" Then
                    Continue For
                End If

                Dim attrib As XmlNode = node.Attributes.GetNamedItem("name")
                If Not attrib Is Nothing AndAlso attrib.Value = settingsGroup Then
                    Return node
                End If
            Next

            'Let's create new settingsGroup node.
            Dim groupNode As XmlElement = xmlDoc.CreateElement("SettingsGroup")
            groupNode.SetAttribute("name", settingsGroup)

            appSettingsNode.AppendChild(groupNode)
            Return groupNode
        End Function

        ''' <summary>
        ''' Removes the element from memory only; nothing here saves. A missing profile, group or
        ''' key leaves the document unchanged.
        ''' </summary>
        Private Sub removeConfigProperty(ByVal key As String, ByVal settingsGroup As String, ByVal profileName As String)
            Try
                key = "VBdocman_" & key
                Dim delNode As XmlElement = selectAddNode(key, settingsGroup, profileName)

                If Not delNode Is Nothing Then
                    delNode.ParentNode.RemoveChild(delNode)
                End If
            Catch
                'Write nothing when an error occurs.
            End Try
        End Sub

        Private Sub showWarning(ByVal strconfig As String)
            Try
                ' Shows the dialog at most once per instance, only when warnings were enabled at
                ' construction, and not while HelpSettings.ForceRebuild is set. The flag is set
                ' before ShowDialog, so a dialog that fails is not retried.
                If Not HelpSettings.ForceRebuild AndAlso (Not m_showedWarning And m_enabledWarning) Then
                    m_showedWarning = True


                    Dim form As New Gui.SettingsWarning(Me.CurrentDte, strconfig)
                    form.ShowDialog()
                End If

            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Returns the result of resetting activeProfile to the default, so it is True only when
        ''' that save succeeded. Removing the profile node saves separately, earlier.
        ''' </summary>
        Public Overrides Function DeleteProfile(ByVal profileName As String) As Boolean
            Try
                removeProfileNode(profileName)
                Return Me.WriteMetadata("activeProfile", DefaultProfileName)
            Catch
            End Try
        End Function

        Public Overrides Function GetAllProfileNames() As System.Collections.Generic.IEnumerable(Of String)
            Return getAvailableProfiles()
        End Function

        ''' <summary>
        ''' Metadata are direct children of the root. EncodeName makes any name a valid element name
        ''' (a space becomes _x0020_), the same way WriteMetadata names them. A missing element or
        ''' an error gives Nothing and records a message.
        ''' </summary>
        Public Overloads Overrides Function ReadMetadata(ByVal metadataName As String) As String

            Try
                Dim nodeName As String = System.Xml.XmlConvert.EncodeName(metadataName)
                Dim node As XmlNode = Me.xmlDoc.DocumentElement.SelectSingleNode("/configuration/" & nodeName)

                If node Is Nothing Then
                    Dim msg As String = "Could not find the metadata '" & metadataName & "'."
                    Me.SetErrorMessage(msg)
                    Return Nothing
                End If

                Return node.InnerText
            Catch ex As Exception
                Me.SetErrorMessage(ex.ToString())
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Returns True only after the file is saved. A missing element is created even when value
        ''' is Nothing, with empty text. An existing element is removed when value is Nothing, and
        ''' otherwise its text is replaced.
        ''' </summary>
        Public Overloads Overrides Function WriteMetadata(ByVal metadataName As String, ByVal value As String) As Boolean

            Dim result As Boolean = False
            Try
                Dim nodeName As String = System.Xml.XmlConvert.EncodeName(metadataName)
                Dim node As XmlElement = DirectCast(Me.xmlDoc.DocumentElement.SelectSingleNode("/configuration/" & nodeName), XmlElement)

                If node Is Nothing Then
                    node = Me.xmlDoc.CreateElement(nodeName)
                    node.InnerText = value

                    Dim configNode As XmlNode = Me.xmlDoc.DocumentElement.SelectSingleNode("/configuration")
                    Try
                        configNode.AppendChild(node)
                    Catch ex As Exception
                        Dim msg As String = "Could not save the metadata '" & metadataName & "'."
                        Me.SetErrorMessage(msg & vbCrLf & ex.ToString())
                        Throw New Exception("Could not save the metadata '" & metadataName & "'.", ex)
                    End Try
                Else
                    If (value Is Nothing) Then
                        node.ParentNode.RemoveChild(node)
                    Else
                        node.InnerText = value
                    End If
                End If

                saveConfigDoc(xmlDoc, ConfigFilePath)

                result = True

            Catch ex As UnauthorizedAccessException
                Me.showWarning(ConfigFilePath)
                Me.SetErrorMessage(ex.ToString())
            Catch ex As Exception
                Me.SetErrorMessage(ex.ToString())
            End Try

            Return result

        End Function

#Region "OVERRIDES"

        ''' <summary>
        ''' The context may name a profile and a group; without them the default profile and group
        ''' "" are used. Each property is read on its own.
        ''' </summary>
        Public Overrides Function GetPropertyValues(ByVal context As SettingsContext, ByVal collection As SettingsPropertyCollection) As SettingsPropertyValueCollection
            Dim values As New SettingsPropertyValueCollection()
            Dim profileName As String = DefaultProfileName

            If context.Contains("profileName") Then
                profileName = context("profileName").ToString()
            End If

            Dim settingsGroup As String = ""
            If context.Contains("SettingsGroup") Then
                settingsGroup = context("SettingsGroup").ToString()
            End If

            For Each prop As SettingsProperty In collection
                values.Add(GetPropertyValue(prop, settingsGroup, profileName))
            Next
            Return values
        End Function

        ''' <summary>
        ''' Every value goes into the cache and the document first, then the file is saved once. A
        ''' denied save shows the warning; any other save error is dropped without a message.
        ''' </summary>
        Public Overrides Sub SetPropertyValues(ByVal context As SettingsContext, ByVal collection As SettingsPropertyValueCollection)
            Dim profileName As String = DefaultProfileName

            If context.Contains("profileName") Then
                profileName = context("profileName").ToString()
            End If

            Dim settingsGroup As String = ""
            If context.Contains("SettingsGroup") Then
                settingsGroup = context("SettingsGroup").ToString()
            End If


            For Each propVal As SettingsPropertyValue In collection
                SetPropertyValue(propVal, settingsGroup, profileName)
            Next

            Try
                saveConfigDoc(xmlDoc, ConfigFilePath)

            Catch ex As UnauthorizedAccessException
                showWarning(ConfigFilePath)

            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Returns True also when no file existed. The in-memory document and the cache are left
        ''' untouched.
        ''' </summary>
        Public Overrides Function DeleteStorage() As Boolean
            Try
                If File.Exists(Me.StoragePath) Then
                    File.Delete(Me.StoragePath)
                End If
                Return True
            Catch
                Return False
            End Try
        End Function

#End Region

        ''' <summary>
        ''' Gets an Instance of <see cref="T:System.Configuration.SettingsPropertyValue"></see> for the specified property
        ''' </summary>
        ''' <param name="prop">The property to look up.</param>
        ''' <returns>An instance of <see cref="T:System.Configuration.SettingsPropertyValue"></see></returns>
        Protected Overridable Function GetPropertyValue(ByVal prop As SettingsProperty, ByVal settingsGroup As String, ByVal profileName As String) As SettingsPropertyValue
            ' A property whose type derives from Profile is read as a whole nested profile. An
            ' instance is created, non-public constructors allowed, its SettingsGroup context is
            ' set to the property name, and Read fills it from the same profile, so its values
            ' come from the SettingsGroup of that name. Other properties come from the cache and
            ' are deserialized only when found.
            Dim propVal As New SettingsPropertyValue(prop)

            Try

                'Try to deserialize our property
                If prop.PropertyType.IsSubclassOf(GetType(Profile)) Then
                    Dim settingsProfile As Profile = DirectCast(Activator.CreateInstance(prop.PropertyType, True), Profile)
                    If settingsProfile Is Nothing Then
                        Exit Try
                    End If

                    settingsProfile.Context("SettingsGroup") = prop.Name
                    Read(settingsProfile, profileName, True)
                    propVal.PropertyValue = settingsProfile
                Else

                    Dim sv As Object = Me.GetSerializedPropertyValue(prop.Name, settingsGroup, profileName)

                    If Not sv Is Nothing Then
                        Me.DeserializePropertyValue(propVal, sv)
                    End If


                End If
            Catch

            End Try


            'We always get a deserialized value
            propVal.IsDirty = False


            Return propVal
        End Function

        ''' <summary>
        ''' Gets the serialized value for the specified property based on the profile name.
        ''' </summary>
        ''' <param name="propName"></param>
        ''' <param name="profileName"></param>
        ''' <returns></returns>
        Protected Overridable Function GetSerializedPropertyValue(ByVal propName As String, ByVal settingsGroup As String, ByVal profileName As String) As Object
            ' Goes through Item, so repeated reads of one profile reuse the parsed cache.
            Return Me(profileName).GetProperty(propName, settingsGroup)
        End Function

        ''' <summary>
        ''' Profile-typed values are written by Write with their group set to the property name,
        ''' mirroring GetPropertyValue. Plain values are turned into text and stored in both the
        ''' cache and the document.
        ''' </summary>
        Protected Overridable Sub SetPropertyValue(ByVal propValue As SettingsPropertyValue, ByVal settingsGroup As String, ByVal profileName As String)


            If propValue.Property.PropertyType.IsSubclassOf(GetType(Profile)) Then
                Dim settingsProfile As Profile = TryCast(propValue.PropertyValue, Profile)
                If settingsProfile IsNot Nothing Then
                    settingsProfile.Context("SettingsGroup") = propValue.Name
                    Write(settingsProfile)
                End If
            Else
                Dim serValue As String = CStr(Me.SerializePropertyValue(propValue))

                Me(profileName).SetProperty(propValue.Name, settingsGroup, serValue)

                setConfigProperty(propValue.Name, serValue, settingsGroup, profileName)

            End If

        End Sub

        ''' <summary>
        ''' Deletes from the cache and the in-memory document; the file changes only with a later
        ''' save.
        ''' </summary>
        Protected Overridable Sub RemovePropertyValue(ByVal propertyName As String, ByVal settingsGroup As String, ByVal profileName As String)

            Me(profileName).DeleteProperty(propertyName, settingsGroup)

            removeConfigProperty(propertyName, settingsGroup, profileName)


        End Sub

        ''' <summary>
        ''' Serialize the <see cref="T:System.Configuration.SettingsPropertyValue"></see> into a storage friendly string
        ''' </summary>
        ''' <param name="propValue">An <see cref="T:System.Configuration.SettingsPropertyValue"></see> to serialize.</param>
        ''' <returns>A storage friendly string.</returns>
        Protected Overridable Function SerializePropertyValue(ByVal propValue As SettingsPropertyValue) As Object
            ' Booleans are stored as "-1" or "0", tested on the runtime value before the declared
            ' type is looked at. Enums are stored as their Integer value; for example, the third
            ' member with default numbering gives "2".
            If TypeOf propValue.PropertyValue Is Boolean Then
                If CBool(propValue.PropertyValue) Then
                    Return "-1"
                Else
                    Return "0"
                End If

            End If

            If propValue.Property.PropertyType.IsEnum Then
                Dim number As Integer = CInt(propValue.PropertyValue)

                Return number.ToString()
            End If
            If propValue.Property.PropertyType Is GetType(Color) Then
                Return SerializeColor(DirectCast(propValue.PropertyValue, Color))
            End If

            ' A property declared as IEnumerable(Of String) is copied into a List(Of String) and
            ' serialized again under a property of that concrete type, so the XML serializer gets
            ' a type it can handle. A value that isn't an IEnumerable(Of String) yields Nothing.
            If (propValue.Property.PropertyType Is GetType(IEnumerable(Of String))) AndAlso _
               (propValue.Property.SerializeAs = SettingsSerializeAs.Xml) Then

                Dim strings As IEnumerable(Of String)
                strings = TryCast(propValue.PropertyValue, IEnumerable(Of String))

                If strings Is Nothing Then
                    Return Nothing
                End If

                Dim list As New List(Of String)(strings)
                Dim newProp As New SettingsProperty(propValue.Property)
                newProp.PropertyType = GetType(List(Of String))
                Dim newValue As New SettingsPropertyValue(newProp)
                newValue.PropertyValue = list
                Return SerializePropertyValue(newValue)
            End If


            Select Case propValue.Property.SerializeAs
                Case SettingsSerializeAs.Xml
                    If propValue.SerializedValue Is Nothing Then
                        Return ""
                    End If

                    ' The utf-16 XML declaration is dropped because the text is embedded inside
                    ' the config document; DeserializePropertyValue adds it back before
                    ' deserializing.
                    Return propValue.SerializedValue.ToString().Replace("<?xml version=""1.0"" encoding=""utf-16""?>", "")
                Case Else
                    Return CStr(propValue.SerializedValue)
            End Select

        End Function

        ''' <summary>
        ''' Deserialize the serialized value into an appropriate type for the underlying <see cref="T:System.Configuration.SettingsPropertyValue"></see>
        ''' </summary>
        ''' <param name="propValue">The <see cref="T:System.Configuration.SettingsPropertyValue"></see> to set the serialized value into</param>
        ''' <param name="serializedValue">A serialized value.</param>
        Protected Overridable Sub DeserializePropertyValue(ByVal propValue As SettingsPropertyValue, ByVal serializedValue As Object)
            ' Any text other than "0" reads as True, so "-1", "1" and "" all give True.
            If Type.GetTypeCode(propValue.Property.PropertyType) = TypeCode.Boolean Then
                If CStr(serializedValue) = "0" Then
                    propValue.PropertyValue = False
                Else
                    propValue.PropertyValue = True
                End If

            ElseIf propValue.Property.PropertyType.IsEnum Then
                'This property is an enumeration value.
                propValue.PropertyValue = System.Enum.ToObject(propValue.Property.PropertyType, CInt(serializedValue))

            ElseIf propValue.Property.PropertyType Is GetType(Color) Then
                propValue.PropertyValue = DeserializeColor(CStr(serializedValue))

            ElseIf Type.GetTypeCode(propValue.Property.PropertyType) = TypeCode.Int32 Then
                propValue.PropertyValue = CInt(serializedValue)

            ElseIf Type.GetTypeCode(propValue.Property.PropertyType) = TypeCode.String Then
                'This property is a plain string property
                propValue.PropertyValue = CStr(serializedValue)

            Else
                ' Mirrors the serialize side: the value is deserialized as a List(Of String),
                ' which is assignable to the IEnumerable(Of String) property.
                If (propValue.Property.PropertyType Is GetType(IEnumerable(Of String))) AndAlso _
                   (propValue.Property.SerializeAs = SettingsSerializeAs.Xml) Then

                    Dim pr As New SettingsProperty(propValue.Property)
                    pr.PropertyType = GetType(List(Of String))
                    Dim propVal As New SettingsPropertyValue(pr)
                    Me.DeserializePropertyValue(propVal, serializedValue)

                    propValue.PropertyValue = propVal.PropertyValue
                    Return
                End If

                Select Case propValue.Property.SerializeAs
                    Case SettingsSerializeAs.Xml
                        ' Empty stored XML sets nothing on propValue.
                        If (Not serializedValue Is Nothing) AndAlso serializedValue.ToString().Length > 0 Then
                            propValue.SerializedValue = "<?xml version=""1.0"" encoding=""utf-16""?>" + serializedValue.ToString()
                            propValue.Deserialized = False
                        End If

                    Case Else
                        'We can just set the serialized value here, it
                        'will be deserialized as needed.
                        propValue.SerializedValue = CStr(serializedValue)
                        propValue.Deserialized = False

                End Select

            End If
        End Sub

        ''' <summary>
        ''' Opaque red has ARGB FFFF0000. "{0:X8}" prints a negative Integer as its eight
        ''' two's-complement digits, "FFFF0000", and dropping the first two removes alpha, giving
        ''' "#FF0000". Alpha is never stored.
        ''' </summary>
        Private Shared Function SerializeColor(ByVal colorValue As Color) As String
            Dim argb As Integer = colorValue.ToArgb()
            Dim text As String = String.Format("{0:X8}", argb)
            text = text.Substring(2)
            text = "#" & text
            Return text
        End Function

        ''' <summary>
        ''' Reverses SerializeColor and assumes full opacity. "#FF0000" becomes "FF0000" and then
        ''' "FFFF0000", which hex parsing reads as the Integer -65536, giving opaque red. Any text
        ''' that fails along the way gives Black.
        ''' </summary>
        Private Shared Function DeserializeColor(ByVal text As String) As Color
            Dim argb As Integer
            Dim result As Color
            Try
                text = text.Substring(1)
                text = "FF" & text
                argb = Integer.Parse(text, System.Globalization.NumberStyles.HexNumber)
                result = Color.FromArgb(argb)
            Catch
                result = Color.Black
            End Try
            Return result
        End Function


        ''' <summary>
        ''' Two-level map from group name to property name to serialized value, where group "" holds
        ''' ungrouped properties. ProfileName records which profile was parsed, for Item's cache
        ''' check.
        ''' </summary>
        Protected Class ProfileProperties
            Private m_groupedProperties As New Dictionary(Of String, Dictionary(Of String, Object))()

            Private m_profileName As String = ""

            Public Property ProfileName() As String
                Get
                    Return m_profileName
                End Get
                Set(ByVal value As String)
                    m_profileName = value
                End Set
            End Property

            ''' <summary>
            ''' Nothing is treated as "". A missing group yields a new empty dictionary that is not
            ''' stored, so reading an absent group adds nothing; SetProperty stores that dictionary
            ''' once it gets its first entry.
            ''' </summary>
            Public Function GetAllProperties(ByVal settingsGroup As String) As Dictionary(Of String, Object)
                Dim value As Dictionary(Of String, Object)

                If settingsGroup Is Nothing Then
                    settingsGroup = ""
                End If

                If Not m_groupedProperties.ContainsKey(settingsGroup) Then
                    value = New Dictionary(Of String, Object)()
                Else
                    value = m_groupedProperties(settingsGroup)
                End If

                Return value
            End Function

            Public Function GetProperty(ByVal propName As String, ByVal settingsGroup As String) As Object
                Dim propValue As Object = Nothing
                GetAllProperties(settingsGroup).TryGetValue(propName, propValue)
                Return propValue
            End Function

            Public Sub SetProperty(ByVal propName As String, ByVal settingsGroup As String, ByVal value As Object)
                Dim all As Dictionary(Of String, Object) = GetAllProperties(settingsGroup)
                all(propName) = value

                ' A count of 1 right after the assignment means the dictionary may be a fresh,
                ' unstored one. ContainsKey keeps a stored group that held only this key from
                ' being added twice.
                If (all.Count = 1) AndAlso Not m_groupedProperties.ContainsKey(settingsGroup) Then
                    m_groupedProperties.Add(settingsGroup, all)
                End If
            End Sub

            Public Sub DeleteProperty(ByVal propName As String, ByVal settingsGroup As String)

                Dim all As Dictionary(Of String, Object) = GetAllProperties(settingsGroup)

                If (all.ContainsKey(propName)) Then
                    all.Remove(propName)

                    ' An emptied group is dropped, so the map never keeps empty groups.
                    If (all.Count = 0) Then
                        m_groupedProperties.Remove(settingsGroup)
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Replaces the map instead of clearing it, so dictionaries already returned by
            ''' GetAllProperties keep their entries.
            ''' </summary>
            Public Sub Clear()
                m_groupedProperties = New Dictionary(Of String, Dictionary(Of String, Object))()

            End Sub
        End Class

    End Class
End Namespace
