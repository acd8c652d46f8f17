' Switches which settings panel the options form shows as the user moves between navigation bar
' panes and the two option trees, and handles exporting, importing, resetting and copying stored
' settings as well as the form's first load. Selecting a pane or a tree node hides every panel,
' walks down to the first leaf node, maps that leaf's full path text to one panel, shows it with
' its parent, and points context help at it. Settings are reached through _settingsState and
' _selectedProfile. The import, reset and load handlers end with LoadCurrentProjectProfile so the
' controls show the new values, while export and copy save pending edits first. Each event handler
' ends in an empty Catch, so any exception stops it silently, possibly after some steps have
' already run.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Zalnolor.VSdocman.Settings
Imports EnvDTE

Partial Friend Class VSdocmanMainForm
    Inherits System.Windows.Forms.Form

    Private ReadOnly Property SettingsState() As Settings.SettingsManager
        Get
            Return _settingsState
        End Get
    End Property

    ''' <summary>
    ''' Reads through _selectedProfile without a check, so reading it throws NullReferenceException
    ''' when no profile is selected; the handlers that use it catch this.
    ''' </summary>
    Private ReadOnly Property CurrentProject() As Project
        Get
            Return _selectedProfile.Project
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing instead of throwing when no settings manager exists; otherwise the manager
    ''' looks up the settings for CurrentProject.
    ''' </summary>
    Private ReadOnly Property CurrentProjectSettings() As Settings.ProjectSettings2
        Get
            If (SettingsState IsNot Nothing) Then
                Return SettingsState.GetProjectSettings(CurrentProject)
            End If

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The compile pane shows PanelCompile directly with no tree lookup, while the preferences and
    ''' project options panes hand their tree's selected node to ShowPanelForNode, which hides
    ''' PanelCompile again.
    ''' </summary>
    Private Sub NavigationBar1_SelectionChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles NavigationBar1.SelectionChanged
        Try

            If (NavigationBar1.SelectedPane Is CompileNavigationPane) Then
                NavigationBarPanel_comment1.Visible = False
                NavigationBarPanel_comment2.Visible = False
                NavigationBarPanel_comment3.Visible = False
                NavigationBarPanel_comment4.Visible = False
                NavigationBarPanel_comment5.Visible = False
                NavigationBarPanel_comment6.Visible = False
                NavigationBarPanel_comment7.Visible = False
                NavigationBarPanel_comment8.Visible = False
                NavigationBarPanel_comment9.Visible = False
                NavigationBarPanel_comment10.Visible = False
                NavigationBarPanel_comment11.Visible = False

                NavigationBarPanel_compile1.Visible = False
                NavigationBarPanel_compile2.Visible = False
                NavigationBarPanel_compile2b.Visible = False
                NavigationBarPanel_compile3.Visible = False
                NavigationBarPanel_compile4.Visible = False

                NavigationBarPanel_editor1.Visible = False
                NavigationBarPanel_editor2.Visible = False

                NavigationBarPanel_misc1.Visible = False
                NavigationBarPanel_misc2.Visible = False
                NavigationBarPanel_misc3.Visible = False

                NavigationBarPanel_miscprefs1.Visible = False
                NavigationBarPanel_miscprefs2.Visible = False

                NavigationBarPanel_output1.Visible = False
                NavigationBarPanel_output2.Visible = False
                NavigationBarPanel_output3.Visible = False
                NavigationBarPanel_output4.Visible = False
                NavigationBarPanel_output5.Visible = False
                NavigationBarPanel_output6.Visible = False
                NavigationBarPanel_output7.Visible = False

                PanelPreferences.Visible = False
                PanelProjectOptions.Visible = False
                ' Only PanelCompile is left visible on this branch, and no help keyword is set
                ' here, unlike the tree-driven panels.
                PanelCompile.Visible = True
            ElseIf NavigationBar1.SelectedPane Is PreferencesNavigationPane Then

                ' if no node is selected, then select the first node in the list, so that something is shown
                If PrefsTree.SelectedNode Is Nothing Then PrefsTree.SelectedNode = PrefsTree.Nodes(0)

                ShowPanelForNode(PrefsTree.SelectedNode)
            ElseIf (NavigationBar1.SelectedPane Is ProjOptionsNavigationPane) Then
                ' The profile label and selector are made visible on this branch only; the other
                ' branches leave their visibility as it was.
                Label78.Visible = True
                ProfilesComboBox.Visible = True

                ' if no node is selected, then select the first node in the list, so that something is shown
                If NavTree.SelectedNode Is Nothing Then NavTree.SelectedNode = NavTree.Nodes(0)

                ShowPanelForNode(NavTree.SelectedNode)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Hides every panel first so at most one ends up shown, then resolves the node to its first
    ''' leaf and picks a panel by the leaf's full path text. For example, with the default "\"
    ''' separator, a leaf whose path is "Output\Custom Topics" selects NavigationBarPanel_output7
    ''' and also refills the custom topic tree.
    ''' </summary>
    Private Sub ShowPanelForNode(ByVal node As TreeNode)
        NavigationBarPanel_comment1.Visible = False
        NavigationBarPanel_comment2.Visible = False
        NavigationBarPanel_comment3.Visible = False
        NavigationBarPanel_comment4.Visible = False
        NavigationBarPanel_comment5.Visible = False
        NavigationBarPanel_comment6.Visible = False
        NavigationBarPanel_comment7.Visible = False
        NavigationBarPanel_comment8.Visible = False
        NavigationBarPanel_comment9.Visible = False
        NavigationBarPanel_comment10.Visible = False
        NavigationBarPanel_comment11.Visible = False

        NavigationBarPanel_compile1.Visible = False
        NavigationBarPanel_compile2.Visible = False
        NavigationBarPanel_compile2b.Visible = False
        NavigationBarPanel_compile3.Visible = False
        NavigationBarPanel_compile4.Visible = False

        NavigationBarPanel_editor1.Visible = False
        NavigationBarPanel_editor2.Visible = False

        NavigationBarPanel_misc1.Visible = False
        NavigationBarPanel_misc2.Visible = False
        NavigationBarPanel_misc3.Visible = False

        NavigationBarPanel_miscprefs1.Visible = False
        NavigationBarPanel_miscprefs2.Visible = False

        NavigationBarPanel_output1.Visible = False
        NavigationBarPanel_output2.Visible = False
        NavigationBarPanel_output3.Visible = False
        NavigationBarPanel_output4.Visible = False
        NavigationBarPanel_output5.Visible = False
        NavigationBarPanel_output6.Visible = False
        NavigationBarPanel_output7.Visible = False

        PanelPreferences.Visible = False
        PanelProjectOptions.Visible = False
        PanelCompile.Visible = False

        Dim panel As ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel = Nothing

        ' The tree is read before node is replaced; the leaf is a descendant, so it belongs to the
        ' same tree.
        Dim tree As TreeView = node.TreeView
        node = GetFirstLeafNode(node)
        ' The Case strings are built with the tree's own separator, so matching still works if
        ' PathSeparator is changed.
        Dim separator As String = tree.PathSeparator

        ' Matching uses the node texts exactly, so renaming a node in either tree needs the same
        ' change here. Panel names do not follow the headings: "Output" + "Context Help" uses a
        ' compile panel and "Output" + "Page Setup" uses a misc panel.
        Select Case node.FullPath
            Case "Code Members" & separator & "Member Types"
                panel = NavigationBarPanel_compile1
            Case "Code Members" & separator & "Files"
                panel = NavigationBarPanel_compile2
            Case "Code Members" & separator & "Regex Filters"
                panel = NavigationBarPanel_compile2b
            Case "Output" & separator & "Context Help"
                panel = NavigationBarPanel_compile3
            Case "Code Members" & separator & "Conditional Compilation"
                panel = NavigationBarPanel_compile4

            Case "Comments" & separator & "General"
                panel = NavigationBarPanel_comment1
            Case "Comments" & separator & "User-defined Tags"
                panel = NavigationBarPanel_comment3
            Case "Comment Templates" & separator & "Methods"
                panel = NavigationBarPanel_comment2
            Case "Comment Templates" & separator & "Constructors"
                panel = NavigationBarPanel_comment4
            Case "Comment Templates" & separator & "Properties"
                panel = NavigationBarPanel_comment5
            Case "Comment Templates" & separator & "Events"
                panel = NavigationBarPanel_comment6
            Case "Comment Templates" & separator & "Classes"
                panel = NavigationBarPanel_comment7
            Case "Comment Templates" & separator & "Interfaces"
                panel = NavigationBarPanel_comment8
            Case "Comment Templates" & separator & "Structures"
                panel = NavigationBarPanel_comment9
            Case "Comment Templates" & separator & "Fields & Constants"
                panel = NavigationBarPanel_comment10
            Case "Comment Templates" & separator & "Parameters"
                panel = NavigationBarPanel_comment11

            Case "Output" & separator & "General"
                panel = NavigationBarPanel_output1
            Case "Output" & separator & "Documentation Format"
                panel = NavigationBarPanel_output5
            Case "Output" & separator & "Custom Topics"
                panel = NavigationBarPanel_output7
                ' Filled every time this panel is chosen, so the topic tree reflects the current
                ' settings when it is shown.
                FillCustomTopicTree()
            Case "Output" & separator & "Syntax & Source Code"
                panel = NavigationBarPanel_output2
            Case "Output" & separator & "Platforms & Frameworks"
                panel = NavigationBarPanel_output3
            Case "Output" & separator & "File Names"
                panel = NavigationBarPanel_output4
            Case "Output" & separator & "Enumerations"
                panel = NavigationBarPanel_output6

            Case "Comment Editor" & separator & "Others"
                panel = NavigationBarPanel_editor1
            Case "Comment Editor" & separator & "Editor Window"
                panel = NavigationBarPanel_editor2

            Case "Miscellanous" & separator & "Root Namespace"
                panel = NavigationBarPanel_misc1
            Case "Output" & separator & "Page Setup"
                panel = NavigationBarPanel_misc2
            Case "Miscellanous" & separator & "Custom Variables"
                panel = NavigationBarPanel_misc3

            Case "Miscellanous" & separator & "Environment"
                panel = NavigationBarPanel_miscprefs1
            Case "Miscellanous" & separator & "Updates"
                panel = NavigationBarPanel_miscprefs2
        End Select

        ' When no Case matched, panel is still Nothing and this line throws; the calling handlers
        ' catch it, leaving every panel hidden.
        panel.Visible = True
        ' The parent container may be one of the panels hidden at the top of this method, so it
        ' has to be shown again along with the panel.
        panel.Parent.Visible = True

        ' register help topic for the corresponding panel selected in the
        ' navigation tree
        ContextHelp.SetHelpKeyword(tree, ContextHelp.GetHelpKeyword(panel))
    End Sub

    ''' <summary>
    ''' Follows FirstNode down until it reaches a node without children; a node that is already a
    ''' leaf is returned unchanged. For a chain A, B, C it returns C. The result is never Nothing
    ''' when node is not Nothing.
    ''' </summary>
    Private Function GetFirstLeafNode(ByVal node As TreeNode) As TreeNode

        Do Until IsNothing(node.FirstNode) = True
            node = node.FirstNode
        Loop

        ' Assigning to the function name sets the return value.
        GetFirstLeafNode = node

    End Function

    ''' <summary>
    ''' Serves both the project options tree and the preferences tree.
    ''' </summary>
    Private Sub PrefsTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles NavTree.AfterSelect, PrefsTree.AfterSelect
        Try

            ' Both branches reach the same leaf, because ShowPanelForNode descends to the first
            ' leaf anyway.
            If IsNothing(e.Node.FirstNode) = True Then
                ShowPanelForNode(e.Node)
            Else
                ShowPanelForNode(e.Node.FirstNode)
            End If
        Catch
        End Try
    End Sub

    Private Sub ButtonExportPrefs_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ButtonExportPrefs.Click
        Try

            ' A new dialog is created on every click, so no previous file name or settings carry
            ' over.
            Dim dlg As New SaveFileDialog
            With dlg
                .Title = "Export VSdocman Options"
                .Filter = "XML file (*.xml)|*.xml|All files (*.*)|*.*"
                .AddExtension = True

                Dim res As DialogResult = .ShowDialog()
                ' Or evaluates both sides; a dialog closed with no file name gives a length of 0,
                ' and the export stops here.
                If res = DialogResult.Cancel Or Len(.FileName) = 0 Then Exit Sub


                ' Runs before writing, so whatever SaveAllSettings commits to the preferences is
                ' part of the exported file.
                SaveAllSettings()
                Settings.ProfileSettings.SavePreferencesToFile(.FileName, SettingsState.CurrentPreferences)
            End With

        Catch
        End Try
    End Sub  'ButtonExportPrefs_Click

    Private Sub ButtonImportPrefs_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ButtonImportPrefs.Click
        Try

            ' Uses the form's shared FileDialog, so Title and Filter are set again on each import.
            With FileDialog
                .Title = "Import VSdocman Options"
                .Filter = "XML file (*.xml)|*.xml|All files (*.*)|*.*"
                .AddExtension = True

                Dim res As DialogResult = .ShowDialog()
                If res = DialogResult.Cancel Or Len(.FileName) = 0 Then Exit Sub


                ' Reads the file into the existing CurrentPreferences object rather than replacing
                ' it.
                Settings.ProfileSettings.LoadPreferencesFromFile(.FileName, SettingsState.CurrentPreferences)

                ' Reloads the controls so the imported values appear on screen.
                LoadCurrentProjectProfile()
            End With

        Catch
        End Try
    End Sub  'ButtonImportPrefs_Click

    Private Sub ButtonResetPrefs_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ButtonResetPrefs.Click
        Try

            ' ask user if sure...
            Dim Res As DialogResult = MessageBox.Show("Do you really want to reset VSdocman options to the factory settings?" & vbCrLf & vbCrLf & _
                                                      "This will only reset VSdocman options. Project properties will not be changed.", _
                                                      "Really reset VSdocman options?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            ' Only an explicit Yes continues; No or closing the box leaves the options untouched.
            If Res <> DialogResult.Yes Then
                Exit Sub
            End If


            ' Only the preferences object is reset, which matches the message shown: project
            ' properties stay as they are.
            SettingsState.CurrentPreferences.SetDefaultValues()

            ' Refreshes the controls so they show the default values.
            LoadCurrentProjectProfile()
        Catch
        End Try
    End Sub  'ButtonResetPrefs_Click

    Private Sub ButtonCopyProjProps_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ButtonCopyProjProps.Click
        Try

            ' Without a current project there is nothing to copy from or to, so the click does
            ' nothing.
            If (Not CurrentProject Is Nothing) Then

                ' The list offered for copying holds every project with stored settings, plus
                ' SolutionStore.Project inserted at index 0 so it comes first.
                Dim projectList As List(Of Project) = New List(Of Project)(SettingsState.ProjectSettingsData.Keys)
                ' Inserting at index 0 puts SolutionStore.Project first, ahead of the projects
                ' that come from the settings keys.
                projectList.Insert(0, SettingsState.SolutionStore.Project)

                Dim dlg As New Settings.Gui.CopyProjectProperties(CurrentProject, projectList)
                Dim res As DialogResult = dlg.ShowDialog()
                ' Only OK continues; any other result leaves all project settings unchanged.
                If res <> DialogResult.OK Then Exit Sub

                ' Save the current profile to a copied project
                ' to prevent unsaved properties getting lost
                SaveProjectSettings()

                ' Copy project settings
                SettingsState.CopySettings(dlg.FromProject, dlg.ToProjects, dlg.PropertiesToCopy)
            End If
        Catch

        End Try
    End Sub  'ButtonCopyProjProps_Click

    Private Sub VSdocmanMainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' center the form
            Try
                Dim formScreen As Screen = Screen.FromControl(Me)
                ' Centers on the form's own screen, offset by that screen's origin. Example:
                ' screen width 1920 at left 0 and form width 800 gives (1920 - 800) / 2 = 560;
                ' with width 1921 the value 560.5 becomes 560, because CType rounds halves to the
                ' even integer.
                Me.Left = CType((formScreen.Bounds.Width - Width) / 2, Integer) + formScreen.Bounds.Left
                Me.Top = CType((formScreen.Bounds.Height - Height) / 2, Integer) + formScreen.Bounds.Top

                ' Runs after centering, so any position the stored layout sets takes priority over
                ' the centered one.
                LoadWindowLayout()
                ' register for the help (F1 events)
                ContextHelp.HelpNamespace = HelpSettings.HelpFileName
            Catch
            End Try

            ' RegisterBtn is shown only when IsRegistered returns False.
            If (EditorBusyState.IsRegistered() = False) Then
                RegisterBtn.Visible = True
            Else
                RegisterBtn.Visible = False
            End If

            ' Runs after the inner Try, so the controls are filled even if centering or help
            ' registration failed. The stored preferences are shown too, not only the profile.
            LoadCurrentProjectProfile()
        Catch
        End Try

    End Sub  'VSdocmanMainForm_Load

End Class
