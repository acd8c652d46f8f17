' A dialog for choosing the active solution profile and, within it, which profile each project
' uses and whether that project is included. The list view has one row per project from
' Settings.ProjectSettingsData: the project object is in Tag, its profile name is in the second
' column, and inclusion is the check box. fillProfile and loadProjectInfo copy data between those
' rows and a SolutionProfile. Both combo boxes are rebuilt with "default" first, the other names
' sorted, and then the "<New...>" and "<Remove...>" entries, which open dialogs instead of
' selecting a profile. Two Boolean flags silence the change handlers while the code itself refills
' a combo. The rows are saved under the shown profile when the profile combo gains focus and when
' Close is clicked.
Option Strict On

Imports System.Windows.Forms
Imports EnvDTE
Imports Zalnolor.VSdocman.Settings

Namespace Settings.Gui
    Friend Class ProfileManager

        ' settings
        Friend ReadOnly Property Settings() As SettingsManager
            Get
                Return m_settings
            End Get
        End Property

        ' current project (must be initialized)
        Private ReadOnly Property CurrentProject() As EnvDTE.Project
            Get
                Try
                    ' With no selected row, SelectedItems(0) throws and the Catch turns that into
                    ' Nothing, so callers get Nothing instead of an exception.
                    Return CType(ProjectListView.SelectedItems(0).Tag, EnvDTE.Project)
                Catch
                    Return Nothing
                End Try
            End Get
        End Property

#Region "Column separators"

        ' settings
        Dim m_settings As SettingsManager

        ' value representing options of settings profiles
        Private m_strNewNode As String = "<New...>"
        Private m_strRemNode As String = "<Remove active profile>"
        ''' <summary>
        ''' Both combo boxes use this as the entry that opens a remove dialog, and the change
        ''' handlers compare the selected text against it, so a real profile with this exact name
        ''' would open the dialog instead.
        ''' </summary>
        Private m_strRemovePrjProfiles As String = "<Remove...>"

#End Region

#Region "Contructor"

        Public Sub New(ByVal settings As SettingsManager)
            InitializeComponent()
            m_settings = settings
            ' The font and DPI adjustments run after InitializeComponent, so the controls they act
            ' on already exist.
            FormFontAndScaleFixer.FixFont(Me)
            FormFontAndScaleFixer.FixDpiScale(Me)
        End Sub

#End Region

#Region "Form events"

        Private Sub ProfileManager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Any failure here is swallowed so the form still opens, including Items(0) in
            ' loadProjectInfo when there are no project rows.
            Try
                ' set help namespace
                HelpProvider.HelpNamespace = HelpSettings.HelpFileName

                ' init profile combobox
                loadActiveSolutionProfile()
                ActiveProfileComboBox.Focus()
            Catch
            End Try
        End Sub

        ' fill solution profiles and load project info of the active profile
        Private Sub loadActiveSolutionProfile()
            initSolutionProfiles()
            Dim activeProfile As New SolutionProfile
            ' An empty SolutionProfile is filled from the store under the stored active name, and
            ' loadProjectInfo then reads each project's entry from it.
            Settings.SolutionStore.LoadProfile(Settings.SolutionStore.GetActiveProfileName(), activeProfile)
            loadProjectInfo(activeProfile)
        End Sub

        ' help button has been clicked
        Private Sub HelpBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpBtn.Click
            Try
                ' show help requested by apllication
                Help.ShowHelp(Me, HelpProvider.HelpNamespace, HelpProvider.GetHelpKeyword(Me))
            Catch
            End Try
        End Sub

        ' close button is clicked
        Private Sub CloseBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseBtn.Click
            ' Saving comes before Close, so if saving throws, the Catch skips Close and the form
            ' stays open.
            Try
                ' save selected active profile plus included projects
                saveProjectProfiles()

                ' close form
                Close()
            Catch
            End Try
        End Sub

#End Region

#Region "Solution profiles"

        ''' <summary>
        ''' Loading the stored profile first keeps whatever it holds beyond the shown rows.
        ''' fillProfile then overwrites each listed project's name and inclusion, and the result is
        ''' saved under the combo's current text.
        ''' </summary>
        Private Sub saveProjectProfiles()
            Dim newProfile As New SolutionProfile
            Settings.SolutionStore.LoadProfile(ActiveProfileComboBox.Text, newProfile)
            fillProfile(newProfile)
            newProfile.ProfileName = ActiveProfileComboBox.Text
            Settings.SolutionStore.SaveProfile(newProfile)
        End Sub

        ''' <summary>
        ''' Rebuilds the rows from stored data, which discards any unsaved check box or profile-name
        ''' edits. It then selects the first row, which needs at least one project, and fills the
        ''' per-project combo for that row.
        ''' </summary>
        Private Sub loadProjectInfo(ByVal solutionProfile As SolutionProfile)
            Dim listItem As ListViewItem
            ProjectListView.Items.Clear()
            For Each projSettings As ProjectSettings2 In Settings.ProjectSettingsData.Values
                Dim project As Project = projSettings.Project
                Dim projInfo As SolutionProfile.ProjectInfo = solutionProfile.GetProjectInfo(project)
                listItem = ProjectListView.Items.Add(DteProjectHelper.GetFolderName(project.Name))
                listItem.SubItems.Add(projInfo.ProfileName)
                listItem.Checked = projInfo.Included
                ' Tag keeps the project so that CurrentProject and fillProfile can map a row back
                ' to it.
                listItem.Tag = project
            Next
            ProjectListView.Items(0).Selected = True
            ProjectListView.Select()
            initProjectProfilesCombo()
        End Sub

        ''' <summary>
        ''' Writes each row back in the same layout that loadProjectInfo uses: column 1 is the
        ''' profile name and the check box is the inclusion flag.
        ''' </summary>
        Private Sub fillProfile(ByVal solutionProfile As SolutionProfile)
            Dim project As Project
            For Each item As ListViewItem In Me.ProjectListView.Items
                project = CType(item.Tag, Project)
                solutionProfile.SetProjectInfo(project, item.SubItems(1).Text, item.Checked)
            Next
        End Sub

        ''' <summary>
        ''' Set while initProjectProfilesCombo fills the per-project combo and selects in it, so
        ''' that ActiveProjectProfileChanged ignores the changes this causes.
        ''' </summary>
        Private m_bIsInProjectProfilesIniting As Boolean = False
        ''' <summary>
        ''' The same guard, used by initSolutionProfiles and the solution combo's
        ''' SelectedIndexChanged handler.
        ''' </summary>
        Private m_bIsInSettingsIniting As Boolean = False

#End Region

#Region "Project profiles"

        ' init project profiles combo
        Private Sub initProjectProfilesCombo()

            ' The flag is cleared after the Try block, so a failure while filling still leaves the
            ' handler enabled again.
            m_bIsInProjectProfilesIniting = True
            Try
                ' get project profile
                Dim projectSettings As ProjectSettings2 = Settings.GetProjectSettings(CurrentProject)

                ' fill combo with project profiles
                Dim profiles As New ArrayList
                ' "default" is skipped here and added once at the top, so it always heads the list
                ' whatever its sort position.
                For Each profile As String In projectSettings.GetProfileNames()
                    ' skip <<default>>
                    If profile = "default" Then
                        Continue For
                    End If
                    profiles.Add(profile)
                Next
                ' For example, the names zeta, default, alpha give the order default, alpha, zeta,
                ' <New...>, <Remove...>.
                profiles.Sort()
                ProjectListView.ProfilesComboBox.Items.Clear()
                ProjectListView.ProfilesComboBox.Items.Add("default")
                For i As Int32 = 0 To profiles.Count - 1
                    ProjectListView.ProfilesComboBox.Items.Add(profiles(i))
                Next
                ProjectListView.ProfilesComboBox.Items.Add(m_strNewNode)
                ProjectListView.ProfilesComboBox.Items.Add(m_strRemovePrjProfiles)

                ' set current project profile selected
                Dim strProjectProfile As String = ProjectListView.SelectedItems(0).SubItems(1).Text
                ' If a row's profile name is not among the project's profiles, the combo shows
                ' "default", but the row text itself is left unchanged.
                If Not ProjectListView.ProfilesComboBox.Items.Contains(strProjectProfile) Then
                    ProjectListView.ProfilesComboBox.SelectedItem = "default"
                Else
                    ProjectListView.ProfilesComboBox.SelectedItem = strProjectProfile
                End If
            Catch
            End Try
            m_bIsInProjectProfilesIniting = False
        End Sub

        ' project context has been changed
        Private Sub ActiveProjectProfileChanged(ByVal sender As Object, _
                                ByVal e As EventArgs, ByVal oldProfileName As String) Handles ProjectListView.SelectedProfileChanged
            If m_bIsInProjectProfilesIniting Then
                Exit Sub
            End If
            Try
                ' Only the two special entries act here, and any other item falls to Case Else and
                ' does nothing in this handler.
                Select Case CStr(ProjectListView.ProfilesComboBox.SelectedItem)
                    Case m_strNewNode
                        ' create new project context
                        Dim newp As New NewProjectProfile(Settings, CurrentProject)

                        ' reload project settings
                        newp.ShowDialog()
                        ' An empty entered name is treated as cancel. Reloading from the store
                        ' takes the combo off "<New...>" and restores the stored rows, which drops
                        ' unsaved row edits.
                        If newp.EnteredProfileName.Length = 0 Then
                            loadActiveSolutionProfile()
                            Exit Sub
                        End If

                        ' change selection
                        ProjectListView.SelectedItems(0).SubItems(1).Text = newp.EnteredProfileName

                        ' no "copy as..."?
                        If Not newp.CreateSolutionProfile Then
                            ' Without CreateSolutionProfile only this row changed, so rebuilding
                            ' this combo is enough, and it then lists and selects the new name.
                            initProjectProfilesCombo()
                            Exit Sub
                            ' "copy as..." has been used so reload 
                            ' form data from dialog properties 
                        Else
                            ' With CreateSolutionProfile the whole form is reloaded from the store
                            ' instead, which also replaces the row text that was just set.
                            loadActiveSolutionProfile()
                            Exit Sub
                        End If
                    Case m_strRemovePrjProfiles

                        ' delete profile
                        Dim remp As New RemoveProjectProfile(Settings.GetProjectSettings(CurrentProject))
                        remp.ShowDialog()

                        ' The row gets back oldProfileName, the value it had before "<Remove...>"
                        ' was chosen. The combo is then rebuilt from the profiles that remain and
                        ' shows "default" if that name was removed.
                        ProjectListView.SelectedItems(0).SubItems(1).Text = oldProfileName
                        initProjectProfilesCombo()
                    Case Else
                End Select
            Catch
            End Try
        End Sub

#End Region


        Private Sub initSolutionProfiles()
            ' Guard flag, cleared after the Try block whether or not filling succeeded.
            m_bIsInSettingsIniting = True
            Try
                ' get solution profile list
                Dim solutionProfileNames As LineList = Settings.SolutionStore.GetProfileNames()

                ' fill combo with solution profiles
                Dim profiles As New ArrayList
                ' Same ordering as the project combo: "default" first, the rest sorted, then the
                ' two special entries.
                For Each profile As String In solutionProfileNames
                    If profile = "default" Then
                        Continue For
                    End If
                    profiles.Add(profile)
                Next
                profiles.Sort()

                ' add all values 
                Me.ActiveProfileComboBox.Items.Clear()
                Me.ActiveProfileComboBox.Items.Add("default")
                For i As Int32 = 0 To profiles.Count - 1
                    Me.ActiveProfileComboBox.Items.Add(profiles(i))
                Next
                Me.ActiveProfileComboBox.Items.Add(m_strNewNode)
                Me.ActiveProfileComboBox.Items.Add(m_strRemovePrjProfiles)

                ' set current solution profile selected
                Dim strActiveProfile As String = Settings.SolutionStore.GetActiveProfileName()
                ' If the stored active name is not in the list, the combo falls back to "default"
                ' and the stored name is left as it is.
                If Me.ActiveProfileComboBox.Items.Contains(strActiveProfile) Then
                    Me.ActiveProfileComboBox.SelectedItem = strActiveProfile
                Else
                    Me.ActiveProfileComboBox.SelectedItem = "default"
                End If
            Catch
            End Try
            m_bIsInSettingsIniting = False
        End Sub

        ' changed selected solution profile
        Private Sub SolutionProfileComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActiveProfileComboBox.SelectedIndexChanged
            ' Skips the changes made while initSolutionProfiles refills this combo; without this,
            ' the loadActiveSolutionProfile calls below would trigger this handler again.
            If m_bIsInSettingsIniting Then
                Exit Sub
            End If
            Try
                Select Case CStr(ActiveProfileComboBox.SelectedItem)
                    Case m_strNewNode
                        ' create new solution context
                        Dim newSP As New NewSolutionProfile(m_settings)
                        newSP.ShowDialog()
                        ' Both outcomes end in the same reload, which rebuilds the combo so
                        ' "<New...>" does not stay selected.
                        If newSP.ProfileName.Length = 0 Then
                            loadActiveSolutionProfile()
                            Exit Sub
                        End If
                        loadActiveSolutionProfile()

                    Case m_strRemovePrjProfiles
                        ' delete profile
                        Dim rsp As New RemoveSolutionProfile(Settings.SolutionStore)
                        rsp.ShowDialog()

                        ' Reloading after removal refills the combo and selects the stored active
                        ' profile, or "default" if that profile is gone.
                        loadActiveSolutionProfile()
                    Case Else
                        ' load project info
                        Settings.SolutionStore.SetActiveProfileName(ActiveProfileComboBox.Text)
                        ' The chosen name is stored as active before the reload because
                        ' loadActiveSolutionProfile reads the active name from the store, not from
                        ' the combo.
                        loadActiveSolutionProfile()
                End Select
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Entering the combo saves the rows under the profile it still shows, before a new
        ''' selection replaces the rows through a reload.
        ''' </summary>
        Private Sub ActiveProfileComboBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActiveProfileComboBox.Enter
            Try
                saveProjectProfiles()
            Catch
            End Try

        End Sub
        ''' <summary>
        ''' Each change of row selection rebuilds the project combo for the selected row's project
        ''' and selects that row's profile.
        ''' </summary>
        Private Sub ProjectListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProjectListView.SelectedIndexChanged
            Try
                ' change project profile combobox selection
                initProjectProfilesCombo()
            Catch
            End Try
        End Sub
    End Class
End Namespace
