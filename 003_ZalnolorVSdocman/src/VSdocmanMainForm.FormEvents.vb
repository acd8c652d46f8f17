' Moves settings between the settings state and this dialog's controls, and starts documentation
' builds from the current settings. InitializeForProject creates the settings manager and copies
' the add-in's project profile into _selectedProfile. LoadPreferencesIntoControls and
' LoadProfileIntoControls push the preferences and that profile into the controls, and
' ReadPreferencesFromControls and QuerySingleProjectProfileAndSave read them back. The save
' helpers run before every compile, before each profile switch, on OK and when closing, so the
' stores hold what the user sees. The compile handlers load one project profile per included
' project plus the active solution profile and pass them to Dispatcher.CompileProjectList, while
' the _populating flags keep the profile combos' change handlers quiet during list rebuilds.
Option Strict Off
Option Explicit On 

Imports EnvDTE
Imports Zalnolor.VSdocman.Settings

Partial Friend Class VSdocmanMainForm
    Inherits System.Windows.Forms.Form

#Region "Form events"

    'handles form closing
    Private Sub VSdocmanMainForm_FormClosing(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Any exception in the closing sequence is swallowed, so the form still closes when saving
        ' fails; only a Cancel answer in the confirmation dialog keeps it open.
        Try
            'save progam settings
            SaveWindowLayout()
            ' An OK result means cmdOK_Click has already saved, applied and deleted temporary
            ' files, so this branch runs only for Cancel, the close box and other close paths.
            If Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then
                ' Writing the controls into the stores first lets IsModified see edits made in the
                ' controls since the last save.
                SaveSolutionSettings()
                SaveProjectSettings()
                SaveAllSettings()

                ' When nothing is modified no dialog appears and the temporary files are deleted
                ' at once.
                If SettingsState.IsModified() Then
                    'ask user: save or not
                    Dim frm As New Settings.SaveCompleteSettingsDialog(SettingsState)
                    Select Case frm.ShowDialog()
                        ' No discards the pending changes: nothing is applied, but the temporary
                        ' files are still deleted below.
                        Case System.Windows.Forms.DialogResult.No
                            'do nothing
                        Case System.Windows.Forms.DialogResult.Cancel
                            ' Setting e.Cancel keeps the form open, and returning here also skips
                            ' DeleteTemporaryFiles, so the temporary files stay in place while the
                            ' form remains open.
                            e.Cancel = True
                            Exit Sub
                        Case System.Windows.Forms.DialogResult.Yes
                            ' Yes commits the pending changes before the temporary files are
                            ' removed.
                            SettingsState.ApplyChanges()
                    End Select
                End If
                ' Reached after No, after Yes, or when nothing was modified.
                SettingsState.DeleteTemporaryFiles()
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Stores this form's layout through ProfileSettings together with the DTE object; FormClosing
    ''' calls it before testing DialogResult, so the layout is saved on every close, OK included.
    ''' </summary>
    Private Sub SaveWindowLayout()
        ProfileSettings.SaveMainWindowLayout(Dte, Me)
    End Sub

    ''' <summary>
    ''' Counterpart of SaveWindowLayout, restoring the layout from the same DTE and form arguments.
    ''' </summary>
    Private Sub LoadWindowLayout()
        ProfileSettings.LoadMainWindowLayout(Dte, Me)
    End Sub

    ''' <summary>
    ''' The registration dialog is modal; the button hides only when EditorBusyState reports
    ''' registration afterwards, so closing the dialog without registering leaves it visible.
    ''' </summary>
    Private Sub RegisterBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RegisterBtn.Click

        Try
            Dim frm As New RegisterDlg()
            frm.ShowDialog()

            If EditorBusyState.IsRegistered() Then
                RegisterBtn.Visible = False
            End If

        Catch
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles Button1.Click

        Try
            Dim frm As New About()
            frm.ShowDialog()
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Compiles only the current project; settings are saved first so the profiles loaded below
    ''' match what the controls show.
    ''' </summary>
    Private Sub CompileButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CompileButton.Click

        Try
            ' The busy state is set before any saving or compiling begins.
            EditorBusyState.SetBusy(True)
            SaveAllSettings()
            SaveSolutionSettings()
            SaveProjectSettings()

            'compile project only - create one collection with one item
            Dim projList As New ProjectCollection()
            ' The collection holds just CurrentProject, so the loop below runs once.
            projList.Add(CurrentProject, Nothing, Nothing, Nothing)
            Dim prjProfiles As New List(Of ProjectProfile)
            For Each prj As EnvDTE.Project In projList
                Dim prjProf As New ProjectProfile
                ' The profile is loaded from CurrentProjectSettings under the name
                ' GetProjectProfileName returns, which is "default" when the lookup throws.
                CurrentProjectSettings.LoadProfile(GetProjectProfileName(CurrentProject), prjProf)
                prjProfiles.Add(prjProf)
            Next
            Dim solProfile As New SolutionProfile
            ' The active solution profile supplies the solution-wide options for the build.
            SettingsState.SolutionStore.LoadProfile(SettingsState.SolutionStore.GetActiveProfileName(), solProfile)
            ' The third argument is False here and in CompileSoluButton_Click, and True only in
            ' CompileSoluToOneButton_Click.
            Dispatcher.CompileProjectList(prjProfiles, solProfile, False, SettingsState.CurrentPreferences)
            ' Brings the form back to the front once the dispatch call returns.
            Me.Activate()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Compiles each project the active solution profile includes, each with the project profile
    ''' the solution assigns to it.
    ''' </summary>
    Private Sub CompileSoluButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CompileSoluButton.Click

        Try
            EditorBusyState.SetBusy(True)
            SaveAllSettings()
            SaveSolutionSettings()
            SaveProjectSettings()
            'compile project in the solution
            Dim solProfile As New SolutionProfile
            SettingsState.SolutionStore.LoadProfile(SettingsState.SolutionStore.GetActiveProfileName(), solProfile)
            Dim projList As ProjectCollection
            ' GetIncludedProjects filters Dte.Solution through the solution profile, so excluded
            ' projects get no profile and are not passed to the dispatcher.
            projList = solProfile.GetIncludedProjects(Dte.Solution)
            Dim prjProfiles As New List(Of ProjectProfile)
            For Each prj As EnvDTE.Project In projList
                Dim prjProf As New ProjectProfile
                ' Each project has its own settings store from SettingsState, and the profile name
                ' comes from the solution's per-project info; for example one project may use
                ' "default" while another uses a differently named profile.
                Dim dta As ProjectSettings2 = SettingsState.GetProjectSettings(prj)
                dta.LoadProfile(solProfile.GetProjectInfo(prj).ProfileName, prjProf)
                prjProfiles.Add(prjProf)
            Next
            Dispatcher.CompileProjectList(prjProfiles, solProfile, False, SettingsState.CurrentPreferences)
            Me.Activate()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Single-output build of the whole solution, run only after the user confirms the property
    ''' selection in ConfirmCompileSolutionToSingleDlg.
    ''' </summary>
    Private Sub CompileSoluToOneButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CompileSoluToOneButton.Click

        Try
            EditorBusyState.SetBusy(True)
            SaveAllSettings()
            SaveSolutionSettings()
            SaveProjectSettings()

            Dim solProfile As New SolutionProfile
            SettingsState.SolutionStore.LoadProfile(SettingsState.SolutionStore.GetActiveProfileName(), solProfile)

            Dim frm As New ConfirmCompileSolutionToSingleDlg(Me.CurrentProject, SettingsState)

            'init selected props
            frm.SelectedPropertyNames = New List(Of String)(solProfile.CommonProjectProfile.SelectedProperties)

            ' Only OK continues; any other result ends the handler without compiling, and if the
            ' dialog asked to edit the common settings the solution store's project is selected
            ' first.
            Select Case frm.ShowDialog()
                Case System.Windows.Forms.DialogResult.OK
                Case Else
                    If frm.EditCommonRequested Then
                        'select current project
                        ApplyProjectSelection(SettingsState.SolutionStore.Project)
                    End If
                    Exit Sub
            End Select

            'get the settings back from confirm dlg
            SettingsState.SolutionStore.LoadProfile(SettingsState.SolutionStore.GetActiveProfileName(), solProfile)
            solProfile.CommonProjectProfile.SelectedProperties = frm.SelectedPropertyNames
            SettingsState.SolutionStore.SaveProfile(solProfile)

            'we need all projects in the solution for compiler
            Dim projList As ProjectCollection
            ' The included projects are read after the save, from the profile that now holds the
            ' confirmed properties.
            projList = solProfile.GetIncludedProjects(Dte.Solution)
            Dim prjProfiles As New List(Of ProjectProfile)
            For Each prj As EnvDTE.Project In projList
                Dim prjProf As New ProjectProfile
                Dim dta As ProjectSettings2 = SettingsState.GetProjectSettings(prj)
                dta.LoadProfile(solProfile.GetProjectInfo(prj).ProfileName, prjProf)
                prjProfiles.Add(prjProf)
            Next
            ' True is passed only from this handler.
            Dispatcher.CompileProjectList(prjProfiles, solProfile, True, SettingsState.CurrentPreferences)
            Me.Activate()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Writes the controls into the stores, applies pending changes and deletes temporary files,
    ''' then closes with DialogResult OK so FormClosing skips its save-and-ask branch.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click

        Try
            'save current profile
            SaveSolutionSettings()
            SaveProjectSettings()
            SaveAllSettings()
            'save preferences
            SettingsState.ApplyChanges()
            SettingsState.DeleteTemporaryFiles()

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Setting DialogResult to Cancel before closing makes FormClosing still save the controls and
    ''' ask whether to keep modified settings.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click

        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Loads the active solution profile and saves it back without changing it in between.
    ''' </summary>
    Private Sub SaveSolutionSettings()
        Dim solProfile As New SolutionProfile
        SettingsState.SolutionStore.LoadProfile(SettingsState.SolutionStore.GetActiveProfileName(), solProfile)
        SettingsState.SolutionStore.SaveProfile(solProfile)
    End Sub

    ''' <summary>
    ''' With no current project there is nothing to save; otherwise the controls are read into
    ''' _selectedProfile and that profile is saved into the current project's settings store.
    ''' </summary>
    Private Sub SaveProjectSettings()
        If CurrentProject Is Nothing Then
            Exit Sub
        End If
        QuerySingleProjectProfileAndSave()
        CurrentProjectSettings.SaveProfile(_selectedProfile)
    End Sub

    ''' <summary>
    ''' Reads the preference controls into CurrentPreferences and then writes the whole preferences
    ''' object to the preferences file.
    ''' </summary>
    Private Sub SaveAllSettings()
        ReadPreferencesFromControls()
        ProfileSettings.SavePreferencesToFile(SettingsState.PreferencesFilePath, SettingsState.CurrentPreferences)
    End Sub

    Private Sub ReadPreferencesFromControls()
        ' On Error Resume Next makes each assignment independent: a failing control read skips to
        ' the next line instead of ending the method.
        On Error Resume Next

        '***VSdocman - Comment Editor***
        Dim pref As Zalnolor.VSdocman.Settings.Preferences = Me.SettingsState.CurrentPreferences

        ' Four radio buttons map to OutputFormat values; when none of the first three is checked
        ' the value is Pdf, which LoadPreferencesIntoControls shows as RadioButton2.
        If RadioButton1.Checked Then
            pref.commentStyleRecognize = OutputFormat.Default
        ElseIf RadioButton4.Checked Then
            pref.commentStyleRecognize = OutputFormat.Html
        ElseIf RadioButton3.Checked Then
            pref.commentStyleRecognize = OutputFormat.Chm
        Else
            pref.commentStyleRecognize = OutputFormat.Pdf
        End If

        'user tags may be changed, even if the tag editor dialog is not opened
        'so always load its content from control when changing tab
        pref.xmlCommentLinePrefixVb = pref.xmlCommentLinePrefixVb
        pref.xmlCommentLinePrefixCsharp = pref.xmlCommentLinePrefixCsharp
        pref.UserTags = Me.UserTagCollectionEditor1.TagCollection

        ' The sign of wordWrapLength records the checkbox: 80 with the box checked is stored as 80
        ' and unchecked as -80; loading takes the box from the sign and the number from Math.Abs,
        ' so 0 reads back unchecked.
        If CheckBox38.Checked Then
            pref.wordWrapLength = Convert.ToInt32(NumericUpDown1.Value)
        Else
            pref.wordWrapLength = Convert.ToInt32(-NumericUpDown1.Value)
        End If

        ' Stored as the integer 1 or 0; loading tests for exactly 1.
        If CheckBox39.Checked Then
            pref.autoInsertEol = 1
        Else
            pref.autoInsertEol = 0
        End If

        pref.HighlightRegionBorderColor = BorderColorBtn.BackColor
        pref.HighlightRegionNoneditableBgColor = BgColorButton.BackColor
        pref.useModalEditor = ModalEditorRadio.Checked
        pref.nonModalEditorAutoUpdate = AutoUpdateCheck.Checked
        pref.nonModalEditorAutoApply = AutoApplyCheck.Checked

        'hxcomp path
        pref.hxcompPath = HxCompBox.Text
        'hhc path
        pref.HhcPath = HhcExeBox.Text

        'Check for updates settings
        pref.checkForUpdatesInterval = Decimal.ToInt32(NumericUpDownDays.Value)
        ' Same sign rule as wordWrapLength: 7 days with automatic checks off is stored as -7.
        If Not CheckBoxAutoUpdates.Checked Then
            pref.checkForUpdatesInterval *= -1
        End If
    End Sub


#End Region

    'called from add-in to init the dialog
    'Once again: This is not a Form.Load event !!!!
    Friend Sub InitializeForProject(ByVal theApplicationObject As EnvDTE.DTE, ByVal currentProjectProfile As ProjectProfile)

        ' Creates the settings manager behind SettingsState, then copies the add-in's profile into
        ' _selectedProfile; both must happen before any control is loaded or any handler reads
        ' settings.
        _settingsState = SettingsManager.Create(theApplicationObject)

        CopyProjectProfile(currentProjectProfile)
    End Sub

    ''' <summary>
    ''' Values are copied into the existing _selectedProfile object rather than replacing it; a
    ''' Nothing source only clears its Project.
    ''' </summary>
    Private Sub CopyProjectProfile(ByVal currentProjectProfile As ProjectProfile)
        'init projectProfile from main sgn
        If Not currentProjectProfile Is Nothing Then

            currentProjectProfile.CopyTo(Me._selectedProfile)
            ' Context is emptied and refilled key by key, so afterwards it holds exactly the
            ' source's entries.
            _selectedProfile.Context.Clear()
            For Each key As Object In currentProjectProfile.Context.Keys
                Me._selectedProfile.Context.Add(key, currentProjectProfile.Context.Item(key))
            Next
        Else
            Me._selectedProfile.Project = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills the controls from _selectedProfile and the profile lists, then enables panes and sets
    ''' header colours by whether a project exists and of which kind.
    ''' </summary>
    Private Sub LoadProfileIntoControls()
        ' With no current project the title lines throw and are skipped, and execution carries on
        ' to the IsNothing test near the end.
        On Error Resume Next

        Dim prj As ProjectProfile = Me._selectedProfile
        PanelProjectOptions.Text = "Project: " & DteProjectHelper.GetFolderName(Me.CurrentProject.Name)
        PanelCompile.Text = "Project: " & DteProjectHelper.GetFolderName(Me.CurrentProject.Name)

        PopulateProjectProfileList()

        ' The project drop-down buttons appear only when more than one project settings store
        ' exists.
        If SettingsState.ProjectSettingsData.Count > 1 Then
            DropDownButtonProjects.Visible = True
            DropDownButtonProjects2.Visible = True
        Else
            DropDownButtonProjects.Visible = False
            DropDownButtonProjects2.Visible = False
        End If

        PopulateSolutionProfileList()

        CheckBox7.Checked = prj.comNonCommented
        CheckBox1.Checked = prj.comPublic
        CheckBox2.Checked = prj.comPrivate
        CheckBox3.Checked = prj.comFriend
        CheckBox4.Checked = prj.comProtected
        CheckBox5.Checked = prj.comProtectedFriend
        CheckBox6.Checked = prj.comObject
        CheckBox14.Checked = prj.comForm
        CheckBox13.Checked = prj.comStdModule
        CheckBox12.Checked = prj.comMethod
        CheckBox11.Checked = prj.comProperty
        CheckBox10.Checked = prj.comEvent
        CheckBox9.Checked = prj.comVariable
        CheckBox22.Checked = prj.comInterface
        CheckBox15.Checked = prj.comStructure
        CheckBox16.Checked = prj.comEnumeration
        CheckBox17.Checked = prj.comDeclare
        CheckBox18.Checked = prj.comDelegate
        CheckBox8.Checked = prj.comConstant
        CheckBox42.Checked = prj.showFormsSeparate
        CheckBox43.Checked = prj.showInherited

        CheckBox21.Checked = prj.comWriteDescription

        PrjNameLabel.Text = "No project opened !"
        PrjNameLabel.Text = DteProjectHelper.GetFolderName(Me.CurrentProject.Name) & " Project:"

        PopulateFilesTree()

        'ExpertControls
        RegexFilterCollectionEditor1.FilterCollection = prj.regexFilters

        ' The constants box is editable only while conditional compilation is chosen.
        If prj.useConditionalCompilation Then
            RadioButton12.Checked = True
            TextBox13.Enabled = True
        Else
            RadioButton13.Checked = True
            TextBox13.Enabled = False
        End If

        TextBox13.Text = prj.conditionalConstants
        HelpTitleBox.Text = prj.helpTitle
        OutputFolderBox.Text = prj.outputPath
        CheckBoxEmptyOutputFolder.Checked = prj.emptyOutputFolder
        TemplatesFolderBox.Text = prj.templateFolder
        RefreshTemplateList()
        ExtFilesFoldertBox.Text = prj.externalFilesFolder

        RefreshLanguageList()

        'Custom topics
        If Not Me._selectedProfile Is Nothing Then
            TopicCollectionEditor1.Initialize(Me.Dte, Me._selectedProfile, SettingsState.CurrentPreferences, prj.customTopics)
        End If

        ' Off selects the pretty-name radio and On the numbered one; any other value leaves both
        ' unchanged, and saving maps the numbered radio back to On and everything else to Off.
        Select Case prj.fileNamingConvention
            Case Toggle.Off
                RadioPrettyFiles.Checked = True
            Case Toggle.On
                RadioNumFiles.Checked = True
        End Select

        ' Values 1 and 2 pick RadioButton10 and RadioButton11; any other value selects
        ' RadioButton9, which saves back as 0.
        Select Case prj.insertSourceGlobal
            Case 1
                RadioButton10.Checked = True
            Case 2
                RadioButton11.Checked = True
            Case Else
                RadioButton9.Checked = True
        End Select
        CheckBox44.Checked = prj.unbreakSourceLines
        CheckBox45.Checked = prj.removeAttributes
        CheckBox46.Checked = prj.generateVbSyntax
        CheckBox47.Checked = prj.generateCsharpSyntax
        CheckBox49.Checked = prj.generateCppSyntax
        CheckBox48.Checked = prj.generateJscriptSyntax

        PlatformsBox.Text = prj.supportedPlatforms
        NetFrameworkBox.Text = prj.supportedNetFramework
        NetFrameworkClientProfileBox.Text = prj.supportedNetFrameworkClientProfile
        PortableClassLibraryBox.Text = prj.supportedPortableClassLibrary
        NetForWindowsStoreAppsBox.Text = prj.supportedNetForWindowsStoreApps
        NetCframeworkBox.Text = prj.supportedNetCompactFramework
        XnaFrameworkBox.Text = prj.supportedXnaFramework
        OtherFrameworksBox.Text = prj.supportedOthers

        ' Low shows unsorted and High by value; any other value shows by name, which saves back as
        ' Medium.
        Select Case prj.enumSorting
            Case Level.Low
                RadioEnumUnsorted.Checked = True
            Case Level.High
                RadioEnumByValue.Checked = True
            Case Else
                RadioEnumByName.Checked = True
        End Select

        FooterBox.Text = prj.pageFooterText
        RootNamespaceBox.Text = prj.rootNamespaceText
        CustVar1Box.Text = prj.customVar1
        CustVar2Box.Text = prj.customVar2
        CustVar3Box.Text = prj.customVar3

        ' Without a project both project panes are disabled and the header colours are left as
        ' they were.
        If IsNothing(Me.CurrentProject) Then
            SetProjectOptionsEnabled(False)
            SetCompilePaneEnabled(False)
            Exit Sub
        Else
            SetProjectOptionsEnabled(True)
        End If

        ' A project whose Kind equals the solution-wide GUID carries solution-wide settings:
        ' compiling is disabled and the panel header turns green, while ordinary projects get
        ' system colours.
        If Me.CurrentProject.Kind = SolutionWideProject.SolutionKindGuid Then
            SetCompilePaneEnabled(False)

            ' Colours change only when the panel uses the Office 2003 navigation bar renderer.
            If TypeOf Me.PanelProjectOptions.Renderer Is ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer Then
                With CType(Me.PanelProjectOptions.Renderer, ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer)
                    .NavigationBarHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.Color.DarkGreen, System.Drawing.Color.Green, -90.0F, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Origin, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
                    .NavigationBarBorder = New ActiproSoftware.Drawing.SimpleBorder(ActiproSoftware.Drawing.SimpleBorderStyle.Solid, System.Drawing.Color.DarkGreen)
                End With
            End If
        Else
            SetCompilePaneEnabled(True)

            'Refresh custom renderer scheme colors
            If TypeOf Me.PanelProjectOptions.Renderer Is ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer Then
                With CType(Me.PanelProjectOptions.Renderer, ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer)
                    .NavigationBarHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.SystemColors.ControlDarkDark, System.Drawing.SystemColors.ControlDark, -90.0F, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Origin, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
                    .ResetNavigationBarBorder()
                End With
            End If
        End If
    End Sub


    ''' <summary>
    ''' Shows the current preferences and the selected project profile in the controls, after
    ''' the preferences were imported or reset.
    ''' </summary>
    Private Sub LoadCurrentProjectProfile()
        LoadPreferencesIntoControls()
        LoadProfileIntoControls()
    End Sub

    ''' <summary>
    ''' The loading half of ReadPreferencesFromControls, with the same sign rules.
    ''' </summary>
    Private Sub LoadPreferencesIntoControls()
        On Error Resume Next

        ' Sign-encoded values are split here: each checkbox comes from the sign and each spinner
        ' from the magnitude.
        Dim pref As Zalnolor.VSdocman.Settings.Preferences = Me.SettingsState.CurrentPreferences
        Select Case pref.commentStyleRecognize
            Case OutputFormat.Default
                RadioButton1.Checked = True
            Case OutputFormat.Html
                RadioButton4.Checked = True
            Case OutputFormat.Chm
                RadioButton3.Checked = True
            Case Else
                RadioButton2.Checked = True
        End Select
        XMLprefixBox.Text = pref.xmlCommentLinePrefixVb
        XMLprefixBoxCs.Text = pref.xmlCommentLinePrefixCsharp
        UserTagCollectionEditor1.TagCollection = pref.UserTags
        CheckBox38.Checked = pref.wordWrapLength > 0
        ' A NumericUpDown throws when the value lies outside its Minimum and Maximum; On Error
        ' Resume Next then skips the line and the previous value stays.
        NumericUpDown1.Value = Math.Abs(pref.wordWrapLength)
        CheckBox39.Checked = pref.autoInsertEol = 1
        BorderColorBtn.BackColor = pref.HighlightRegionBorderColor
        BgColorButton.BackColor = pref.HighlightRegionNoneditableBgColor
        ModalEditorRadio.Checked = pref.useModalEditor
        ' Both editor radios are set, so the modeless one is checked whenever the modal one is
        ' not.
        ModelessEditorRadio.Checked = Not pref.useModalEditor
        AutoUpdateCheck.Checked = pref.nonModalEditorAutoUpdate
        AutoApplyCheck.Checked = pref.nonModalEditorAutoApply
        HxCompBox.Text = pref.hxcompPath
        HhcExeBox.Text = pref.HhcPath
        CheckBoxAutoUpdates.Checked = pref.checkForUpdatesInterval > 0
        NumericUpDownDays.Value = Math.Abs(pref.checkForUpdatesInterval)

        ' Each template editor edits its member kind's settings in place.
        CommentSettingsEditorMethods.Settings = pref.methodAutoCommentSettings
        CommentSettingsEditorConstructors.Settings = pref.constructorAutoCommentSettings
        CommentSettingsEditorProperties.Settings = pref.propertyAutoCommentSettings
        CommentSettingsEditorEvents.Settings = pref.eventAutoCommentSettings
        CommentSettingsEditorClasses.Settings = pref.classAutoCommentSettings
        CommentSettingsEditorInterfaces.Settings = pref.interfaceAutoCommentSettings
        CommentSettingsEditorStructures.Settings = pref.structureAutoCommentSettings
        CommentSettingsEditorFields.Settings = pref.fieldAutoCommentSettings
        CommentSettingsEditorParameters.Settings = pref.parameterAutoCommentSettings
    End Sub

    ''' <summary>
    ''' Shows the custom topics of the selected profile in the topic editor.
    ''' </summary>
    Private Sub FillCustomTopicTree()
        TopicCollectionEditor1.Initialize(Me.Dte, Me._selectedProfile, SettingsState.CurrentPreferences, Me._selectedProfile.customTopics)
    End Sub

    ''' <summary>
    ''' The saving half of LoadProfileIntoControls: reads the controls into the selected profile
    ''' before SaveProjectSettings stores it.
    ''' </summary>
    Private Sub QuerySingleProjectProfileAndSave()
        ' On Error Resume Next lets every remaining field be read even when one control fails.
        On Error Resume Next

        Dim prj As ProjectProfile = Me._selectedProfile
        prj.comNonCommented = CheckBox7.Checked
        prj.comPublic = CheckBox1.Checked
        prj.comPrivate = CheckBox2.Checked
        prj.comFriend = CheckBox3.Checked
        prj.comProtected = CheckBox4.Checked
        prj.comProtectedFriend = CheckBox5.Checked
        prj.comObject = CheckBox6.Checked
        prj.comForm = CheckBox14.Checked
        prj.comStdModule = CheckBox13.Checked
        prj.comMethod = CheckBox12.Checked
        prj.comProperty = CheckBox11.Checked
        prj.comEvent = CheckBox10.Checked
        prj.comVariable = CheckBox9.Checked
        prj.comInterface = CheckBox22.Checked
        prj.comStructure = CheckBox15.Checked
        prj.comEnumeration = CheckBox16.Checked
        prj.comDeclare = CheckBox17.Checked
        prj.comDelegate = CheckBox18.Checked
        prj.comConstant = CheckBox8.Checked
        prj.showFormsSeparate = CheckBox42.Checked
        prj.showInherited = CheckBox43.Checked
        prj.comWriteDescription = CheckBox21.Checked
        prj.regexFilters = RegexFilterCollectionEditor1.FilterCollection
        prj.useConditionalCompilation = RadioButton12.Checked
        prj.conditionalConstants = TextBox13.Text
        prj.templateFolder = TemplatesFolderBox.Text
        prj.externalFilesFolder = ExtFilesFoldertBox.Text
        prj.customTopics = TopicCollectionEditor1.Topics
        ' The numbered-files radio maps to On; any other state maps to Off.
        prj.fileNamingConvention = If(RadioNumFiles.Checked, Toggle.On, Toggle.Off)
        If RadioButton10.Checked Then
            prj.insertSourceGlobal = 1
        ElseIf RadioButton11.Checked Then
            prj.insertSourceGlobal = 2
        Else
            prj.insertSourceGlobal = 0
        End If
        prj.unbreakSourceLines = CheckBox44.Checked
        prj.removeAttributes = CheckBox45.Checked
        prj.generateVbSyntax = CheckBox46.Checked
        prj.generateCsharpSyntax = CheckBox47.Checked
        prj.generateCppSyntax = CheckBox49.Checked
        prj.generateJscriptSyntax = CheckBox48.Checked
        prj.supportedPlatforms = PlatformsBox.Text
        prj.supportedNetFramework = NetFrameworkBox.Text
        prj.supportedNetFrameworkClientProfile = NetFrameworkClientProfileBox.Text
        prj.supportedPortableClassLibrary = PortableClassLibraryBox.Text
        prj.supportedNetForWindowsStoreApps = NetForWindowsStoreAppsBox.Text
        prj.supportedNetCompactFramework = NetCframeworkBox.Text
        prj.supportedXnaFramework = XnaFrameworkBox.Text
        prj.supportedOthers = OtherFrameworksBox.Text
        If RadioEnumUnsorted.Checked Then
            prj.enumSorting = Level.Low
        ElseIf RadioEnumByValue.Checked Then
            prj.enumSorting = Level.High
        Else
            prj.enumSorting = Level.Medium
        End If
        prj.pageFooterText = FooterBox.Text
        prj.rootNamespaceText = RootNamespaceBox.Text
        prj.customVar1 = CustVar1Box.Text
        prj.customVar2 = CustVar2Box.Text
        prj.customVar3 = CustVar3Box.Text
    End Sub

    ''' <summary>
    ''' Lists "default" first and the other names sorted, selects the profile in use, then relabels
    ''' the entry the solution assigns to this project.
    ''' </summary>
    Private Sub PopulateProjectProfileList()
        ' While set, ProfilesComboBox_SelectedIndexChanged returns at once, so clearing and
        ' refilling the list does not save and reload profiles.
        _populatingProjectProfiles = True

        Try
            Dim alProfileNames As LineList

            alProfileNames = CurrentProjectSettings.GetProfileNames()

            Dim sortedArray As New ArrayList()
            For Each item As String In alProfileNames
                ' "default" is kept out of the sort so it always stays first: names zeta, default,
                ' alpha are listed as default, alpha, zeta.
                If item <> "default" Then
                    sortedArray.Add(item)
                End If
            Next
            sortedArray.Sort()
            ProfilesComboBox.Items.Clear()
            ProfilesComboBox.Items.Add("default")
            For i As Integer = 0 To sortedArray.Count - 1
                ProfilesComboBox.Items.Add(sortedArray(i))
            Next
            Dim name As String = Me._selectedProfile.ProfileName
            ' Falls back to "default" when the selected profile's name is not listed.
            If Not ProfilesComboBox.Items.Contains(name) Then
                ProfilesComboBox.SelectedItem = "default"
            Else
                ProfilesComboBox.SelectedItem = name
            End If

            'select current as well in solution projects combo
            Dim actuallySelectedProfileForCurrentPrj As String = GetProjectProfileName(Me.CurrentProject)
            Dim index As Integer
            For index = 0 To ProfilesComboBox.Items.Count
                If CType(ProfilesComboBox.Items(index), String) = actuallySelectedProfileForCurrentPrj Then
                    Exit For
                End If
            Next
            ' The profile the solution assigns to this project is shown as _activeProfilePrefix & "(name)".
            ' ProfilesComboBox_SelectedIndexChanged strips exactly this wrapper, so both places
            ' must change together.
            ProfilesComboBox.Items.Item(index) = Me._activeProfilePrefix & "(" & actuallySelectedProfileForCurrentPrj & ")"
        Catch
        End Try

        ' The flag is reset after the Try block, so it is cleared even when the rebuild throws.
        _populatingProjectProfiles = False
    End Sub


    Private Sub PopulateSolutionProfileList()
        ' Suppresses SolutionProfilesComboBox_SelectedIndexChanged while the list is rebuilt, the
        ' same way _populatingProjectProfiles does for the project combo.
        _populatingSolutionProfiles = True

        Try
            Dim alProfileNames As LineList

            alProfileNames = SettingsState.SolutionStore.GetProfileNames()
            Dim sortedArray As New ArrayList()
            For Each item As String In alProfileNames
                If item <> "default" Then
                    sortedArray.Add(item)
                End If
            Next
            sortedArray.Sort()
            SolutionProfilesComboBox.Items.Clear()
            SolutionProfilesComboBox.Items.Add("default")
            For i As Integer = 0 To sortedArray.Count - 1
                SolutionProfilesComboBox.Items.Add(sortedArray(i))
            Next
            ' The profile manager entry goes last, after the sorted names; choosing it opens the
            ' ProfileManager instead of activating a profile.
            SolutionProfilesComboBox.Items.Add(Me._profileManagerItemText)

            ' The active solution profile is selected, or "default" if its name is not listed.
            Dim name As String = SettingsState.SolutionStore.GetActiveProfileName()
            If Not SolutionProfilesComboBox.Items.Contains(name) Then
                SolutionProfilesComboBox.SelectedItem = "default"
            Else
                SolutionProfilesComboBox.SelectedItem = name
            End If
        Catch
        End Try

        _populatingSolutionProfiles = False
    End Sub

    ''' <summary>
    ''' When disabling while the compile pane is shown, selection moves to the project options pane,
    ''' or to preferences if that pane is disabled too; when enabling, the two solution buttons need
    ''' at least two projects from GetAllProjects.
    ''' </summary>
    Private Sub SetCompilePaneEnabled(ByVal isEnabled As Boolean)

        If Not isEnabled Then
            If NavigationBar1.SelectedPane Is CompileNavigationPane Then
                If ProjOptionsNavigationPane.Enabled = False Then
                    NavigationBar1.SelectedPane = PreferencesNavigationPane
                Else
                    NavigationBar1.SelectedPane = ProjOptionsNavigationPane
                End If
            End If
        End If

        CompileNavigationPane.Enabled = isEnabled

        If isEnabled Then
            If (DteProjectHelper.GetAllProjects(Dte).Count >= 2) Then
                Me.CompileSoluButton.Enabled = True
                Me.CompileSoluToOneButton.Enabled = True
            Else
                Me.CompileSoluButton.Enabled = False
                Me.CompileSoluToOneButton.Enabled = False
            End If
        End If

        ' Invalidate repaints the bar so the changed enabled state shows at once.
        Me.NavigationBar1.Invalidate()

    End Sub

    ''' <summary>
    ''' Switches the title, the project options pane and the solution profile combo together; an
    ''' invalid state also moves selection off the project options pane.
    ''' </summary>
    Private Sub SetProjectOptionsEnabled(ByVal isValid As Boolean)
        If Not isValid Then
            If NavigationBar1.SelectedPane Is ProjOptionsNavigationPane Then
                NavigationBar1.SelectedPane = PreferencesNavigationPane
            End If
        End If
        If isValid Then
            Me.Text = "VSdocman"
        Else
            Me.Text = "VSdocman - NO PROJECT IS SELECTED IN SOLUTION EXPLORER!!!"
        End If
        ProjOptionsNavigationPane.Enabled = isValid
        Me.Label76.Enabled = isValid
        Me.SolutionProfilesComboBox.Enabled = isValid

        Me.NavigationBar1.Invalidate()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click

        Try
            ' The help keyword comes from NavTree, so help opens for the page currently chosen
            ' there.
            System.Windows.Forms.Help.ShowHelp(Me, Me.ContextHelp.HelpNamespace, Me.ContextHelp.GetHelpKeyword(Me.NavTree))
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' The outgoing profile is saved before the new one loads, so switching keeps the edits; the
    ''' returned flag check skips all of this during list rebuilds.
    ''' </summary>
    Private Sub ProfilesComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ProfilesComboBox.SelectedIndexChanged
        If _populatingProjectProfiles Then
            Exit Sub
        End If

        Try
            SaveProjectSettings() 'save current data

            Dim selectedProfile As String
            selectedProfile = CType(Me.ProfilesComboBox.SelectedItem, String)

            ' Strips the wrapper added in PopulateProjectProfileList: with prefix P, the label
            ' "P(release)" loses P and "(" to give "release)", and dropping the last character
            ' leaves "release".
            If selectedProfile.StartsWith(_activeProfilePrefix & "(") Then
                'remove markers for actualy selected profile
                selectedProfile = selectedProfile.Substring(_activeProfilePrefix.Length + 1)
                selectedProfile = selectedProfile.Substring(0, selectedProfile.Length - 1)
            End If

            'now load the profile according to selected combo item
            Dim prjProf As New ProjectProfile
            CurrentProjectSettings.LoadProfile(selectedProfile, prjProf)
            CopyProjectProfile(prjProf)
            LoadProfileIntoControls()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Saves the outgoing project profile, handles the profile manager entry, makes the chosen
    ''' solution profile active and loads the project profile it assigns to the current project.
    ''' </summary>
    Private Sub SolutionProfilesComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SolutionProfilesComboBox.SelectedIndexChanged

        If _populatingSolutionProfiles Then
            Exit Sub
        End If

        Try

            SaveProjectSettings() 'save current data

            Dim selectedProfile As String
            selectedProfile = CType(Me.SolutionProfilesComboBox.SelectedItem, String)


            If selectedProfile = _profileManagerItemText Then
                Dim frm As New Zalnolor.VSdocman.Settings.Gui.ProfileManager(Me.SettingsState)
                frm.ShowDialog()
                ' Rebuilding the list after the manager closes reselects the active name or
                ' "default", which is why the selection is read again below.
                PopulateSolutionProfileList()
            End If

            selectedProfile = CType(Me.SolutionProfilesComboBox.SelectedItem, String)

            'make currently selected combo item profile the current one
            SettingsState.SolutionStore.SetActiveProfileName(selectedProfile)


            Dim solProfile As New SolutionProfile
            SettingsState.SolutionStore.LoadProfile(selectedProfile, solProfile)
            'get the currently selected item
            Dim prjSelectedProfileName As String = solProfile.GetProjectInfo(Me.CurrentProject).ProfileName

            Dim prjProf As New ProjectProfile
            SettingsState.GetProjectSettings(Me.CurrentProject).LoadProfile(prjSelectedProfileName, prjProf)

            CopyProjectProfile(prjProf)

            LoadProfileIntoControls()

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the profile name the active solution profile assigns to a project; any failure in
    ''' the lookup returns "default".
    ''' </summary>
    Private Function GetProjectProfileName(ByVal project As EnvDTE.Project) As String
        Dim activeSolutionProfileName As String
        Try
            Dim solProfile As New SolutionProfile
            activeSolutionProfileName = SettingsState.SolutionStore.GetActiveProfileName()
            SettingsState.SolutionStore.LoadProfile(activeSolutionProfileName, solProfile)

            Return solProfile.GetProjectInfo(project).ProfileName
        Catch
            Return "default"
        End Try
    End Function

    Private Sub DropDownButtonProjects_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DropDownButtonProjects.Click

        Try

            ' The menu width runs from LabelDummyHelper's left edge to the button's right edge,
            ' and the menu is rebuilt on every click.
            Dim currentBtnWidth As Integer = Me.DropDownButtonProjects.Right - Me.LabelDummyHelper.Left
            BuildProjectMenu(Me.ContextMenuStripProjects, currentBtnWidth)

            'show it
            Me.ContextMenuStripProjects.Show(Me.DropDownButtonProjects.Parent, Me.LabelDummyHelper.Left, Me.DropDownButtonProjects.Bottom)
        Catch
        End Try
    End Sub


    Private Sub DropDownButtonProjects2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DropDownButtonProjects2.Click

        Try

            ' Same as DropDownButtonProjects_Click but measured against the second button, sharing
            ' one context menu.
            Dim currentBtnWidth As Integer = Me.DropDownButtonProjects2.Right - Me.LabelDummyHelper.Left
            BuildProjectMenu(Me.ContextMenuStripProjects, currentBtnWidth)

            'show it
            Me.ContextMenuStripProjects.Show(Me.DropDownButtonProjects2.Parent, Me.LabelDummyHelper.Left, Me.DropDownButtonProjects2.Bottom)
        Catch
        End Try
    End Sub

    Private Sub PanelProjectOptions_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PanelProjectOptions.MouseClick

        Try
            ' Only the vertical band of the drop-down button is tested, so a click anywhere across
            ' the panel at that height opens the project menu.
            If e.Location.Y >= Me.DropDownButtonProjects.Top AndAlso e.Location.Y <= Me.DropDownButtonProjects.Bottom Then

                'get the arrow btn width
                Dim currentBtnWidth As Integer = Me.DropDownButtonProjects.Right - Me.LabelDummyHelper.Left
                BuildProjectMenu(Me.ContextMenuStripProjects, currentBtnWidth)

                'show it
                Me.ContextMenuStripProjects.Show(Me.PanelProjectOptions, Me.LabelDummyHelper.Left, Me.DropDownButtonProjects.Bottom)
            End If
        Catch
        End Try
    End Sub

End Class
