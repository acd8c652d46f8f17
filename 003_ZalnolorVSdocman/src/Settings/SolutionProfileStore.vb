Imports EnvDTE

Namespace Settings
    ''' <summary>
    ''' Reads and writes solution profiles through an IProfileProvider and keeps a snapshot of the
    ''' stored settings, taken at construction, for IsModified.
    ''' </summary>
    Friend Class SolutionProfileStore
        Inherits SettingsBase

        ''' <summary>
        ''' Returns True if solution settings have been changed inside IDE against the ones saved in solution file. 
        ''' </summary>
        Friend ReadOnly Property IsModified() As Boolean
            Get
                ' A solution that has never been saved has an empty FullName and is never reported
                ' as modified.
                If Solution.FullName.Length = 0 Then
                    Return False
                End If
                'the solution file can be changed outside IDE (e.g versioning system -> get latest version)
                'we need to know if the solution document was unchanged or differs against file
                'so load settings from the file
                Dim fileSettings As ContextSettings = ContextSettings.Load(ProfileProvider, GetType(SolutionProfile))
                ' The active profile name is added the same way as in the constructor, so both
                ' settings compare like for like, and a change of the active profile alone counts
                ' as a modification.
                fileSettings.Metadata.Add("activeProfile", ProfileProvider.ReadMetadata("activeProfile"))
                Return Not _contextSettings.Equals(fileSettings)
            End Get
        End Property

        Friend ReadOnly Property Solution() As EnvDTE.Solution
            Get
                Return _solution
            End Get
        End Property

        Private ReadOnly _solution As EnvDTE.Solution

        Private ReadOnly _contextSettings As ContextSettings

        Public ReadOnly Property ProfileProvider() As IProfileProvider
            Get
                Return _profileProvider
            End Get
        End Property

        Private ReadOnly _profileProvider As IProfileProvider

        Public ReadOnly Property Project() As EnvDTE.Project
            Get
                If _project Is Nothing Then
                    ' Created on first access and then reused.
                    _project = New SolutionWideProject(Solution.DTE)
                End If
                Return _project
            End Get
        End Property

        Private _project As EnvDTE.Project


        Public Sub New(ByVal solution As EnvDTE.Solution, ByVal provider As IProfileProvider)
            _solution = solution
            _profileProvider = provider
            ' The snapshot is taken only here and is ReadOnly, so IsModified is always relative to
            ' construction.
            _contextSettings = ContextSettings.Load(ProfileProvider, GetType(SolutionProfile))
            _contextSettings.Metadata.Add("activeProfile", ProfileProvider.ReadMetadata("activeProfile"))
        End Sub

        Public Sub New(ByVal solution As EnvDTE.Solution, Optional ByVal forbidWarning As Boolean = False)
            Me.New(solution, CreateProvider(solution, forbidWarning))
        End Sub

        Private Shared Function CreateProvider(ByVal solution As EnvDTE.Solution, ByVal forbidWarning As Boolean) As IProfileProvider
            ' The warning is shown only when the user's flag is set and the caller does not forbid
            ' it.
            Dim showWarning As Boolean = ProfileSettings.LoadSettingsWarningFlag(solution.DTE) And Not forbidWarning
            Return New ProjectSettings(solution, showWarning)
        End Function

        Friend Sub SaveProfile(ByVal profile As SolutionProfile)
            WriteProfile(ProfileProvider, profile)
        End Sub

        ''' <summary>
        ''' Reads the specific profile from the stored solution settings.
        ''' </summary>
        Friend Sub LoadProfile(ByVal profileName As String, ByVal profile As SolutionProfile)
            ' The profile's projects are reset before reading, so data from an earlier load of the
            ' same instance does not remain.
            ResetProjects(profile)

            ReadProfile(ProfileProvider, profileName, profile)
        End Sub

        Friend Sub LoadProjectProfile(ByVal profileName As String, ByVal project As EnvDTE.Project, ByVal projectProfile As ProjectProfile)
            Dim profile As New SolutionProfile()
            LoadProfile(profileName, profile)
            ' The project's profile name inside the solution profile decides which project profile
            ' is loaded.
            LoadProjectProfileFromSolutionProfile(profile, project, projectProfile)
        End Sub

        ''' <summary>
        ''' Loads the project's profile named in the given solution profile.
        ''' </summary>
        Friend Sub LoadProjectProfileFromSolutionProfile(ByVal profile As SolutionProfile, ByVal project As EnvDTE.Project, ByVal projectProfile As ProjectProfile)
            ProjectSettings2.LoadProfileForProject(project, profile.GetProjectInfo(project).ProfileName, projectProfile)
        End Sub

        ''' <summary>
        ''' Loads the active profile of this store's solution.
        ''' </summary>
        Friend Function GetActiveSolutionProfile() As SolutionProfile
            Dim profile As New SolutionProfile()
            LoadProfile(GetActiveProfileName(), profile)
            Return profile
        End Function

        ''' <summary>
        ''' Loads the active solution profile and returns it inside the SolutionProfile instance.         
        ''' </summary>
        Friend Shared Function LoadActiveProfile(ByVal dte As DTE) As SolutionProfile
            Return New SolutionProfileStore(dte.Solution, False).GetActiveSolutionProfile()
        End Function

        ''' <summary>
        ''' Loads the named solution profile and returns it inside the SolutionProfile instance.         
        ''' </summary>
        Friend Shared Function LoadNamedProfile(ByVal dte As DTE, ByVal profileName As String) As SolutionProfile
            Dim store As New SolutionProfileStore(dte.Solution, False)
            Dim profile As New SolutionProfile()
            store.LoadProfile(profileName, profile)
            Return profile
        End Function

        ''' <summary>
        ''' Deletes the profile from stored solution settings file.
        ''' </summary>
        Friend Sub DeleteProfile(ByVal profileName As String)
            ProfileProvider.DeleteProfile(profileName)
        End Sub

        ''' <summary>
        ''' Returns the name of active profile for the solution. 
        ''' </summary>
        Friend Function GetActiveProfileName() As String
            Dim text As String = ProfileProvider.ReadMetadata("activeProfile")
            'if profile has not been saved yet then name is empty
            If String.IsNullOrEmpty(text) Then
                ' Callers always get a usable name, even before anything has been saved.
                text = DefaultProfileName
            End If
            Return text
        End Function

        ''' <summary>
        ''' Sets the name of active profile for the solution. 
        ''' </summary>
        Friend Sub SetActiveProfileName(ByVal profileName As String)
            ' The value is written only when it differs, so an unchanged name leaves the storage
            ' untouched.
            If ProfileProvider.ReadMetadata("activeProfile") <> profileName Then
                ProfileProvider.WriteMetadata("activeProfile", profileName)
            End If
        End Sub

        Friend Function GetProfileNames() As LineList
            Return LineList.From(ProfileProvider.GetAllProfileNames())
        End Function

        Friend Function ProfileExists(ByVal profileName As String) As Boolean
            For Each text As String In GetProfileNames()
                ' String.Equals compares case-sensitively, so names differing only in case are
                ' distinct.
                If text.Equals(profileName) Then
                    Return True
                End If
            Next

            Return False
        End Function

        Private Sub WriteProfile(ByVal provider As IProfileProvider, ByVal profile As SolutionProfile)
            Try
                ' The project list is refreshed against the current solution before writing.
                ' Errors are passed on, so SaveProfile reports a failure. The saved profile
                ' also becomes the active one.
                profile.RefreshProjects(Solution)
                provider.Write(profile)
                provider.WriteMetadata("activeProfile", profile.ProfileName)
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Reads the profile with the provided name from the file to profile.
        ''' </summary>
        Private Sub ReadProfile(ByVal provider As IProfileProvider, ByVal profileName As String, ByVal profile As SolutionProfile)
            '1. solution profile from the file
            provider.Read(profile, profileName, False)
            '2. project profile common to the whole solution
            Dim commonSettings As New CommonProjectSettings(Project, provider)
            ' Order matters: the solution profile is read first, then the common project profile,
            ' then its projects are refreshed.
            commonSettings.LoadProfileWithoutContext(profileName, profile.CommonProjectProfile)

            '3. refresh the projects of the solution profile
            profile.RefreshProjects(Solution)
        End Sub

        Private Sub ResetProjects(ByVal profile As SolutionProfile)
            Try
                profile.ResetProjects(Solution)
            Catch
            End Try
        End Sub

    End Class
End Namespace
