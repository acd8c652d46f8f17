' Runs a dialog that creates a new solution profile as a copy of an existing one, and can also
' create matching project profiles. On load, the source list is filled with "default" first,
' followed by the other profile names in sorted order. On OK, the new solution profile is loaded
' from the chosen source, renamed and saved. If the checkbox is ticked, each project in the
' settings is then given a profile of the same name and is mapped to it. The read-only properties
' keep what the user entered, so the caller can read it after the dialog closes.
Namespace Settings.Gui
Friend Class NewSolutionProfile

    Friend ReadOnly Property Settings() As SettingsManager
        Get
            Return _settings
        End Get
    End Property
    Private _settings As SettingsManager

    Friend ReadOnly Property ProfileName() As String
        Get
            Return _profileName
        End Get
    End Property
    ''' <summary>
    ''' Stays empty until OK is pressed, and then holds the trimmed text even when no profile gets
    ''' created.
    ''' </summary>
    Private _profileName As String = String.Empty

    Friend ReadOnly Property CreateProjectProfiles() As Boolean
        Get
            Return _createProjectProfiles
        End Get
    End Property
    Private _createProjectProfiles As Boolean = False

    Public Sub New(ByVal settings As SettingsManager)
        MyBase.New()
        InitializeComponent()
        _settings = settings
        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)
    End Sub

    Private Sub NewSolutionProfile_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim alist As New ArrayList
            ' "default" is skipped here so it appears once, at the top. For example, the names
            ' {"b","default","a"} are listed as default, a, b.
            For Each s As String In Settings.SolutionStore.GetProfileNames()
                If s = "default" Then
                    Continue For
                Else
                    alist.Add(s)
                End If
            Next
            alist.Sort()
            CopyFromComboBox.Items.Clear()
            CopyFromComboBox.Items.Add("default")
            For i As Integer = 0 To alist.Count - 1
                CopyFromComboBox.Items.Add(alist(i))
            Next
            ' Any failure while filling the list is ignored, which can leave the combo box empty.
            CopyFromComboBox.SelectedItem = "default"

        Catch
        End Try
    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Try
            Me.Close()
        Catch
        End Try
    End Sub

    Private Sub OkBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkBtn.Click
        Try
            _profileName = Me.ProfileTextBox.Text.Trim()
            _createProjectProfiles = Me.CreateProjProfileCheckBox.Checked

            ' An empty name or the name "default" creates nothing, but the dialog still closes at
            ' the end.
            If ProfileName.Length <> 0 AndAlso ProfileName <> "default" Then

                ' Create new solution profile definition
                Dim newProfile As New SolutionProfile
                ' The new profile starts as a copy of the source and is renamed before it is
                ' saved, so the source profile itself is left unchanged.
                Settings.SolutionStore.LoadProfile(CopyFromComboBox.Text, newProfile)
                newProfile.ProfileName = ProfileName
                Settings.SolutionStore.SaveProfile(newProfile)

                ' Create new project profile definitions
                If CreateProjectProfiles Then
                    For Each projMgr As ProjectSettings2 In Settings.ProjectSettingsData.Values
                        Dim prj As EnvDTE.Project = projMgr.Project
                        Dim profile As New ProjectProfile
                        Dim included As Boolean
                        included = True
                        ' If a project profile with this name already exists, it is kept as it is,
                        ' and only the solution's mapping to it is updated.
                        If Not projMgr.ProfileExists(ProfileName) Then
                            Dim sourceProfileName As String = "default"
                            Try
                                ' The project profile this solution profile maps the project to is
                                ' copied. If that lookup throws, the copy is taken from "default".
                                sourceProfileName = newProfile.GetProjectInfo(prj).ProfileName
                            Catch ex As Exception
                            End Try
                            projMgr.LoadProfile(sourceProfileName, profile)
                            profile.ProfileName = ProfileName
                            projMgr.SaveProfile(profile)
                        End If
                        Try
                            ' If no project info can be read, the project is treated as included.
                            included = newProfile.GetProjectInfo(prj).Included
                        Catch ex As Exception
                        End Try
                        newProfile.SetProjectInfo(prj, ProfileName, included)

                    Next

                    ' A second save is needed because SetProjectInfo only changed newProfile in
                    ' memory after the first save.
                    Settings.SolutionStore.SaveProfile(newProfile)
                End If

            End If

            Me.Close()
        Catch ex As Exception
            ' The dialog stays open on error, and anything already saved stays saved, which is why
            ' the message says the profile is only partly created.
            System.Windows.Forms.MessageBox.Show(Me, "The profile could not be created completely: " & ex.Message, Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

End Class
End Namespace
