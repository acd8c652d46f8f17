' Converts project settings values to and from the flat string entries kept by the base
' configuration provider. The serialize and deserialize overrides turn filter, topic and
' comment-settings objects into XML strings, encode line breaks in the root namespace text, and
' cut the template path down to its file name. The get and set overrides spread three composite
' settings (excluded code files, the project list and user tags) over many individually keyed
' entries in a settings group, then rebuild them on read. Each composite write first removes the
' group's old matching keys, and backslashes in key names are stored as "..." and turned back on
' read.
Imports System.Configuration
Imports Zalnolor.VSdocman.Settings.SolutionProfile

Namespace Settings

    Friend Class ProjectSettings
        Inherits VsdocConfigProvider

        ''' <summary>
        ''' Every constructor passes its arguments unchanged to the matching base constructor and
        ''' adds no state of its own.
        ''' </summary>
        Public Sub New(ByVal configFile As String, ByVal enabledWarning As Boolean)
            MyBase.New(configFile, enabledWarning)
        End Sub

        Public Sub New(ByVal project As EnvDTE.Project, ByVal configFile As String, ByVal enabledWarning As Boolean)
            MyBase.New(project, configFile, enabledWarning)
        End Sub

        Public Sub New(ByVal project As EnvDTE.Project, ByVal enabledWarning As Boolean)
            MyBase.New(project, enabledWarning)
        End Sub

        Public Sub New(ByVal solution As EnvDTE.Solution, ByVal configFile As String, ByVal enabledWarning As Boolean)
            MyBase.New(solution, configFile, enabledWarning)
        End Sub

        Public Sub New(ByVal solution As EnvDTE.Solution, ByVal enabledWarning As Boolean)
            MyBase.New(solution, enabledWarning)
        End Sub

        Protected Overrides Sub DeserializePropertyValue(ByVal propValue As System.Configuration.SettingsPropertyValue, ByVal serializedValue As Object)

            ' A Nothing stored value leaves the property value as it already was.
            If serializedValue Is Nothing Then Return

            ' The declared property type is checked before the property name, so a property of one
            ' of these three types never reaches the name-based branches.
            If propValue.Property.PropertyType Is GetType(FilterCollection) Then

                Dim filters As New FilterCollection
                filters.LoadXml(CStr(serializedValue))
                propValue.PropertyValue = filters

            ElseIf propValue.Property.PropertyType Is GetType(TopicCollection) Then
                Dim topics As New TopicCollection
                ' The topics are deserialized against a new, empty ProjectProfile as owner, not
                ' against any profile that already exists.
                Dim ownerProfile As New ProjectProfile
                topics.Xml_DeserializeTopic(CStr(serializedValue), ownerProfile)
                propValue.PropertyValue = topics

            ElseIf propValue.Property.PropertyType Is GetType(CommentSettings) Then

                Dim settings As New CommentSettings
                settings.LoadSettings(CStr(serializedValue))
                propValue.PropertyValue = settings

            ElseIf propValue.Name = "rootNamespaceText" Then

                ' Reverses ReplaceLineBreaksForStorage, turning each "-vbdmEOL-" marker back into
                ' vbCrLf.
                propValue.PropertyValue = RestoreLineBreaks(CStr(serializedValue))

            ElseIf propValue.Name = "comCodeFiles" Then ' For backward compatibility only
                ' The stored text is ignored and an empty collection is returned; SetPropertyValue
                ' never writes this name.
                propValue.PropertyValue = New ProjectItemCollection

            Else
                MyBase.DeserializePropertyValue(propValue, serializedValue)
            End If

        End Sub

        Protected Overrides Function SerializePropertyValue(ByVal propValue As System.Configuration.SettingsPropertyValue) As Object

            Dim value As Object = propValue.PropertyValue

            ' These tests use the runtime type of the value, so a Nothing value skips them and
            ' falls through to the name checks or the base.
            If TypeOf propValue.PropertyValue Is FilterCollection Then
                Dim filters As FilterCollection = CType(value, FilterCollection)
                Return filters.ToXmlString()

            ElseIf TypeOf propValue.PropertyValue Is TopicCollection Then

                Dim topics As TopicCollection = CType(value, TopicCollection)

                Return topics.Xml_SerializeTopic()

            ElseIf TypeOf propValue.PropertyValue Is CommentSettings Then
                Dim settings As CommentSettings = CType(value, CommentSettings)
                Return settings.ToXml()

            ElseIf propValue.Name = "rootNamespaceText" Then

                Return ReplaceLineBreaksForStorage(CStr(value))

            ElseIf propValue.Name = "templatePath" Then
                ' Store only template name, not path
                Dim templatePath As String = CStr(value)
                ' Example: "C:\Templates\Custom.xml" becomes "Custom.xml"; a value with no
                ' backslash or ending in one is returned unchanged, and Nothing stays Nothing.
                If Not templatePath Is Nothing Then
                    Dim pos As Integer = templatePath.LastIndexOf("\"c)
                    If (pos >= 0) AndAlso (templatePath.Length > pos + 1) Then
                        templatePath = templatePath.Substring(pos + 1)
                    End If
                End If
                Return templatePath
            Else
                Return MyBase.SerializePropertyValue(propValue)
            End If

        End Function

        Protected Overrides Function GetPropertyValue(ByVal prop As System.Configuration.SettingsProperty, ByVal settingsGroup As String, ByVal profileName As String) As SettingsPropertyValue

            ' The list is rebuilt from the group's "comModules_" entries, and the
            ' comModulesSaveExcluded flag decides which entry value counts.
            If prop.Name = "ExcludedCodeFiles" Then

                Dim propSave As New SettingsProperty("comModulesSaveExcluded")
                propSave.PropertyType = GetType(Boolean)
                propSave.DefaultValue = False

                ' This recursive call takes the base branch because the name differs, and it
                ' yields False when the flag was never stored.
                Dim propValueSave As SettingsPropertyValue = GetPropertyValue(propSave, settingsGroup, profileName)
                Dim saveValue As Boolean = CBool(propValueSave.PropertyValue)

                ' Look for values
                Dim list As List(Of String) = New List(Of String)

                ' When the flag is True the list starts with the "++++" marker, and only entries
                ' whose value is "Off" are collected.
                If saveValue Then
                    list.Add("++++")
                End If

                For Each item As KeyValuePair(Of String, Object) In Me.Item(profileName).GetAllProperties(settingsGroup)
                    Dim name As String = item.Key
                    If name.StartsWith("comModules_") Then
                        Dim value As String = CStr(item.Value)
                        ' Add or not
                        If (saveValue AndAlso value = "Off") OrElse (Not saveValue AndAlso value = "On") Then
                            ' Example: with the flag True, key "comModules_src...Form1.vb" set to
                            ' "Off" adds "src\Form1.vb".
                            list.Add(name.Substring("comModules_".Length).Replace("...", "\"))
                        End If
                    End If
                Next

                ' Add default value to display in the options if the list is empty
                If list.Count = 0 Then
                    ' The list returned is never empty: at minimum it holds the "++++" marker.
                    list.Add("++++")
                End If

                ' Return result
                Dim propValue As New SettingsPropertyValue(prop)
                propValue.PropertyValue = list
                Return propValue

            ElseIf (prop.Name = "ProjectInfoList") AndAlso (prop.PropertyType Is GetType(SortedList(Of String, ProjectInfo))) Then
                '
                ' Retrieve project list
                '
                Dim dictionary As SortedList(Of String, ProjectInfo) = New SortedList(Of String, ProjectInfo)

                ' Every entry in the group is treated as a project, so this group must hold
                ' project entries only; each value is the profile name with an optional
                ' "<notincluded>" suffix.
                For Each item As KeyValuePair(Of String, Object) In Me.Item(profileName).GetAllProperties(settingsGroup)
                    Dim name As String = item.Key
                    Dim proj As String = name.Replace("...", "\")
                    Dim value As String = CStr(item.Value)
                    Dim included As Boolean
                    ' Example: key "Lib...Core.vbproj" with value "Default<notincluded>" gives
                    ' project "Lib\Core.vbproj", profile "Default", Included False.
                    If value.EndsWith("<notincluded>") Then
                        included = False
                        value = value.Substring(0, value.Length - "<notincluded>".Length)
                    Else
                        included = True
                    End If
                    dictionary.Add(proj, New ProjectInfo(proj, value, included))
                Next

                Dim propValue As New SettingsPropertyValue(prop)
                propValue.PropertyValue = dictionary
                Return propValue

            ElseIf (prop.Name = "UserTags") AndAlso (prop.PropertyType Is GetType(UserTagList)) Then

                Dim UserTags As New UserTagList

                Dim i As Integer = 0
                ' Reads user1Name, user1Label and user1EmptyValueText, then index 2, and so on,
                ' stopping at the first index missing a name or label, so a gap in the numbering
                ' ends the list.
                Do
                    i += 1
                    Dim name As String = TryCast(GetSerializedPropertyValue("user" & i & "Name", settingsGroup, profileName), String)
                    Dim label As String = TryCast(GetSerializedPropertyValue("user" & i & "Label", settingsGroup, profileName), String)
                    Dim noneValue As String = TryCast(GetSerializedPropertyValue("user" & i & "EmptyValueText", settingsGroup, profileName), String)

                    ' A missing empty-value text is kept as an empty string rather than ending the
                    ' loop.
                    If noneValue Is Nothing Then noneValue = String.Empty
                    If Not ((name Is Nothing) OrElse (label Is Nothing)) Then
                        UserTags.AddTag(New UserTag(name, label, noneValue))
                    Else
                        Exit Do
                    End If
                Loop

                Dim propValue As New SettingsPropertyValue(prop)
                propValue.PropertyValue = UserTags
                Return propValue

            Else
                Return MyBase.GetPropertyValue(prop, settingsGroup, profileName)
            End If

        End Function

        Protected Overrides Sub SetPropertyValue(ByVal propValue As SettingsPropertyValue, ByVal settingsGroup As String, ByVal profileName As String)

            ' The comCodeFiles value is deliberately dropped; DeserializePropertyValue always
            ' returns it as an empty collection.
            If propValue.Name = "comCodeFiles" Then ' do not save

            ElseIf propValue.Name = "ExcludedCodeFiles" Then
                ' Writing the flag as True makes a later read treat every "Off" entry as excluded;
                ' the nested call goes to the base because of its name.
                SetPropertyValue(CreatePropertyValue("comModulesSaveExcluded", GetType(Boolean), True), settingsGroup, profileName)

                ' First, remove all items
                Dim toRemove As List(Of String) = New List(Of String)
                For Each item As String In Me.Item(profileName).GetAllProperties(settingsGroup).Keys
                    If item.StartsWith("comModules_") Then
                        toRemove.Add(item)
                    End If
                Next
                For Each item As String In toRemove
                    RemovePropertyValue(item, settingsGroup, profileName)
                Next

                Dim list As IList(Of String) = TryCast(propValue.PropertyValue, IList(Of String))

                If Not list Is Nothing Then
                    ' Save modules
                    For Each item As String In list
                        ' The "++++" marker added on read is never written as a module entry.
                        If item <> "++++" Then
                            ' Backslashes are encoded as "..." here and decoded at the matching
                            ' read in GetPropertyValue.
                            Dim name As String = "comModules_" & item.Replace("\", "...")
                            SetPropertyValue(CreatePropertyValue(name, GetType(String), "Off"), settingsGroup, profileName)
                        End If
                    Next
                End If

            ElseIf (propValue.Name = "ProjectInfoList") AndAlso _
                (propValue.Property.PropertyType Is GetType(SortedList(Of String, ProjectInfo))) Then

                ' Delete current project info
                Dim toRemove As List(Of String) = New List(Of String)
                ' Every key in the group is removed, not only the project keys, because the read
                ' side treats the whole group as the project list.
                For Each item As String In Me.Item(profileName).GetAllProperties(settingsGroup).Keys
                    toRemove.Add(item)
                Next
                For Each item As String In toRemove
                    RemovePropertyValue(item, settingsGroup, profileName)
                Next

                Dim dictionary As SortedList(Of String, ProjectInfo) = TryCast(propValue.PropertyValue, SortedList(Of String, ProjectInfo))
                ' With no list supplied, the group is left empty after the removal above.
                If dictionary Is Nothing Then Exit Sub

                ' Save current project list
                For Each pi As ProjectInfo In dictionary.Values

                    Dim profile As String = pi.ProfileName
                    ' Each project is stored as a key made from its path, with the profile name as
                    ' the value and "<notincluded>" appended when the project is excluded.
                    Dim projName As String = pi.ProjectName.Replace("\", "...")
                    If Not pi.Included Then
                        profile &= "<notincluded>"
                    End If

                    SetPropertyValue(CreatePropertyValue(projName, GetType(String), profile), settingsGroup, profileName)
                Next

            ElseIf (propValue.Name = "UserTags") AndAlso (propValue.Property.PropertyType Is GetType(UserTagList)) Then

                ' Remove old user tags
                Dim toRemove As List(Of String) = New List(Of String)
                For Each key As String In Me.Item(profileName).GetAllProperties(settingsGroup).Keys
                    ' This matches any key that starts with "user" and ends with one of the three
                    ' suffixes, covering every index written by an earlier save.
                    If key.StartsWith("user") AndAlso (key.EndsWith("Label") OrElse key.EndsWith("Name") OrElse key.EndsWith("EmptyValueText")) Then
                        toRemove.Add(key)
                    End If
                Next
                For Each item As String In toRemove
                    RemovePropertyValue(item, settingsGroup, profileName)
                Next
                ' Save new user tags
                Dim classUserTags As UserTagList = TryCast(propValue.PropertyValue, UserTagList)

                If Not (classUserTags Is Nothing) Then

                    ' Tags are read from index 1 to Count and written under contiguous numbers
                    ' from 1, the order the read loop in GetPropertyValue expects.
                    For i As Integer = 1 To classUserTags.Count
                        Dim ut As UserTag = classUserTags(i)

                        SetPropertyValue(CreatePropertyValue("user" & i & "Name", GetType(String), ut.Name), settingsGroup, profileName)
                        SetPropertyValue(CreatePropertyValue("user" & i & "Label", GetType(String), ut.Label), settingsGroup, profileName)
                        SetPropertyValue(CreatePropertyValue("user" & i & "EmptyValueText", GetType(String), ut.EmptyValueText), settingsGroup, profileName)
                    Next
                End If

            Else
                MyBase.SetPropertyValue(propValue, settingsGroup, profileName)
            End If

        End Sub

        ''' <summary>
        ''' Builds a one-off property so that each entry of a composite setting can go through
        ''' SetPropertyValue under its own key name.
        ''' </summary>
        Private Function CreatePropertyValue(ByVal name As String, ByVal propertyType As Type, ByVal value As Object) As System.Configuration.SettingsPropertyValue
            Dim prop As New System.Configuration.SettingsProperty(name)
            prop.PropertyType = propertyType
            Dim propertyValue As New System.Configuration.SettingsPropertyValue(prop)
            propertyValue.PropertyValue = value
            Return propertyValue
        End Function

        ''' <summary>
        ''' Only vbCrLf pairs are replaced, so a lone CR or LF is stored as it is; example: "A"
        ''' &amp; vbCrLf &amp; "B" becomes "A-vbdmEOL-B". A Nothing argument makes Replace throw,
        ''' and the Catch then returns that Nothing.
        ''' </summary>
        Protected Function ReplaceLineBreaksForStorage(ByVal text As String) As String
            Try
                Return text.Replace(vbCrLf, "-vbdmEOL-")
            Catch
                Return text
            End Try
        End Function
        ''' <summary>
        ''' As with the storage direction, a Nothing argument makes Replace throw, and the Catch
        ''' returns it unchanged.
        ''' </summary>
        Protected Function RestoreLineBreaks(ByVal text As String) As String
            Try
                Return text.Replace("-vbdmEOL-", vbCrLf)
            Catch
                Return text
            End Try
        End Function

    End Class

End Namespace
