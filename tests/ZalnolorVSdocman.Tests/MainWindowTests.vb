Imports System.IO
Imports System.Windows.Forms
Imports Zalnolor.VSdocman.Settings
Imports Zalnolor.VSdocman.Settings.Gui

''' <summary>
''' UI tests that open the add-in's main window through its command, click through the window and
''' its dialogs, and then check what was saved by reading the settings files back. Each step is
''' registered with WhenShown before the click that opens its form. A background thread polls
''' Application.OpenForms and posts the step to that form's message loop, because the click does not
''' return until the modal form closes. Watchdog wraps each command run: a failing step or a form
''' still open after 60 seconds is recorded, all forms are closed, and the failure is thrown once
''' the command returns. The constructor gives each test its own config folder, cleared registry
''' values and a loopback update server, and Dispose undoes them. The collection turns off parallel
''' runs because every test shares the open-form list, environment variables and registry keys.
''' </summary>
<CollectionDefinition("Main window", DisableParallelization:=True)>
Public Class MainWindowCollection
End Class

''' <summary>
''' The main window and the dialogs it opens, run as a user runs them: the window is opened by the
''' add-in's command in the Visual Studio stand-in, on a copy of the sample solution, and driven
''' through its controls; what they change is read back from the files. Each test starts with its
''' own preferences folder, a fresh evaluation and an update server on 127.0.0.1.
''' </summary>
<Collection("Main window")>
Public Class MainWindowTests
    Implements IDisposable

    ''' <summary>
    ''' Opening the window must show what is already stored, and OK must write the project profile,
    ''' the preferences and the solution's settings file.
    ''' </summary>
    <Fact>
    Public Sub OpensWithTheProfileAndPreferencesAndOkSavesTheChanges()
        ' The word wrap length is stored before the window opens, so the value of 60 can only
        ' reach the numeric box from the saved preferences.
        Dim prefs As Preferences = StoredPreferences()
        prefs.wordWrapLength = 60
        ProfileSettings.SavePreferences(_dte, prefs)

        OpenMainWindow(Sub(f)
                           Assert.Equal("VbLib Reference", f.HelpTitleBox.Text)
                           ' NumericUpDown.Value is a Decimal, so the expected value is written as
                           ' 60D.
                           Assert.Equal(60D, f.NumericUpDown1.Value)
                           ' The first entry in the method rules list is a CommentRule, and the
                           ' sample starts with the one named "Default".
                           Assert.Equal("Default", CType(f.CommentSettingsEditorMethods.RulesListBox.Items(0), CommentRule).Name)
                           f.HelpTitleBox.Text = "Shapes"
                           f.CheckBox2.Checked = True
                           f.HxCompBox.Text = "/opt/help/HxComp.exe"
                           ' OK closes the modal window, so the command and OpenMainWindow return,
                           ' and the lines below run on the saved files.
                           f.cmdOK.PerformClick()
                       End Sub)

        ' StoredProject loads the "default" profile of the named project fresh from its settings,
        ' not from the window.
        Dim project As ProjectProfile = StoredProject("VbLib")
        Assert.Equal("Shapes", project.helpTitle)
        Assert.True(project.comPrivate)
        ' Each StoredPreferences call loads the preferences again, so these two checks see what OK
        ' wrote, not a cached object.
        Assert.Equal("/opt/help/HxComp.exe", StoredPreferences().hxcompPath)
        Assert.Equal(60, StoredPreferences().wordWrapLength)
        ' The solution-level settings file sits beside the solution, named as the solution's full
        ' path plus ".vsdoc".
        Assert.True(File.Exists(_dte.Solution.FullName & ".vsdoc"))
    End Sub

    ''' <summary>
    ''' Closing a changed window asks whether to save. Cancel in that question keeps the window
    ''' open, No discards the changes and Yes saves them even though the window was cancelled.
    ''' </summary>
    <Fact>
    Public Sub CancelAsksWhetherToSaveAndKeepsTheWindowOrTheFilesAsAnswered()
        ' Filled inside the dialog step on the UI thread and checked only after the window has
        ' closed.
        Dim listed As New List(Of String)
        OpenMainWindow(Sub(f)
                           f.HelpTitleBox.Text = "Shapes"
                           ' Cancel in the question keeps the closed window open; No then closes it unsaved.
                           WhenShown(Of SaveCompleteSettingsDialog)(Sub(d) d.ButtonCancel.PerformClick())
                           ' Close shows the save question modally, so it does not return until
                           ' the Cancel step registered just above has run.
                           f.Close()
                           ' The window is still visible, which shows that the Cancel answer
                           ' stopped the close.
                           Assert.True(f.Visible)
                           ' This watcher is registered only after the first question has closed,
                           ' so it cannot pick up that first dialog.
                           WhenShown(Of SaveCompleteSettingsDialog)(Sub(d)
                                                                        listed.AddRange(d.ListBox1.Items.Cast(Of String)())
                                                                        d.ButtonNo.PerformClick()
                                                                    End Sub)
                           ' cmdCancel raises the same question, and the No step above lets it
                           ' close without saving.
                           f.cmdCancel.PerformClick()
                       End Sub)
        Assert.Contains("  VbLib", listed)
        ' After No, the stored title is still the sample's own value.
        Assert.Equal("VbLib Reference", StoredProject("VbLib").helpTitle)

        ' Second run: answering Yes saves the change although the window was left with Cancel.
        OpenMainWindow(Sub(f)
                           f.HelpTitleBox.Text = "Shapes"
                           WhenShown(Of SaveCompleteSettingsDialog)(Sub(d) d.ButtonYes.PerformClick())
                           f.cmdCancel.PerformClick()
                       End Sub)
        Assert.Equal("Shapes", StoredProject("VbLib").helpTitle)
    End Sub

    ''' <summary>
    ''' Export writes the current options to a file, reset replaces them, and import brings the
    ''' exported value back into the open window.
    ''' </summary>
    <Fact>
    Public Sub PreferencesAreExportedResetAndImported()
        Dim exported As String = Path.Combine(_work, "exported.xml")
        OpenMainWindow(Sub(f)
                           ' ShowPage switches to the preferences pane and selects the page, so
                           ' the Others controls are the ones in use.
                           ShowPage(f, f.PrefsTree, "Comment Editor", "Others")
                           f.NumericUpDown1.Value = 70
                           ' The file dialog step must be waiting before the export click, because
                           ' that click blocks inside the save dialog.
                           AnswerFileDialog("Export VSdocman Options", "Save", exported)
                           f.ButtonExportPrefs.PerformClick()
                           ' The reset asks for confirmation first, and the Yes answer is queued
                           ' before the click for the same reason.
                           Answer("Really reset VSdocman options?", "Yes")
                           f.ButtonResetPrefs.PerformClick()
                           ' After the reset the box holds 80, not the 70 that was just typed.
                           Assert.Equal(80D, f.NumericUpDown1.Value)
                           AnswerFileDialog("Import VSdocman Options", "Open", exported)
                           f.ButtonImportPrefs.PerformClick()
                           ' Import reads the exported file back into the window, so the box shows
                           ' 70 again.
                           Assert.Equal(70D, f.NumericUpDown1.Value)
                           f.cmdOK.PerformClick()
                       End Sub)
        ' The exported file is loaded on its own into a new object, to check that the export
        ' itself held 70.
        Dim fromFile As New Preferences()
        ProfileSettings.LoadPreferencesFromFile(exported, fromFile)
        Assert.Equal(70, fromFile.wordWrapLength)
        ' OK saved the imported value as well.
        Assert.Equal(70, StoredPreferences().wordWrapLength)
    End Sub

    ''' <summary>
    ''' hhc.exe is found through HTML Help Workshop's registry entry, HxComp.exe is browsed for;
    ''' where neither is installed the user is told and the box keeps its path.
    ''' </summary>
    <Fact>
    Public Sub HelpCompilerPathsFoundOrBrowsedAreKept()
        ' Both compilers are empty files in a work folder. The test only reads back their paths.
        Dim workshop As String = Directory.CreateDirectory(Path.Combine(_work, "workshop")).FullName
        File.WriteAllText(Path.Combine(workshop, "hhc.exe"), "")
        File.WriteAllText(Path.Combine(workshop, "HxComp.exe"), "")
        ' CreateSubKey opens the key or creates it. Its InstallDir value points at the folder that
        ' holds hhc.exe.
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\HTML Help Workshop")
        key.SetValue("InstallDir", workshop)
        Try
            OpenMainWindow(Sub(f)
                               ShowPage(f, f.PrefsTree, "Miscellanous", "Environment")
                               ' Auto-find reads the registry entry and takes hhc.exe from the
                               ' folder it names.
                               f.BtnAutoFindHhcExe.PerformClick()
                               AnswerFileDialog("Find HxComp.exe", "Open", Path.Combine(workshop, "HxComp.exe"))
                               ' Button2 browses for HxComp.exe. The file dialog step queued on
                               ' the line above types the full path and clicks Open.
                               f.Button2.PerformClick()
                               Answer("HxComp.exe not found", "OK")
                               f.Button3.PerformClick()
                               f.cmdOK.PerformClick()
                           End Sub)
        Finally
            ' The key is removed in Finally, so a failing test does not leave it behind for later
            ' tests.
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Microsoft\HTML Help Workshop")
        End Try
        Assert.Equal(Path.Combine(workshop, "hhc.exe"), StoredPreferences().HhcPath)
        Assert.Equal(Path.Combine(workshop, "HxComp.exe"), StoredPreferences().hxcompPath)
    End Sub

    ''' <summary>
    ''' The copy dialog copies only the checked properties to another project. Switching to that
    ''' project then shows the copied values.
    ''' </summary>
    <Fact>
    Public Sub ChosenPropertiesAreCopiedToAnotherProjectThatTheWindowThenShows()
        OpenMainWindow(Sub(f)
                           ' Selecting a page in NavTree switches the window to the project
                           ' options pane.
                           ShowPage(f, f.NavTree, "Output", "General")
                           f.HelpTitleBox.Text = "Shapes"
                           f.CheckBox2.Checked = True
                           ' Inside the copy dialog, Members Accessibility is unchecked, so
                           ' comPrivate (CheckBox2) is not copied. Next and OK then run the copy.
                           WhenShown(Of CopyProjectProperties)(Sub(d)
                                                                   Dim properties As TreeView = d.ProfilePropertiesSelector1.TreeViewProperties
                                                                   ' AllNodes flattens the whole property tree, so a
                                                                   ' nested node can be found by its text. First throws
                                                                   ' if no node has that text.
                                                                   AllNodes(properties.Nodes).First(Function(n) n.Text = "Members Accessibility").Checked = False
                                                                   d.ButtonNext1.PerformClick()
                                                                   d.OK_Button.PerformClick()
                                                               End Sub)
                           ' Clicking here opens the copy dialog modally, and the step queued
                           ' above runs inside it.
                           f.ButtonCopyProjProps.PerformClick()

                           ' This opens the drop-down menu whose items are the solution's
                           ' projects.
                           f.DropDownButtonProjects.PerformClick()
                           ' Mono's PerformClick of a menu item raises no ItemClicked; the menu's own click does.
                           GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.ContextMenuStripProjects, {New ToolStripItemClickedEventArgs(f.ContextMenuStripProjects.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "CsLib"))})
                           ' The options panel's heading now names the project that was switched
                           ' to.
                           Assert.Equal("Project: CsLib", f.PanelProjectOptions.Text)
                           ' The help title was copied to CsLib, but the unchecked Members
                           ' Accessibility left CsLib's CheckBox2 as it was.
                           Assert.Equal("Shapes", f.HelpTitleBox.Text)
                           Assert.False(f.CheckBox2.Checked)
                           f.cmdOK.PerformClick()
                       End Sub)
        ' OK saved CsLib's copied title and its own unchanged comPrivate.
        Assert.Equal("Shapes", StoredProject("CsLib").helpTitle)
        Assert.False(StoredProject("CsLib").comPrivate)
    End Sub

    ''' <summary>
    ''' The profile manager creates a solution profile "release", makes it active and excludes
    ''' CsLib. VbLib gets a project profile of the same name.
    ''' </summary>
    <Fact>
    Public Sub ProfileManagerMakesAnActiveProfileWithAProjectLeftOut()
        OpenMainWindow(Sub(f)
                           WhenShown(Of ProfileManager)(Sub(m)
                                                            ' The new-profile step is queued inside the
                                                            ' manager's step, before the "<New...>" choice that
                                                            ' opens that dialog.
                                                            WhenShown(Of NewSolutionProfile)(Sub(n)
                                                                                                 n.ProfileTextBox.Text = "release"
                                                                                                 n.CreateProjProfileCheckBox.Checked = True
                                                                                                 n.OkBtn.PerformClick()
                                                                                             End Sub)
                                                            ' Choosing "<New...>" in the combo opens the
                                                            ' new-profile dialog. Once it closes, "release" can
                                                            ' be chosen as the active profile.
                                                            m.ActiveProfileComboBox.SelectedItem = "<New...>"
                                                            m.ActiveProfileComboBox.SelectedItem = "release"
                                                            m.ProjectListView.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "CsLib").Checked = False
                                                            m.CloseBtn.PerformClick()
                                                        End Sub)
                           ' Choosing this combo entry opens the manager, and after it closes the
                           ' combo shows the profile made active there.
                           f.SolutionProfilesComboBox.SelectedItem = "Profile Manager..."
                           Assert.Equal("release", f.SolutionProfilesComboBox.SelectedItem)
                           f.cmdOK.PerformClick()
                       End Sub)
        ' The checks below read the solution's profile store directly instead of going through the
        ' window.
        Dim store As New SolutionProfileStore(_dte.Solution)
        Assert.Equal("release", store.GetActiveProfileName())
        Dim release As New SolutionProfile()
        store.LoadProfile("release", release)
        Assert.False(release.GetProjectInfo(CompileTests.FindProject(_dte, "CsLib")).Included)
        ' VbLib stays included, and its entry in the "release" profile names the project profile
        ' "release".
        Assert.Equal("release", release.GetProjectInfo(CompileTests.FindProject(_dte, "VbLib")).ProfileName)
        Assert.True(New ProjectSettings2(CompileTests.FindProject(_dte, "VbLib"), False).ProfileExists("release"))
    End Sub

    ''' <summary>
    ''' Removing the active solution profile deletes it and makes "default" active again, both in
    ''' the manager and in the store.
    ''' </summary>
    <Fact>
    Public Sub ARemovedSolutionProfileLeavesTheDefaultActive()
        OpenMainWindow(Sub(f)
                           WhenShown(Of ProfileManager)(Sub(m)
                                                            WhenShown(Of NewSolutionProfile)(Sub(n)
                                                                                                 n.ProfileTextBox.Text = "draft"
                                                                                                 n.OkBtn.PerformClick()
                                                                                             End Sub)
                                                            m.ActiveProfileComboBox.SelectedItem = "<New...>"
                                                            m.ActiveProfileComboBox.SelectedItem = "draft"
                                                            WhenShown(Of RemoveSolutionProfile)(Sub(r)
                                                                                                    ' A title of Nothing matches whichever standard
                                                                                                    ' message box appears, here the confirmation of the
                                                                                                    ' removal.
                                                                                                    Answer(Nothing, "Yes")
                                                                                                    r.RemoveBtn.PerformClick()
                                                                                                    ' Close is clicked after Remove, because the remove
                                                                                                    ' dialog stays open after a removal.
                                                                                                    r.CloseBtn.PerformClick()
                                                                                                End Sub)
                                                            ' Choosing "<Remove...>" opens the remove dialog.
                                                            ' Once the active profile is gone, the combo falls
                                                            ' back to "default".
                                                            m.ActiveProfileComboBox.SelectedItem = "<Remove...>"
                                                            Assert.Equal("default", m.ActiveProfileComboBox.SelectedItem)
                                                            m.CloseBtn.PerformClick()
                                                        End Sub)
                           f.SolutionProfilesComboBox.SelectedItem = "Profile Manager..."
                           f.cmdOK.PerformClick()
                       End Sub)
        Dim store As New SolutionProfileStore(_dte.Solution)
        ' The removal reached the store, not only the manager's combo.
        Assert.False(store.ProfileExists("draft"))
        Assert.Equal("default", store.GetActiveProfileName())
    End Sub

    ''' <summary>
    ''' A custom topic added in the topic editor, with its source typed in the source editor, is
    ''' saved in the project's profile.
    ''' </summary>
    <Fact>
    Public Sub CustomTopicsAndTheirSourceAreSavedWithTheProfile()
        OpenMainWindow(Sub(f)
                           ShowPage(f, f.NavTree, "Output", "Custom Topics")
                           Dim topics As TopicCollectionEditor = f.TopicCollectionEditor1
                           ' Adding a root topic selects it, so the title typed next and the
                           ' source edited next belong to it.
                           topics.ButtonAddRoot.PerformClick()
                           topics.TextBoxTitle.Text = "Getting Started"
                           WhenShown(Of TopicSourceEditor)(Sub(s)
                                                               s.TextBox1.Text = "<summary>Read me first.</summary>"
                                                               s.ButtonOK.PerformClick()
                                                           End Sub)
                           ' The source editor opens modally here, and the step queued above fills
                           ' it and confirms.
                           topics.ButtonEditSrc.PerformClick()
                           f.cmdOK.PerformClick()
                       End Sub)
        ' The saved topic is looked up by title, because the sample's profile may already contain
        ' other topics.
        Dim saved As Topic2 = StoredProject("VbLib").customTopics.Cast(Of Topic2)().First(Function(t) t.Title = "Getting Started")
        ' The topic's Comment is a collection of lines. Joined with CRLF, the one-line source must
        ' match exactly.
        Assert.Equal("<summary>Read me first.</summary>", saved.Comment.Join(vbCrLf))
    End Sub

    ''' <summary>
    ''' A user tag and a regex filter are added through their editors. The filter's pattern is
    ''' replaced from the tester, and both are checked in the saved settings.
    ''' </summary>
    <Fact>
    Public Sub UserTagsAndRegexFiltersTestedInTheTesterAreSaved()
        OpenMainWindow(Sub(f)
                           ShowPage(f, f.PrefsTree, "Comments", "User-defined Tags")
                           WhenShown(Of UserTagEditor)(Sub(u)
                                                           u.TextBoxTagName.Text = "review"
                                                           ' Focus leaves the name box before the heading is
                                                           ' typed, as it does when a user tabs from field to
                                                           ' field.
                                                           u.TextBoxTagName.Focus()
                                                           u.TextBoxHeading.Focus()
                                                           u.TextBoxHeading.Text = "Reviewed by"
                                                           u.ButtonOK.PerformClick()
                                                       End Sub)
                           ' ButtonAdd opens the tag editor, which the step above completes.
                           f.UserTagCollectionEditor1.ButtonAdd.PerformClick()

                           ShowPage(f, f.NavTree, "Code Members", "Regex Filters")
                           Dim tested As String = Nothing
                           WhenShown(Of RegexFilterEditor)(Sub(r)
                                                               r.TextBoxName.Text = "No internals"
                                                               r.RadioButtonExclude.Checked = True
                                                               r.TextBoxRegex.Text = "Internal.*"
                                                               ' The tester step is queued inside the filter
                                                               ' editor's step, before the Test button that opens
                                                               ' the tester.
                                                               WhenShown(Of RegexTester)(Sub(t)
                                                                                             t.TextBoxInput.Text = "InternalHelper"
                                                                                             ' With pattern "Internal.*", the input
                                                                                             ' "InternalHelper" gives MATCH and "Circle" gives NO
                                                                                             ' MATCH. The result is read after each input change,
                                                                                             ' giving "MATCH,NO MATCH".
                                                                                             tested = t.LabelResult.Text
                                                                                             t.TextBoxInput.Text = "Circle"
                                                                                             tested &= "," & t.LabelResult.Text
                                                                                             t.TextBoxRegex.Text = ".*Helper"
                                                                                             t.ButtonApply.PerformClick()
                                                                                         End Sub)
                                                               r.ButtonTest.PerformClick()
                                                               r.ButtonOK.PerformClick()
                                                           End Sub)
                           f.RegexFilterCollectionEditor1.ButtonAdd.PerformClick()
                           Assert.Equal("MATCH,NO MATCH", tested)
                           f.cmdOK.PerformClick()
                       End Sub)
        Dim tags As UserTagList = StoredPreferences().UserTags
        ' UserTagList is indexed from 1 to Count, so the range starts at 1. The new tag is found
        ' by name among any stored tags.
        Assert.Equal("Reviewed by", Enumerable.Range(1, tags.Count).Select(Function(i) tags(i)).First(Function(t) t.Name = "review").Label)
        ' Single requires that the project now has exactly one regex filter.
        Dim filter As RegexFilter = StoredProject("VbLib").regexFilters.Cast(Of RegexFilter)().Single()
        ' The filter was saved as an exclude filter, as its radio button set.
        Assert.False(filter.IsInclude)
        Assert.Equal(".*Helper", filter.Condition.Pattern)
    End Sub

    ''' <summary>
    ''' A rule added on the Methods template page is stored as a MethodCommentTemplate. A macro
    ''' chosen from the menu is inserted at the caret as $MEMBER-NAME$.
    ''' </summary>
    <Fact>
    Public Sub ACommentRuleAddedForMethodsIsAMethodRuleWithTheChosenMacro()
        OpenMainWindow(Sub(f)
                           ShowPage(f, f.PrefsTree, "Comment Templates", "Methods")
                           WhenShown(Of CommentRuleEditor)(Sub(r)
                                                               r.NameTextBox.Text = "Getters"
                                                               r.TextBoxTemplate.Text = "<summary>Gets "
                                                               ' The caret is put at the end of the text, so the
                                                               ' macro is inserted after "Gets ".
                                                               r.TextBoxTemplate.SelectionStart = r.TextBoxTemplate.Text.Length
                                                               r.CommentMacroSelector1.MacroMenu.MenuItems.Cast(Of MenuItem)().First(Function(m) m.Text = "MEMBER-NAME").PerformClick()
                                                               r.ButtonOK.PerformClick()
                                                           End Sub)
                           ' Adding a rule opens the rule editor, which the step above fills.
                           f.CommentSettingsEditorMethods.ButtonAddRule.PerformClick()
                           f.cmdOK.PerformClick()
                       End Sub)
        ' The rule is looked up by name among all the method rules, because the "Default" rule is
        ' also there.
        Dim rule As CommentRule = StoredPreferences().methodAutoCommentSettings.Rules.Cast(Of CommentRule)().First(Function(r) r.Name = "Getters")
        Assert.IsType(Of MethodCommentTemplate)(rule)
        Assert.Equal("<summary>Gets $MEMBER-NAME$", rule.CommentTemplate)
    End Sub

    ''' <summary>
    ''' Unchecked files are left out of the project's documented files. A folder with some children
    ''' checked shows as unchecked, and Deselect All clears all of its children.
    ''' </summary>
    <Fact>
    Public Sub TheFilesTreeChoosesTheDocumentedFilesAndDeselectAllClearsAFolderInPart()
        OpenMainWindow(Sub(f)
                           ShowPage(f, f.NavTree, "Code Members", "Files")
                           ' The folder is matched by the start of its text, because the node's
                           ' text may carry more than the folder name.
                           Dim shapes As TreeNode = f.FilesTree.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text.StartsWith("Shapes"))
                           shapes.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "Circle.vb").Checked = False
                           f.cmdOK.PerformClick()
                       End Sub)
        ' After Circle.vb is unchecked, Geometry.vb is the only file left in the project's list.
        Assert.Equal({"Geometry.vb"}, StoredProject("VbLib").comCodeFiles.Cast(Of EnvDTE.ProjectItem)().Select(Function(i) i.Name).ToArray())

        OpenMainWindow(Sub(f)
                           ' The second window is filled from the saved selection, with only
                           ' Geometry.vb checked.
                           ShowPage(f, f.NavTree, "Code Members", "Files")
                           ' A folder with one of its two files checked is indeterminate and unchecked.
                           Dim folder As TreeNode = f.FilesTree.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text.StartsWith("Shapes"))
                           ' Checking the other child makes both children checked, so the folder
                           ' becomes checked.
                           folder.Nodes(0).Checked = True
                           Assert.True(folder.Checked)
                           ' Unchecking one child again leaves the folder unchecked while its
                           ' sibling stays checked.
                           folder.Nodes(0).Checked = False
                           Assert.False(folder.Checked)
                           Assert.True(folder.Nodes(1).Checked)
                           ' Deselect All reaches the children of a folder that is itself
                           ' unchecked.
                           f.DeselctAllBtn.PerformClick()
                           Assert.False(folder.Nodes.Cast(Of TreeNode)().Any(Function(n) n.Checked))
                           f.cmdOK.PerformClick()
                       End Sub)
        ' With nothing checked, the project's list of documented files is empty.
        Assert.Empty(StoredProject("VbLib").comCodeFiles)
    End Sub

    ''' <summary>
    ''' The compile shows its log; Show hands the produced page to the desktop's opener (a script
    ''' in its place records what it is given), and Help 2 output shows the viewer page instead.
    ''' </summary>
    <Fact>
    Public Sub ProgressDialogShowsTheLogAndShowOpensTheDocumentation()
        ' The file where the opener script records the arguments it was called with.
        Dim opened As String = Path.Combine(_work, "opened.txt")
        Dim previousPath As String = Environment.GetEnvironmentVariable("PATH")
        ' The script's folder is put first on PATH (colon-separated), so the xdg-open found there
        ' is the recording script, not the system's.
        Environment.SetEnvironmentVariable("PATH", RecordingScript("xdg-open", opened) & ":" & previousPath)
        Dim log As String = Nothing
        Dim help2Shown As Boolean = False
        Try
            OpenMainWindow(Sub(f)
                               ' The compile step is queued before the Compile click. It runs once
                               ' the dialog shows the finished title and the compile flag is off.
                               WhenCompiled(Sub(d)
                                                log = d.Text1.Text
                                                d.ShowButton.PerformClick()
                                                ' The opener runs as a separate process, so the test
                                                ' waits for its record. The script moves the record
                                                ' into place only once it has been written.
                                                WaitFor(Function() File.Exists(opened))
                                                ' With an .hxs output path, Show opens the help
                                                ' viewer window instead of calling the opener.
                                                d.SetOutputPath("/tmp/Sample.hxs")
                                                WhenShown(Of Help2Viewer)(Sub(viewer)
                                                                              help2Shown = True
                                                                              viewer.ButtonClose.PerformClick()
                                                                          End Sub)
                                                d.ShowButton.PerformClick()
                                                d.OKButton.PerformClick()
                                            End Sub)
                               f.CompileButton.PerformClick()
                               f.cmdOK.PerformClick()
                           End Sub)
            ' The dialog's own thread ends with it; one left running would take the display's events.
            WaitFor(Function() Not HelpSettings.ProgressDialog.Visible)
        Finally
            ' PATH is restored in Finally, so later tests do not find the recording script.
            Environment.SetEnvironmentVariable("PATH", previousPath)
        End Try
        Assert.Contains("Finished", log)
        ' The page given to the opener is VbLib.htm in the VSdoc folder beside the VbLib project
        ' file.
        Assert.Equal(Path.Combine(Path.GetDirectoryName(CompileTests.FindProject(_dte, "VbLib").FullName), "VSdoc", "VbLib.htm"), File.ReadAllText(opened).Trim())
        Assert.True(help2Shown)
    End Sub

    ''' <summary>
    ''' Cancel, pressed while the compile analyses its first file, stops the compile before any page
    ''' is written; the dialog says so, and its OK closes it and gives the main window back.
    ''' </summary>
    <Fact>
    Public Sub CancelStopsTheCompileAndOkClosesTheDialog()
        ' These are filled on the dialog's thread and checked after the main window has closed.
        Dim dialog As ProgressDlg = Nothing
        Dim title As String = Nothing
        Dim log As String = Nothing
        Dim mainWindowEnabled As Boolean = False
        Dim previousOut As TextWriter = Console.Out
        ' While this writer is the console, the compile's log passes through it, and it arranges
        ' the Cancel click.
        Console.SetOut(New CancelWhileAnalysing())
        Try
            OpenMainWindow(Sub(f)
                               WhenCompiled(Sub(d)
                                                dialog = d
                                                title = d.Text
                                                log = d.Text1.Text
                                                If d.OKButton.Enabled Then d.OKButton.PerformClick() Else d.Close()
                                            End Sub, "Compilation aborted by user")
                               f.CompileButton.PerformClick()
                               ' Pending messages are processed first, so Enabled is read after
                               ' the dialog's closing has reached the main window.
                               Application.DoEvents()
                               mainWindowEnabled = f.Enabled
                               f.cmdOK.PerformClick()
                           End Sub)
        Finally
            ' The console is restored in Finally, so a failure does not leave this writer in
            ' place.
            Console.SetOut(previousOut)
        End Try
        Assert.Equal("Compilation aborted by user", title)
        Assert.DoesNotContain("Finished", log)
        ' No page was written, which shows the cancel came before any output.
        Assert.False(File.Exists(Path.Combine(Path.GetDirectoryName(CompileTests.FindProject(_dte, "VbLib").FullName), "VSdoc", "VbLib.htm")))
        Assert.True(dialog.IsFormDisposed())
        ' The main window is enabled again once the dialog has gone.
        Assert.True(mainWindowEnabled)
    End Sub

    ''' <summary>
    ''' Stands for the console, where the stand-in's output pane prints the compile's log: once the
    ''' compile writes its project line, the progress dialog's Cancel is pressed while the dialog
    ''' shows the first file being analysed, and the compile waits for it.
    ''' </summary>
    Private Class CancelWhileAnalysing
        Inherits StringWriter

        ''' <summary>
        ''' Set on the first write that contains "Project:", so the handler is attached only once
        ''' and later writes change nothing.
        ''' </summary>
        Private _watching As Boolean

        ''' <summary>
        ''' Only this Write overload is overridden. Everything written still goes to the
        ''' StringWriter unchanged.
        ''' </summary>
        Public Overrides Sub Write(ByVal value As String)
            If Not _watching AndAlso value IsNot Nothing AndAlso value.Contains("Project:") Then
                _watching = True
                ' Invoke is synchronous, so the handler is attached on the dialog's thread before
                ' this Write returns to the compile.
                Dim d As ProgressDlg = HelpSettings.ProgressDialog
                ' Cancel is clicked on the first repaint of the status bar that shows "Analysing -
                ' " while Cancel is still enabled.
                d.Invoke(New MethodInvoker(Sub() AddHandler d.StatusBar1.Invalidated, Sub() If d.CancelButtn.Enabled AndAlso d.StatusBar1.Panels(0).Text.Contains("Analysing - ") Then d.CancelButtn.PerformClick()))
            End If
        End Sub
    End Class

    ''' <summary>
    ''' With a newer version on the server, the update check shows it with its notes and download
    ''' link. A missing update file is reported as an error. The status bar notes when no update was
    ''' found.
    ''' </summary>
    <Fact>
    Public Sub UpdateCheckShowsANewerVersionAndTheStatusBarReportsNone()
        Dim status As String = Nothing
        OpenMainWindow(Sub(f)
                           ' Opening the window checked for updates: the server has this version.
                           status = _dte.StatusBar.Text
                           ShowPage(f, f.PrefsTree, "Miscellanous", "Updates")
                           ' Set before the click, and read by the server thread for each request,
                           ' so this check gets 99.1.2.
                           _updateVersion = New Version(99, 1, 2)
                           WhenShown(Of CheckUpdates)(Sub(c)
                                                          Assert.Equal("A newer version is available.", c.LabelStatus.Text)
                                                          Assert.Contains("Latest version: 99.1.2", c.LabelVersions.Text)
                                                          Assert.Equal("Faster compiles.", c.WhatsNewBox.Text)
                                                          Assert.True(c.DownloadLink.Visible)
                                                          c.CloseBtn.PerformClick()
                                                      End Sub)
                           ' The update window opens modally here, and the step queued above
                           ' checks it and closes it.
                           f.ButtonCheckUpdates.PerformClick()
                           ' A server without the update file makes the check say so.
                           _updateVersion = Nothing
                           Answer("Check for update error", "OK")
                           f.ButtonCheckUpdates.PerformClick()
                           f.cmdOK.PerformClick()
                       End Sub)
        Assert.Equal("VSdocman - no updates available", status)
        ' Three requests in all: one when the window opened and one for each button click.
        Assert.Equal(3, _updateRequests)
    End Sub

    <Fact>
    Public Sub WelcomeScreenShowsOnceOnFirstUse()
        Dim text As String = Nothing
        ' The step is queued before the call, because the welcome screen is shown modally inside
        ' it.
        WhenShown(Of WelcomeScreen)(Sub(w)
                                        text = w.LabelEvaluation.Text
                                        w.OKBtn.PerformClick()
                                    End Sub)
        ' The watchdog turns a screen that never closes into a failure instead of a hang.
        Watchdog(Sub() VSdocmanDispatcher.GetDispatcher(_dte).FirstTimeUseAction())
        ' The label names today's date in short form and a 30-day evaluation.
        Assert.Contains(Date.Today.ToShortDateString() & " and lasts 30 days", text)
        ' The first use has stored the evaluation value in the registry.
        Assert.True(RegistryStorage.HasStoredValue())

        ' Once the evaluation has started, no welcome screen: none shows before the watchdog.
        Watchdog(Sub() VSdocmanDispatcher.GetDispatcher(_dte).FirstTimeUseAction())
    End Sub

    ''' <summary>
    ''' About tells the copy is unregistered, every registration key is refused, and Help starts the
    ''' help viewer (a recording script in its place) on the help file beside the add-in.
    ''' </summary>
    <Fact>
    Public Sub AboutRegistrationAndHelp()
        ' About reports an unregistered copy, a made-up key is refused, and Help opens the help
        ' file beside the add-in at the page for the shown options page.
        Dim viewed As String = Path.Combine(_work, "viewed.txt")
        ' The variable points at the recording script itself, made from the returned folder plus
        ' the script's name.
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", Path.Combine(RecordingScript("chm-viewer", viewed), "chm-viewer"))
        Dim license As String = Nothing
        Try
            OpenMainWindow(Sub(f)
                               WhenShown(Of About)(Sub(a)
                                                       license = a.LabelLicense.Text
                                                       a.OKBtn.PerformClick()
                                                   End Sub)
                               ' Button1 opens the About box, which the step above reads and
                               ' closes.
                               f.Button1.PerformClick()
                               WhenShown(Of RegisterDlg)(Sub(r)
                                                             r.UserNameBox.Text = "User"
                                                             r.KeyBox.Text = "AAAA-BBBB-CCCC-DDDD"
                                                             ' A refused key ends in a message titled "Register",
                                                             ' answered OK. The dialog then stays open, so the
                                                             ' step cancels it.
                                                             Answer("Register", "OK")
                                                             r.RegisterBtn.PerformClick()
                                                             r.CancelBtn.PerformClick()
                                                         End Sub)
                               f.RegisterBtn.PerformClick()
                               ' The Register button stays visible, because the key was refused.
                               Assert.True(f.RegisterBtn.Visible)
                               ' Help opens the topic for the page shown, so Output > General is
                               ' selected first.
                               ShowPage(f, f.NavTree, "Output", "General")
                               f.cmdHelp.PerformClick()
                               WaitFor(Function() File.Exists(viewed))
                               f.cmdOK.PerformClick()
                           End Sub)
        Finally
            ' Assigning Nothing removes the variable for later tests.
            Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", Nothing)
        End Try
        Assert.Equal("Unregistered copy", license)
        Assert.False(EditorBusyState.IsRegistered())
        ' The viewer gets the help file in the test's base folder, followed by "::/" and the page
        ' name "outputopt.htm" for the page shown.
        Assert.Equal(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "vsdocman.chm") & "::/outputopt.htm", File.ReadAllText(viewed).Trim())
    End Sub

#Region "Helpers"

    ''' <summary>
    ''' Registry value names under the key below. Each test saves them, deletes them, and Dispose
    ''' restores them.
    ''' </summary>
    Private Shared ReadOnly EvaluationValues As String() = {"{8C4BC6F0-29BE-472d-B67C-6C32DC515202}", "{8C4BC6F0-29BE-472d-B67C-6C32DC515201}"}
    ''' <summary>
    ''' A fresh random temp folder per instance. It serves as the config home, the export target and
    ''' the home of the scripts.
    ''' </summary>
    Private ReadOnly _work As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    ''' <summary>
    ''' CreateSubKey opens the key if it exists and creates it if not.
    ''' </summary>
    Private ReadOnly _evaluation As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SuppID\Class")
    ''' <summary>
    ''' The values held before the test, in the same order as EvaluationValues, with Nothing for any
    ''' that were absent.
    ''' </summary>
    Private ReadOnly _savedEvaluation As Object()
    Private ReadOnly _server As New Net.HttpListener()
    ''' <summary>
    ''' Starts at the add-in's own assembly version, so the check run when the window opens finds
    ''' nothing newer.
    ''' </summary>
    Private _updateVersion As Version = GetType(UpdateChecker).Assembly.GetName().Version
    ''' <summary>
    ''' Incremented by the server thread once per request, including requests answered with 404.
    ''' </summary>
    Private _updateRequests As Integer
    Private ReadOnly _dte As EnvDTE.DTE
    ''' <summary>
    ''' Only the first failure of a run is kept. Watchdog resets it and rethrows it.
    ''' </summary>
    Private _failure As Exception
    ''' <summary>
    ''' Set first in Dispose, so WhenShown watchers that never found their form stop polling.
    ''' </summary>
    Private _disposed As Boolean

    ''' <summary>
    ''' The config home is set, the registry values cleared and the server started before the
    ''' preferences are written and the sample opened, so the add-in loads these settings.
    ''' </summary>
    Public Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", _work)
        ' The current values are read before they are deleted. GetValue gives Nothing for an
        ' absent value.
        _savedEvaluation = EvaluationValues.Select(Function(name) _evaluation.GetValue(name)).ToArray()
        For Each name As String In EvaluationValues
            ' False makes DeleteValue do nothing, instead of throwing, when the value is absent.
            _evaluation.DeleteValue(name, False)
        Next
        StartUpdateServer()
        Dim prefs As New Preferences()
        prefs.SetDefaultValues()
        ' The prefix ends in "/", so appending the file name gives the server's update file
        ' address.
        prefs.updateInfoUrl = _server.Prefixes.First() & "update.xml"
        ' The preferences file goes in the VSdocman folder under the config home, the file that
        ' StoredPreferences later reloads.
        ProfileSettings.SavePreferencesToFile(Directory.CreateDirectory(Path.Combine(_work, "VSdocman")).FullName & "/Prefs-14_0.xml", prefs)
        _dte = CompileTests.OpenSample()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _disposed = True
        ' Quit runs before the server and registry are restored, while the add-in can still use
        ' them.
        _dte.Quit()
        ' A compile leaves its log writing to its progress dialog, which is closed by now.
        HelpSettings.Logger.Sinks.Clear()
        ' Closing the listener makes the blocked GetContext throw, which ends the server thread.
        _server.Close()
        For i As Integer = 0 To EvaluationValues.Length - 1
            ' A value that was absent before the test is deleted again. Any other value is written
            ' back as it was.
            If _savedEvaluation(i) Is Nothing Then _evaluation.DeleteValue(EvaluationValues(i), False) Else _evaluation.SetValue(EvaluationValues(i), _savedEvaluation(i))
        Next
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Nothing)
    End Sub

    ''' <summary>
    ''' Serves the update file in the format the update check reads, for the version in
    ''' _updateVersion, or answers 404 when that is Nothing.
    ''' </summary>
    Private Sub StartUpdateServer()
        ' Port 0 lets the system pick a free loopback port. The probe is stopped at once so the
        ' HTTP listener can bind that port.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        _server.Prefixes.Add("http://127.0.0.1:" & port & "/")
        _server.Start()
        ' The server loop runs until GetContext throws, which happens when the listener is closed.
        ' The empty Catch then ends the thread quietly.
        Dim serve As New Threading.Thread(Sub()
                                              Try
                                                  Do
                                                      Dim context As Net.HttpListenerContext = _server.GetContext()
                                                      _updateRequests += 1
                                                      ' Read once per request, so a change made by a test
                                                      ' affects the next request and not one already in
                                                      ' progress.
                                                      Dim v As Version = _updateVersion
                                                      If v Is Nothing Then
                                                          context.Response.StatusCode = 404
                                                      Else
                                                          ' The version parts come from v. For 99.1.2 the
                                                          ' major, minor and build elements hold 99, 1 and 2,
                                                          ' which the update window shows as "Latest version:
                                                          ' 99.1.2".
                                                          Dim body As Byte() = Text.Encoding.UTF8.GetBytes(
                                                              "<vsdocman-update><update-info-xml-url>update.xml</update-info-xml-url><release latest=""yes"">" &
                                                              "<download-url>http://127.0.0.1/download</download-url><home-url>-</home-url><buy-url>-</buy-url><release-notes-url>-</release-notes-url>" &
                                                              "<whats-new>Faster compiles.</whats-new><version><major>" & v.Major & "</major><minor>" & v.Minor & "</minor><build>" & v.Build & "</build></version>" &
                                                              "<date><day>1</day><month>2</month><year>2030</year></date></release></vsdocman-update>")
                                                          context.Response.OutputStream.Write(body, 0, body.Length)
                                                      End If
                                                      ' Closing the response sends it, whether it is the
                                                      ' 404 with an empty body or the XML.
                                                      context.Response.Close()
                                                  Loop
                                              Catch
                                              End Try
                                          End Sub)
        ' A background thread does not keep the test process alive after the runs end.
        serve.IsBackground = True
        serve.Start()
    End Sub

    Private Function StoredPreferences() As Preferences
        ' Loads the stored preferences afresh on each call, so it reflects only what has been
        ' saved.
        Return ProfileSettings.LoadPreferences(_dte)
    End Function

    Private Function StoredProject(ByVal name As String) As ProjectProfile
        Dim profile As New ProjectProfile()
        ' Loads the project's "default" profile, looking up the project by name.
        ProjectSettings2.LoadProfileForProject(CompileTests.FindProject(_dte, name), "default", profile)
        Return profile
    End Function

    ''' <summary>
    ''' Runs the add-in's command that opens the main window, with drive run on the window once it
    ''' is shown. A failure inside closes the window and is thrown here.
    ''' </summary>
    Private Sub OpenMainWindow(ByVal drive As Action(Of VSdocmanMainForm))
        ' The watcher must exist before the command runs, because the command does not return
        ' while the window is open.
        WhenShown(drive)
        Watchdog(Sub() _dte.ExecuteCommand("Zalnolor.VSdocman.Connect.OpenVSdocman"))
    End Sub

    ''' <summary>
    ''' Runs action; forms still open after 60 seconds are closed, every minute, and the test fails.
    ''' </summary>
    Private Sub Watchdog(ByVal action As Action)
        ' Cleared so a failure from an earlier run is not thrown again.
        _failure = Nothing
        Dim done As Boolean = False
        Dim watch As New Threading.Thread(Sub()
                                              Do
                                                  ' Checks done every 100 ms, 600 times, giving 60
                                                  ' seconds before each timeout, and repeats for every
                                                  ' further minute.
                                                  For i As Integer = 1 To 600
                                                      If done Then Return
                                                      Threading.Thread.Sleep(100)
                                                  Next
                                                  Dim open As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault()
                                                  ' The failure is posted to the newest open form, so
                                                  ' Fail runs on that form's UI thread. It lists the
                                                  ' titles of all forms still open.
                                                  If open IsNot Nothing Then open.BeginInvoke(New MethodInvoker(Sub() Fail(New TimeoutException("Still open: " & String.Join(", ", Application.OpenForms.Cast(Of Form)().Select(Function(f) f.Text))))))
                                              Loop
                                          End Sub)
        watch.IsBackground = True
        watch.Start()
        Try
            action()
        Finally
            ' Set in Finally, so the watch thread stops even when the command throws.
            done = True
        End Try
        ' A failure recorded on a window's thread is thrown here, on the test's thread, with the
        ' original as its inner exception.
        If _failure IsNot Nothing Then Throw New Exception("Failed in a window", _failure)
    End Sub

    Private Sub Fail(ByVal ex As Exception)
        If _failure Is Nothing Then _failure = ex
        ' Forms are taken newest first, so dialogs are closed before the windows that opened them.
        ' ToList copies the list, because closing forms changes OpenForms. The main window gets OK
        ' and every other form Cancel.
        For Each form As Form In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
            form.DialogResult = If(TypeOf form Is VSdocmanMainForm, DialogResult.OK, DialogResult.Cancel)
        Next
    End Sub

    ''' <summary>
    ''' Runs the step on the first shown form of type T (with the given title, if any; a standard
    ''' dialog is one of Windows Forms' own), posted to the form's own message loop.
    ''' </summary>
    Private Sub WhenShown(Of T As Form)(ByVal [step] As Action(Of T), Optional ByVal title As String = Nothing, Optional ByVal standardDialog As Boolean = False)
        ' The watcher polls every 100 ms until it finds a visible form of type T that passes the
        ' title and standard-dialog filters, or until the test is disposed.
        Dim watcher As New Threading.Thread(Sub()
                                                Dim form As T = Nothing
                                                Do While form Is Nothing AndAlso Not _disposed
                                                    Threading.Thread.Sleep(100)
                                                    Try
                                                        ' A standard dialog must come from the Windows Forms
                                                        ' assembly itself. That way the add-in's own forms,
                                                        ' which are also Forms, do not match Answer's
                                                        ' watchers.
                                                        form = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso (title Is Nothing OrElse f.Text = title) AndAlso (Not standardDialog OrElse f.GetType().Assembly Is GetType(Form).Assembly))
                                                    Catch ex As InvalidOperationException
                                                    End Try
                                                Loop
                                                ' A watcher stopped by Dispose before finding its
                                                ' form does nothing.
                                                If form Is Nothing Then Return
                                                ' BeginInvoke runs the step on the form's own
                                                ' thread. Any exception goes to Fail, which closes
                                                ' all forms so the blocked command can return.
                                                form.BeginInvoke(New MethodInvoker(Sub()
                                                                                       Try
                                                                                           [step](form)
                                                                                       Catch ex As Exception
                                                                                           Fail(ex)
                                                                                       End Try
                                                                                   End Sub))
                                            End Sub)
        watcher.IsBackground = True
        watcher.Start()
    End Sub

    ''' <summary>
    ''' Clicks the button of a message box (or a file dialog) with this title, or with any title.
    ''' </summary>
    Private Sub Answer(ByVal title As String, ByVal button As String)
        ' The "&" mnemonic markers are stripped before comparing, so "&Yes" matches "Yes". If no
        ' button matches, First throws and the test fails through Fail.
        WhenShown(Of Form)(Sub(d) AllControls(d).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = button).PerformClick(), title, True)
    End Sub

    ''' <summary>
    ''' Types the file name into the file dialog with this title and clicks its button.
    ''' </summary>
    Private Sub AnswerFileDialog(ByVal title As String, ByVal button As String, ByVal fileName As String)
        WhenShown(Of Form)(Sub(d)
                               ' The file name box is the first combo box whose type is exactly
                               ' ComboBox and whose style is DropDown. Subclassed or list-only
                               ' combos are skipped.
                               AllControls(d).OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                               ' Unlike Answer, the button text here must match exactly, with no
                               ' mnemonic stripping.
                               AllControls(d).OfType(Of Button)().First(Function(b) b.Text = button).PerformClick()
                           End Sub, title, True)
    End Sub

    ''' <summary>
    ''' Runs the step on the progress dialog's own thread once the compile has ended with this
    ''' title and its OK button is enabled.
    ''' </summary>
    Private Sub WhenCompiled(ByVal [step] As Action(Of ProgressDlg), Optional ByVal title As String = "Compilation status:")
        Dim watcher As New Threading.Thread(Sub()
                                                ' The wait lasts until the dialog is visible with
                                                ' the expected title and the dispatcher no longer
                                                ' reports a compile, or until WaitFor's 30 seconds
                                                ' run out.
                                                WaitFor(Function() HelpSettings.ProgressDialog IsNot Nothing AndAlso HelpSettings.ProgressDialog.Visible AndAlso HelpSettings.ProgressDialog.Text = title AndAlso Not VSdocmanDispatcher.GetDispatcher(_dte)._isCompiling)
                                                Dim d As ProgressDlg = HelpSettings.ProgressDialog
                                                ' BeginInvoke runs the step on the thread that owns
                                                ' the progress dialog.
                                                d.BeginInvoke(New MethodInvoker(Sub() [step](d)))
                                            End Sub)
        watcher.IsBackground = True
        watcher.Start()
    End Sub

    Private Shared Sub ShowPage(ByVal f As VSdocmanMainForm, ByVal tree As TreeView, ByVal group As String, ByVal page As String)
        ' A page from NavTree shows the project options pane, and any other tree shows the
        ' preferences pane.
        f.NavigationBar1.SelectedPane = If(tree Is f.NavTree, f.ProjOptionsNavigationPane, f.PreferencesNavigationPane)
        ' First throws if the group or page text is not found, which fails the test inside its
        ' step.
        tree.SelectedNode = tree.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = group).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = page)
    End Sub

    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        ' Gives up silently after 30 seconds. The caller's next action or assertion then fails
        ' instead.
        Dim until As Date = Date.Now.AddSeconds(30)
        Do Until condition() OrElse Date.Now > until
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' Writes an executable script that records its arguments in the file; returns its folder.
    ''' </summary>
    Private Function RecordingScript(ByVal name As String, ByVal record As String) As String
        Dim folder As String = Directory.CreateDirectory(Path.Combine(_work, "bin")).FullName
        Dim script As String = Path.Combine(folder, name)
        ' The script writes its arguments to a ".part" file and then renames it, so a waiting test
        ' never reads a half-written record.
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ""$@"" > """ & record & ".part"" && mv """ & record & ".part"" """ & record & """" & vbLf)
        ' The script is made executable and the test waits for chmod to finish before using it.
        Process.Start("chmod", "+x " & script).WaitForExit()
        Return folder
    End Function

    Private Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        ' Returns every control under parent in depth-first order, each parent before its
        ' children, but not parent itself.
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Private Shared Function AllNodes(ByVal nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        ' Returns every node in the collection and its subtrees, each node before its children.
        Return nodes.Cast(Of TreeNode)().SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

#End Region

End Class
