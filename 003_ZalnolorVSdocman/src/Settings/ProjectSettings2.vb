' Loads, saves, lists and deletes named ProjectProfile sets through an IProfileProvider bound to
' one DTE project. The constructor snapshots the provider's ContextSettings so IsModified can
' later reload them and compare. A load first attaches the project and code files and applies
' defaults, then reads the named profile and fixes up its template path, custom topics and
' excluded files; read errors are swallowed, leaving the defaults in place. A save refreshes the
' excluded code files before handing the profile to the provider.
Namespace Settings
Friend Class ProjectSettings2
    Inherits SettingsBase

    Friend Const DefaultTemplateName As String = "html_msdn10_lightweight.vbdt"

    ' Started settings when class instance created.
    Private ReadOnly _initialSettings As ContextSettings

#Region " Properties "

    Friend ReadOnly Property IsModified() As Boolean
        Get
            ' Reads from the provider on every access and compares against the snapshot taken in
            ' the constructor.
            Dim currentSettings As ContextSettings = ContextSettings.Load(ProfileProvider, GetType(ProjectProfile))
            Return Not _initialSettings.Equals(currentSettings)
        End Get
    End Property

    Private ReadOnly _project As EnvDTE.Project
    Friend ReadOnly Property Project() As EnvDTE.Project
        Get
            Return _project
        End Get
    End Property

    Private ReadOnly _profileProvider As IProfileProvider
    Public ReadOnly Property ProfileProvider() As IProfileProvider
        Get
            Return Me._profileProvider
        End Get
    End Property

#End Region

#Region " Methods - Constructor "

    Sub New(ByVal project As EnvDTE.Project, ByVal provider As IProfileProvider)
        Me._project = project
        Me._profileProvider = provider
        _initialSettings = ContextSettings.Load(ProfileProvider, GetType(ProjectProfile))
    End Sub

    ''' <summary>
    ''' Builds its own provider; the settings warning is on only when the user's stored flag allows
    ''' it and the caller did not forbid it.
    ''' </summary>
    Sub New(ByVal project As EnvDTE.Project, ByVal forbidWarning As Boolean)
        Me.New(project, CreateProfileProvider(project, forbidWarning))
    End Sub

#End Region

    Private Shared Function CreateProfileProvider(ByVal project As EnvDTE.Project, ByVal forbidWarning As Boolean) As IProfileProvider
        ' And evaluates both sides, so the flag is loaded even when forbidWarning is True; e.g.
        ' stored True with forbidWarning True gives False.
        Dim isEnabled As Boolean = ProfileSettings.LoadSettingsWarningFlag(project.DTE) And Not forbidWarning
        Return New ProjectSettings(project, isEnabled)
    End Function

#Region " Methods "

    Friend Overridable Sub SaveProfile(ByVal profile As ProjectProfile)
        WriteProfile(ProfileProvider, profile)
    End Sub
    ''' <summary>
    ''' Defaults are applied before reading so any value the stored profile lacks keeps its default;
    ''' the code file list is passed on so exclusion patterns can be matched after the read.
    ''' </summary>
    Friend Overridable Sub LoadProfile(ByVal profileName As String, ByVal profile As ProjectProfile)
        profile.Project = Project
        Dim codeFiles As ProjectItemCollection = DteProjectHelper.GetAllProjectItems(Project)
        profile.SelectedCodeFiles = codeFiles
        InitializeProfile(profile, codeFiles)
        Try
            ReadProfile(ProfileProvider, profileName, profile, codeFiles)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Passes forbidWarning False, so the warning follows the stored flag; any failure, including
    ''' building the provider, is ignored and the profile keeps whatever was already set.
    ''' </summary>
    Friend Shared Sub LoadProfileForProject(ByVal project As EnvDTE.Project, ByVal profileName As String, ByVal profile As ProjectProfile)
        Try
            Dim settings As New ProjectSettings2(project, False)
            settings.LoadProfile(profileName, profile)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Variant without project items: SelectedCodeFiles stays Nothing and exclusion patterns are
    ''' not applied.
    ''' </summary>
    Friend Overridable Sub LoadProfileWithoutContext(ByVal profileName As String, ByVal profile As ProjectProfile)
        profile.Project = Project
        InitializeProfile(profile, Nothing)
        Try
            ReadProfile(ProfileProvider, profileName, profile, Nothing)
        Catch
        End Try
    End Sub

    Friend Sub DeleteProfile(ByVal profileName As String)
        ProfileProvider.DeleteProfile(profileName)
    End Sub
    Friend Function GetProfileNames() As LineList
        Return LineList.From(ProfileProvider.GetAllProfileNames)
    End Function
    ''' <summary>
    ''' Linear search using String.Equals, which is ordinal and case-sensitive, so "Default" does
    ''' not match "default".
    ''' </summary>
    Friend Function ProfileExists(ByVal profileName As String) As Boolean
        Dim enumerator As IEnumerator(Of String) = GetProfileNames.GetEnumerator
        Try
            Do While enumerator.MoveNext
                Dim current As String = enumerator.Current
                If current.Equals(profileName) Then
                    Return True
                End If
            Loop
        Finally
            If (Not enumerator Is Nothing) Then
                enumerator.Dispose()
            End If
        End Try
        Return False
    End Function

    ' Save profile to given profile provider.
    Private Sub WriteProfile(ByVal provider As IProfileProvider, ByVal profile As ProjectProfile)
        ' Skip unwanted settings.
        profile.RefreshExcludedCodeFiles()

        ' Write profile to settings provider.
        provider.Write(profile)
    End Sub

    ' Load project profile with help of given profile provider.
    Private Sub ReadProfile(ByVal provider As IProfileProvider, ByVal profileName As String, ByVal profile As ProjectProfile, ByVal codeFiles As ProjectItemCollection)
        provider.Read(profile, profileName, False)
        With profile

            ' Rewrite relative template path to full path.
            .templatePath = .ResolvedTemplateFolder & "\" & .templatePath
            Dim templateExists As Boolean = System.IO.File.Exists(.templatePath)
            If Not templateExists Then
                ' A missing template falls back to the default one under the documentation path,
                ' with the folder reset to the macro form "$(VSdocmanDir)Templates".
                .templatePath = HelpSettings.CurrentDocPath & "\Templates\" & DefaultTemplateName
                .templateFolder = "$(" & "VSdocmanDir" & ")" & "Templates"
            End If

            If (.customTopics IsNot Nothing) Then
                .customTopics = .customTopics.Clone(profile)
            End If
            ' Exclusion patterns are matched against real project items only when a code file list
            ' was supplied.
            If (Not codeFiles Is Nothing) Then
                profile.SelectedCodeFiles = codeFiles
                profile.ApplyExcludedCodeFiles()
            End If

            ' Forget excluded files after load from provider (there should be stored only exclude patterns).
            profile.ExcludedCodeFiles = Nothing
        End With
    End Sub

    Private Sub InitializeProfile(ByVal profile As ProjectProfile, ByVal codeFiles As ProjectItemCollection)
        profile.SelectedCodeFiles = codeFiles
        profile.SetDefaultValues()
    End Sub

#End Region

End Class
End Namespace
