' Dialog that creates a new project profile by copying an existing one, optionally also
' registering it in a solution profile of the same name. On load, the copy-from list shows
' "default" first, followed by the other profile names sorted. On OK, the entered name is trimmed
' and, unless it is empty or "default", the source profile is loaded, renamed and saved under that
' name. Callers can read EnteredProfileName and CreateSolutionProfile after the dialog closes.
Imports Zalnolor.VSdocman.Settings

Namespace Settings.Gui
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Friend Class NewProjectProfile
    Inherits System.Windows.Forms.Form

    Public Sub New(settingsMgr As SettingsManager, proj As EnvDTE.Project)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Settings = settingsMgr
        m_proj = proj
        ' Project settings are resolved once for the given project and used by both the load and
        ' OK handlers.
        m_projSettingsMgr = settingsMgr.GetProjectSettings(proj)

        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)
    End Sub

    Private ReadOnly Property m_projSettingsMgr() As ProjectSettings2
    Friend ReadOnly Property Settings() As SettingsManager
    Private ReadOnly Property m_proj() As EnvDTE.Project

    Private m_enteredProfileName As String = String.Empty
    Private m_createSolutionProfile As Boolean = False

    Friend ReadOnly Property EnteredProfileName() As String
        Get
            Return m_enteredProfileName
        End Get
    End Property

    Friend ReadOnly Property CreateSolutionProfile() As Boolean
        Get
            Return m_createSolutionProfile
        End Get
    End Property

    Private Sub NewProjectProfile_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'Collect the existing profiles
            Dim arr As New ArrayList
            ' The reserved "default" is skipped here and added separately, so it stays at the top
            ' regardless of the sort.
            For Each profile As String In m_projSettingsMgr.GetProfileNames
                If profile = "default" Then
                    Continue For
                End If
                arr.Add(profile)
            Next
            arr.Sort()

            'Copy from
            CopyFromComboBox.Items.Clear()
            CopyFromComboBox.Items.Add("default")
            For i As Integer = 0 To arr.Count - 1
                CopyFromComboBox.Items.Add(arr(i))
            Next

            ' Preselecting "default" means OK copies from it unless the user picks another
            ' profile.
            CopyFromComboBox.SelectedItem = "default"
        Catch
        End Try
    End Sub

    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click
        Try
            Me.Close()
        Catch
        End Try
    End Sub

    Private Sub OkBtn_Click(sender As Object, e As EventArgs) Handles OkBtn.Click
        Try
            ' Both values are stored before the name is checked, so the properties report what was
            ' entered even when nothing is created.
            m_enteredProfileName = ProfileTextBox.Text.Trim
            m_createSolutionProfile = CreateSolProfileCheckBox.Checked
            ' An empty name and the reserved "default" both skip creation, and the dialog still
            ' closes below.
            If Me.EnteredProfileName.Length = 0 Then
            ElseIf Me.EnteredProfileName <> "default" Then
                'not the reserved profile name
                Dim solProfile As SolutionProfile
                Dim profile As New ProjectProfile
                ' CopyFromComboBox.Text names the source profile, whose settings are loaded into
                ' the new object and then saved under the entered name.
                m_projSettingsMgr.LoadProfile(CopyFromComboBox.Text, profile)
                profile.ProfileName = Me.EnteredProfileName
                m_projSettingsMgr.SaveProfile(profile)

                'Create the solution profile, if required
                If CreateSolProfileCheckBox.Checked Then
                    solProfile = New SolutionProfile
                    ' An existing solution profile with this name is loaded and extended;
                    ' otherwise a new one is first reset with the solution's projects. In both
                    ' cases the current project is then mapped to the new profile name before
                    ' saving.
                    If Not Me.Settings.SolutionStore.ProfileExists(Me.EnteredProfileName) Then
                        'if solution profile named as the project profile doesn't exist, then create it
                        solProfile.ResetProjects(m_proj.DTE.Solution)
                    Else
                        Me.Settings.SolutionStore.LoadProfile(Me.EnteredProfileName, solProfile)
                    End If
                    solProfile.SetProjectInfo(m_proj, Me.EnteredProfileName, True)
                    Me.Settings.SolutionStore.SaveProfile(solProfile)
                End If
            End If

            ' Close is inside the Try, so on any error the dialog stays open and the error is
            ' shown to the user.
            Me.Close()
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Me, ex.Message, Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub
End Class
End Namespace
