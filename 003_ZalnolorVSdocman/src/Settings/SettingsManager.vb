Imports EnvDTE
Imports Zalnolor.VSdocman.Settings

Namespace Settings
    ''' <summary>
    ''' Holds data for multiple setting instances at once, specifically for one solution 
    ''' and each of its projects. Exact copies of project and solution profiles are created 
    ''' (to separate temporary files).
    ''' </summary>
    Friend Class SettingsManager
        ''' <summary>
        ''' Create always sets this to True; ApplyChanges and DeleteTemporaryFiles do nothing while
        ''' it is False.
        ''' </summary>
        Private _usesTemporaryFiles As Boolean

        ''' <summary>
        ''' Snapshot cloned right after the preferences are loaded, so later edits to
        ''' CurrentPreferences do not reach it.
        ''' </summary>
        Private _originalPreferences As Preferences = Nothing

        Private _dte As DTE

        ''' <summary>
        ''' Keyed by the DTE project object. Only projects returned by
        ''' DteProjectHelper.GetAllProjects when Create runs are present, and each value works on
        ''' its own temporary file.
        ''' </summary>
        Private _projectSettingsData As Dictionary(Of Project, ProjectSettings2) = Nothing

        ''' <summary>
        ''' Provides data specific for solution (<see cref="SolutionProfile"/>).
        ''' </summary>
        Friend ReadOnly Property SolutionStore() As SolutionProfileStore
            Get
                Return _solutionStore
            End Get
        End Property

        Private _solutionStore As SolutionProfileStore

        ''' <summary>
        ''' Provides the common project settings stored with the solution (<see cref="ProjectProfile"/>).
        ''' </summary>
        Friend ReadOnly Property SolutionFolderSettings() As ProjectSettings2
            Get
                ' Created on first use over the temporary solution provider, so edits to the
                ' common project settings go to the temporary copy.
                If _solutionFolderSettings Is Nothing Then
                    _solutionFolderSettings = New CommonProjectSettings(SolutionStore.Project, SolutionStore.ProfileProvider)
                End If
                Return _solutionFolderSettings
            End Get
        End Property

        Private _solutionFolderSettings As ProjectSettings2

        ''' <summary>
        ''' Gets or sets the user preferences.
        ''' </summary>
        Friend Property CurrentPreferences() As Preferences
            Get
                Return _preferences
            End Get
            Set(ByVal value As Preferences)
                _preferences = value
            End Set
        End Property

        Private _preferences As Preferences

        Friend ReadOnly Property PreferencesFilePath() As String
            Get
                Return _preferencesFilePath
            End Get
        End Property

        Private _preferencesFilePath As String

        Friend ReadOnly Property ProjectSettingsData() As Dictionary(Of Project, ProjectSettings2)
            Get
                Return _projectSettingsData
            End Get
        End Property

        Friend ReadOnly Property ArePreferencesModified() As Boolean
            Get
                ' The snapshot is set only in Create, and the constructor is private, so every
                ' instance has one.
                Return Not _originalPreferences.Equals(CurrentPreferences)
            End Get
        End Property

        Private Sub New(ByVal dte As DTE)
            _dte = dte
        End Sub

        ''' <summary>
        ''' Builds a manager whose solution, project and preference data live in new temporary files
        ''' copied from the real ones. Callers edit these copies, ApplyChanges writes back the
        ''' modified parts, and DeleteTemporaryFiles removes the copies.
        ''' </summary>
        Friend Shared Function Create(ByVal dte As DTE) As SettingsManager
            Dim manager As New SettingsManager(dte)
            manager._usesTemporaryFiles = True

            ' Without a solution, SolutionStore stays Nothing, and the members that read it need
            ' one.
            If Not dte.Solution Is Nothing Then
                Dim sourceStore As New SolutionProfileStore(dte.Solution, False)
                Dim sourceProvider As IProfileProvider = sourceStore.ProfileProvider
                Dim tempFile As String = SettingsManager.GetTempFilePath(".sln.vsdoc")
                Dim tempProvider As IProfileProvider = New ProjectSettings(dte.Solution, tempFile, False)
                ' An exact copy makes the temporary file start equal to the real one, so only
                ' edits made afterwards count as modifications.
                ContextSettings.CreateExactCopy(sourceProvider, tempProvider, GetType(SolutionProfile))
                ' The store is built over the temporary provider, so its IsModified compares the
                ' temporary file with the snapshot taken here.
                Dim tempStore As New SolutionProfileStore(dte.Solution, tempProvider)
                manager._solutionStore = tempStore
            End If

            manager._projectSettingsData = New Dictionary(Of Project, ProjectSettings2)()
            For Each project As Project In DteProjectHelper.GetAllProjects(dte)
                Dim sourceSettings As New ProjectSettings2(project, False)
                Dim sourceProvider As IProfileProvider = sourceSettings.ProfileProvider
                Dim tempFile As String = SettingsManager.GetTempFilePath(".vsdoc")
                Dim tempProvider As IProfileProvider = New ProjectSettings(project, tempFile, False)
                ContextSettings.CreateExactCopy(sourceProvider, tempProvider, GetType(ProjectProfile))
                Dim tempSettings As New ProjectSettings2(project, tempProvider)
                manager.ProjectSettingsData.Add(project, tempSettings)
            Next

            manager._preferencesFilePath = SettingsManager.GetTempFilePath(".xml")
            manager.CurrentPreferences = ProfileSettings.LoadPreferences(dte)
            ' The preferences are also written to a temporary file, whose path PreferencesFilePath
            ' exposes and DeleteTemporaryFiles removes.
            ProfileSettings.SavePreferencesToFile(manager.PreferencesFilePath, manager.CurrentPreferences)
            manager._originalPreferences = CType(manager.CurrentPreferences.Clone(), Preferences)
            Return manager
        End Function

        ''' <summary>
        ''' Copies the project settings to other selected projects. 
        ''' </summary>
        Public Sub CopySettings(ByVal sourceProject As Project, ByVal targetProjects As IEnumerable(Of Project), ByVal settingNames As IEnumerable(Of String))
            Dim sourceSettings As ProjectSettings2 = GetProjectSettings(sourceProject)
            'ignore project types which does not save the settings
            If sourceSettings Is Nothing Then Return

            'get other projects - filter not supported project types
            Dim list As New List(Of ProjectSettings2)()
            For Each project As Project In targetProjects
                ' The source project itself and Nothing entries are skipped, so a project is never
                ' copied onto itself.
                If Not project Is Nothing AndAlso Not project Is sourceProject Then
                    Dim targetSettings As ProjectSettings2 = GetProjectSettings(project)
                    'ignore project types which does not save the settings
                    If Not targetSettings Is Nothing Then list.Add(targetSettings)
                End If
            Next

            CopySettingsToProjects(sourceSettings, list, settingNames)
        End Sub

        Private Sub CopySettingsToProjects(ByVal sourceSettings As ProjectSettings2, ByVal targetSettingsList As IEnumerable(Of ProjectSettings2), ByVal settingNames As IEnumerable(Of String))

            For Each targetSettings As ProjectSettings2 In targetSettingsList
                CopySettingsToProject(sourceSettings, targetSettings, settingNames)
            Next
        End Sub

        Private Sub CopySettingsToProject(ByVal sourceSettings As ProjectSettings2, ByVal targetSettings As ProjectSettings2, ByVal settingNames As IEnumerable(Of String))

            SolutionStore.GetActiveProfileName()

            'Copy all profiles - also not active ones (they can be activated in IDE any time):
            Dim profile As New SolutionProfile()
            'get names of all solution saved profiles
            For Each profileName As String In SolutionStore.GetProfileNames()
                ' The same SolutionProfile instance is reused for every name; LoadProfile resets
                ' its projects before each read.
                SolutionStore.LoadProfile(profileName, profile)

                ' Each solution profile can map the source and target to different project profile
                ' names, so both are looked up per solution profile.
                Dim sourceName As String = profile.GetProjectInfo(sourceSettings.Project).ProfileName
                Dim targetName As String = profile.GetProjectInfo(targetSettings.Project).ProfileName

                'load settings which should be copied
                Dim sourceProfile As New ProjectProfile()
                sourceSettings.LoadProfile(sourceName, sourceProfile)
                Dim targetProfile As New ProjectProfile()
                targetSettings.LoadProfile(targetName, targetProfile)
                'copy settings
                sourceProfile.CopyTo(targetProfile, settingNames)
                'save settings
                targetSettings.SaveProfile(targetProfile)
            Next
        End Sub

        ''' <summary>
        ''' Writes changes to specific project or solution files. Be aware that project and solution settings 
        ''' was stored to temporary files and after the data inside these temporary files are changed from the IDE, 
        ''' the actual changes can be applied to the final file.
        ''' </summary>
        Friend Sub ApplyChanges()
            ' Each modified part is copied as a whole, so the real storage is overwritten with the
            ' entire content of its temporary copy, not just the changed settings.
            If _usesTemporaryFiles Then
                'A copy of specific project profile was stored to temporary file. After the settings are changed, 
                'the content of the temporary project file is copied to the final file:
                'copy specific project changes
                If Not ProjectSettingsData Is Nothing Then
                    For Each tempSettings As ProjectSettings2 In ProjectSettingsData.Values
                        'copy only modified settings
                        If tempSettings.IsModified Then

                            ' The target is a new ProjectSettings2 over the real project storage.
                            Dim targetSettings As New ProjectSettings2(tempSettings.Project, False)
                            ContextSettings.CreateExactCopy(tempSettings.ProfileProvider, targetSettings.ProfileProvider, GetType(ProjectProfile))
                        End If
                    Next
                End If

                'copy solution changes
                If SolutionStore.IsModified Then
                    Dim targetStore As New SolutionProfileStore(SolutionStore.Solution, False)
                    ContextSettings.CreateExactCopy(SolutionStore.ProfileProvider, targetStore.ProfileProvider, GetType(SolutionProfile))
                End If

                If ArePreferencesModified Then
                    ' Preferences are saved through DTE from CurrentPreferences, not from the
                    ' temporary preferences file.
                    ProfileSettings.SavePreferences(_dte, CurrentPreferences)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Deletes temporary files. Be aware that project and solution settings 
        ''' was stored to temporary files.
        ''' </summary>
        Friend Sub DeleteTemporaryFiles()
            If _usesTemporaryFiles Then
                'delete project files
                If Not ProjectSettingsData Is Nothing Then
                    For Each tempSettings As ProjectSettings2 In ProjectSettingsData.Values
                        tempSettings.ProfileProvider.DeleteStorage()
                    Next
                End If

                'delete solution file
                SolutionStore.ProfileProvider.DeleteStorage()

                'delete user preferences file
                DeleteFile(PreferencesFilePath)
            End If
        End Sub

        Private Sub DeleteFile(ByVal filePath As String)
            Try
                ' Errors while deleting are ignored, so a locked or missing file does not stop the
                ' cleanup.
                If IO.File.Exists(filePath) Then IO.File.Delete(filePath)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Returns the settings of the required project or Nothing if the project 
        ''' is not supported. 
        ''' </summary>
        Friend Function GetProjectSettings(ByVal project As Project) As ProjectSettings2
            If project Is Nothing Then Return Nothing

            ' Projects of this kind are not in ProjectSettingsData; they share the common project
            ' settings stored with the solution.
            If project.Kind = SolutionWideProject.SolutionKindGuid Then
                Return SolutionFolderSettings
            Else
                Dim settings As ProjectSettings2 = Nothing
                ' Projects not found at creation give Nothing, which callers treat as unsupported.
                ProjectSettingsData.TryGetValue(project, settings)
                Return settings
            End If
        End Function

        Friend Function AreProjectsModified() As Boolean
            For Each tempSettings As ProjectSettings2 In ProjectSettingsData.Values
                If tempSettings.IsModified Then
                    Return True
                End If
            Next

            Return False
        End Function

        Friend Function IsModified() As Boolean
            ' Or, not OrElse, so all three checks always run; SolutionStore.IsModified reads the
            ' file each time.
            Return AreProjectsModified() Or SolutionStore.IsModified Or ArePreferencesModified
        End Function

        ''' <summary>
        ''' With ".vsdoc" this gives the temp folder plus "vsdocman_", 32 hex digits without hyphens
        ''' (format "N") and ".vsdoc". A new GUID per call keeps the files apart.
        ''' </summary>
        Private Shared Function GetTempFilePath(ByVal extension As String) As String
            Dim prefix As String = "vsdocman_"
            Dim id As Guid = Guid.NewGuid()
            Dim path As String = prefix & id.ToString("N") & extension
            path = IO.Path.Combine(IO.Path.GetTempPath(), path)
            Return path
        End Function
    End Class
End Namespace
