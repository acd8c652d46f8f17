Imports System.IO
Imports Microsoft.Win32
Imports EnvDTE

Imports Zalnolor.Controls
Imports Zalnolor.VSdocman.Settings

Partial Friend Class VSdocmanMainForm
  Inherits Form

#Region "MAIN FORM"
  Private Sub PanelCompile_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PanelCompile.MouseClick
    Try
      Dim clickPoint As Point = e.Location
      ' Only clicks within the vertical band of DropDownButtonProjects2 open the menu. The rest
      ' of the panel ignores them.
      If clickPoint.Y < DropDownButtonProjects2.Top OrElse clickPoint.Y > DropDownButtonProjects2.Bottom Then
        Exit Sub
      End If
      ' The menu spans from LabelDummyHelper's left edge to the button's right edge and opens
      ' just below the button.
      BuildProjectMenu(Me.ContextMenuStripProjects,
          DropDownButtonProjects2.Right - Me.LabelDummyHelper.Left)
      ContextMenuStripProjects.Show(PanelCompile, LabelDummyHelper.Left, DropDownButtonProjects2.Bottom)

    Catch
    End Try
  End Sub

  Private Sub BuildProjectMenu(menu As ContextMenuStrip, width As Integer)

    Dim selProjName As String = DteProjectHelper.GetFolderName(Me.CurrentProject.Name)
    Dim projectNames As New List(Of String)

    ' The main project goes first in the list. Combined projects are sorted by their names and appended after the main project.
    For Each projectSettings As ProjectSettings2 In Me.SettingsState.ProjectSettingsData.Values
      projectNames.Add(DteProjectHelper.GetFolderName(projectSettings.Project.Name))
    Next
    projectNames.Sort()
    ' The main project goes through GetFolderName too, as the click handler compares that form.
    ' It always comes first, whatever its sort order.
    projectNames.Insert(0, DteProjectHelper.GetFolderName(SettingsState.SolutionFolderSettings.Project.Name))

    ' Items have AutoSize off, so sizes are set by hand. Each item takes the menu width, and the
    ' menu height is the sum of the item heights plus padding. For example, five 22-pixel items
    ' with 2-pixel top and bottom padding give 114.
    menu.Width = width
    menu.Items.Clear()
    ' create menu items
    Dim menuHeight As Integer = 0
    Dim mi As ToolStripItem
    For Each projectToAdd As String In projectNames
      mi = menu.Items.Add(projectToAdd)
      mi.ToolTipText = projectToAdd
      mi.AutoSize = False
      mi.Width = menu.Width
      menuHeight += mi.Height
      ' determine currently selected project (one from menu list)
      If projectToAdd = selProjName Then
        mi.Select()
      End If
      ' change the fore color of main project
      If projectToAdd = DteProjectHelper.GetFolderName(SettingsState.SolutionFolderSettings.Project.Name) Then
        mi.ForeColor = Color.DarkGreen
      End If
    Next

    menu.Height = menuHeight + menu.Padding.Top + menu.Padding.Bottom

  End Sub

  Private Sub ContextMenuStripProjects_ItemClicked(sender As Object,
      e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStripProjects.ItemClicked

    Try

      ' Edits to the current project are saved before the controls are overwritten with the new
      ' profile.
      Me.SaveProjectSettings()

      Dim selProject As Project = Nothing

      For Each projectSettings As ProjectSettings2 In Me.SettingsState.ProjectSettingsData.Values
        ' If several profiles share a folder name, the last one wins. The main project is tried
        ' only when none matched.
        If e.ClickedItem.Text = DteProjectHelper.GetFolderName(projectSettings.Project.Name) Then
          selProject = projectSettings.Project
        End If
      Next
      If selProject Is Nothing AndAlso e.ClickedItem.Text = DteProjectHelper.GetFolderName(SettingsState.SolutionFolderSettings.Project.Name) Then
        selProject = SettingsState.SolutionFolderSettings.Project
      End If
      ' A click that matches no project leaves the form as it is.
      If selProject Is Nothing Then Exit Sub

      ApplyProjectSelection(selProject)

    Catch
    End Try

  End Sub

  ''' <summary>
  ''' Switches all the form's data to show another project's profile.
  ''' </summary>
  ''' <param name="project">Switch to this project.</param>
  Private Sub ApplyProjectSelection(project As EnvDTE.Project)

    ' The order matters: the profile is loaded, copied into the form, shown in the controls, and
    ' then the panels are repainted for the new project.
    Dim prProfile As New ProjectProfile()
    Dim pDef As ProjectSettings2 = Me.SettingsState.GetProjectSettings(project)
    pDef.LoadProfile(Me.GetProjectProfileName(project), prProfile)

    Me.CopyProjectProfile(prProfile)
    Me.LoadProfileIntoControls()
    Me.PanelProjectOptions.Invalidate()
    Me.PanelCompile.Invalidate()

  End Sub

  Private Sub BrowseTemplBtn_Click(sender As Object, e As EventArgs) Handles BrowseTemplBtn.Click
    Try
      Dim bffParams As New NativeFolderBrowser(Me.Handle)
      With bffParams
        .Title = "Templates Folder"
        .UseNewDialogStyle = True
        .ShowStatusText = True
      End With

      Dim selectedFolder As String = bffParams.ShowDialogAt(TemplatesFolderBox.Text)
      ' An empty result means the dialog was cancelled, and the box keeps its value.
      If selectedFolder = "" Then
        Exit Sub
      End If

      TemplatesFolderBox.Text = selectedFolder
      ' Rebuild at once, since the text was set from code and the box may never get the focus it
      ' needs to raise Leave.
      RefreshTemplateList()
    Catch
    End Try
  End Sub

  Private Sub OnTemplatesFolderChanged(sender As Object,
      e As EventArgs) Handles TemplatesFolderBox.TextChanged
    Try
      Me._selectedProfile.templateFolder = TemplatesFolderBox.Text
      ' TextChanged only marks the folder as edited. The list is rebuilt on Leave, so typing a
      ' path doesn't rescan the disk on each key.
      _templatesFolderEdited = True
    Catch
    End Try
  End Sub

  Private Sub CommitTemplatesFolder(sender As Object,
      e As EventArgs) Handles TemplatesFolderBox.Leave
    Try
      ' Refresh only when the text changed since the last Leave, then clear the mark.
      If _templatesFolderEdited Then
        RefreshTemplateList()
      End If
      _templatesFolderEdited = False
    Catch
    End Try
  End Sub

  Private Sub RefreshTemplateList()
    Try

      TemplateDescriptionBox.Text = String.Empty
      Templateslist.Items.Clear()

      Dim templates() As String = Directory.GetFiles(Me._selectedProfile.ResolvedTemplateFolder,
          "*.vbdt")
      Dim template As String
      For Each template In templates
        Dim templateFile As New FileInfo(template)
        Dim fName As String = templateFile.Name
        ' Strips the 5 characters of ".vbdt", so "Default.vbdt" becomes "Default". The same name
        ' form is used to find the current template below.
        fName = Strings.Left(fName, Len(fName) - Len(".vbdt"))
        Templateslist.Items.Add(fName)
      Next

      Dim fInfo As New FileInfo(Me._selectedProfile.templatePath)
      Dim tName As String = fInfo.Name
      tName = Strings.Left(tName, Len(tName) - Len(".vbdt"))

      Dim t As Integer

      For t = 0 To Templateslist.Items.Count - 1
        If CStr(Templateslist.Items.Item(t)) = tName Then
          ' Setting SelectedIndex raises Templateslist_SelectedIndexChanged, which rewrites
          ' templatePath and the description. Setting t to Count ends the loop after the first
          ' match.
          Templateslist.SelectedIndex = t
          t = Templateslist.Items.Count
        End If
      Next

      ' When nothing matched, the first template is picked, which also replaces templatePath
      ' through the index change. An empty or missing folder leaves the list empty and
      ' templatePath unchanged.
      If Templateslist.Items.Count > 0 And Templateslist.SelectedIndex < 0 Then
        'If the current template is not in the list, the first one is selected
        Templateslist.SelectedIndex = 0
      End If


    Catch

    End Try
  End Sub

  Private Sub RefreshLanguageList()
    Try

      TemplateLangCombo.Items.Clear()

      ' Only files in the "localizations" subfolder that fit ??-??.txt are offered. The file
      ' name without extension is the locale code kept in templateLocale.
      Dim langs() As String =
          Directory.GetFiles(Path.Combine(Me._selectedProfile.ResolvedTemplateFolder, "localizations"), "??-??.txt")
      Dim lang As String
      For Each lang In langs
        Dim bName As String = System.IO.Path.GetFileNameWithoutExtension(lang)
        TemplateLangCombo.Items.Add(bName)
      Next

      Dim selLang As String = Me._selectedProfile.templateLocale
      For t As Integer = 0 To TemplateLangCombo.Items.Count - 1
        If CStr(TemplateLangCombo.Items.Item(t)) = selLang Then
          TemplateLangCombo.SelectedIndex = t
          t = TemplateLangCombo.Items.Count
        End If
      Next

      ' As with templates, the first language is taken when the stored locale is not found, and
      ' its change handler stores it.
      If TemplateLangCombo.Items.Count > 0 And TemplateLangCombo.SelectedIndex < 0 Then
        'If the current language is not in the list, the first one is selected
        TemplateLangCombo.SelectedIndex = 0
      End If

    Catch

    End Try
  End Sub

  Private Sub TemplateLangCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TemplateLangCombo.SelectedIndexChanged
    Try
      ' The description is re-read in the newly chosen language.
      Me._selectedProfile.templateLocale = TemplateLangCombo.Text
      Dim t As New TemplateExpander(Me._selectedProfile)
      TemplateDescriptionBox.Text = t.ReadDescription(_selectedProfile.templatePath,
                                                      _selectedProfile.templateLocale)
    Catch
    End Try
  End Sub

  Private Sub Templateslist_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Templateslist.SelectedIndexChanged
    Try
      ' The path is rebuilt from the resolved folder and the listed name, so it always points
      ' into the folder that was listed.
      Me._selectedProfile.templatePath = Me._selectedProfile.ResolvedTemplateFolder & "\" &
                                         Me.Templateslist.SelectedItem.ToString & ".vbdt"
      Dim t As New TemplateExpander(Me._selectedProfile)
      TemplateDescriptionBox.Text = t.ReadDescription(_selectedProfile.templatePath,
                                                      _selectedProfile.templateLocale)
    Catch

    End Try
  End Sub

  Private Sub HelpTitleBox_TextChanged(sender As Object, e As EventArgs) Handles HelpTitleBox.TextChanged
    Try
      Me._selectedProfile.helpTitle = HelpTitleBox.Text
    Catch
    End Try
  End Sub

  Private Sub OutputFolderBox_TextChanged(sender As Object, e As EventArgs) Handles OutputFolderBox.TextChanged
    Try
      Me._selectedProfile.outputPath = OutputFolderBox.Text
    Catch
    End Try
  End Sub


  Private Sub BrowseOutputBtn_Click(sender As Object, e As EventArgs) Handles BrowseOutputBtn.Click
    Try
      Dim bffParams As New NativeFolderBrowser(Me.Handle)
      With bffParams
        .Title = "Output Folder"
        .UseNewDialogStyle = True
        .ShowStatusText = True
      End With

      Dim selectedFolder As String = bffParams.ShowDialogAt(OutputFolderBox.Text)
      If selectedFolder = "" Then
        Exit Sub
      End If

      OutputFolderBox.Text = selectedFolder
    Catch
    End Try
  End Sub

  Private Sub CheckBoxEmptyOutputFolder_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxEmptyOutputFolder.CheckedChanged
    Try
      Me._selectedProfile.emptyOutputFolder = CheckBoxEmptyOutputFolder.Checked
    Catch

    End Try

  End Sub

  Private Sub BrowseExtFilesBtn_Click(sender As Object, e As EventArgs) Handles BrowseExtFilesBtn.Click
    Try
      Dim bffParams As New NativeFolderBrowser(Me.Handle)
      With bffParams
        .Title = "External Files Folder"
        .UseNewDialogStyle = True
        .ShowStatusText = True
      End With

      Dim selectedFolder As String = bffParams.ShowDialogAt(ExtFilesFoldertBox.Text)
      If selectedFolder = "" Then
        Exit Sub
      End If

      ExtFilesFoldertBox.Text = selectedFolder
    Catch
    End Try
  End Sub

  Private Sub SelectAllBtn_Click(sender As Object, e As EventArgs) Handles SelectAllBtn.Click
    Try
      For Each node As TreeNode In FilesTree.Nodes
        ' Only root nodes are set here.
        node.Checked = True
      Next
    Catch
    End Try
  End Sub

  Private Sub DeselctAllBtn_Click(sender As Object, e As EventArgs) Handles DeselctAllBtn.Click
    Try
      For Each node As TreeNode In FilesTree.Nodes
        ' Mono raises AfterCheck only for a changed Checked, and an indeterminate folder is
        ' already unchecked: it is checked first, so that unchecking reaches its files.
        node.Checked = True
        node.Checked = False
      Next
    Catch
    End Try
  End Sub

  Private Sub OnFileNodeChecked(sender As Object, e As TreeViewEventArgs) Handles FilesTree.AfterCheck
    Try

      ' Folder nodes carry no ProjectItem and are skipped. Only file nodes change the selection
      ' list.
      If e.Node.Tag Is Nothing OrElse Not (TypeOf e.Node.Tag Is ProjectItem) Then
        Exit Sub
      End If
      Dim item As ProjectItem = DirectCast(e.Node.Tag, ProjectItem)
      Dim projectPath As String = DteProjectHelper.GetContainingProjectPath(item)
      ' The entry is keyed by its path relative to the item's own project, the same key used to
      ' remove it.
      Dim fileName As String = DteProjectHelper.GetProjectItemRelativePath(item, projectPath)

      If Not e.Node.Checked Then
        _selectedProfile.comCodeFiles.Remove(fileName)
      Else
        _selectedProfile.comCodeFiles.Add(item, fileName)
      End If

      ' update folder statistics 
      UpdateFileStatistics()

    Catch

    End Try
  End Sub

  Private Sub SetNodeImageClosed(sender As Object, e As TreeViewEventArgs) Handles FilesTree.AfterCollapse
    Try
      With e.Node
        ' Use the same image for collapsed node as for selected node
        .ImageIndex = 0
        ' The selected state uses the same image, so a folder's icon doesn't change when it is
        ' clicked.
        .SelectedImageIndex = .ImageIndex
      End With
    Catch
    End Try
  End Sub

  Private Sub SetNodeImageOpen(sender As Object, e As TreeViewEventArgs) Handles FilesTree.AfterExpand
    Try
      With e.Node
        .ImageIndex = 1
        .SelectedImageIndex = .ImageIndex
      End With
    Catch

    End Try
  End Sub

  Private Sub ShowFileTooltip(sender As Object, e As MouseEventArgs) Handles FilesTree.MouseMove
    Try
      Dim n As TreeNode = FilesTree.GetNodeAt(e.X, e.Y)
      If n Is Nothing Then
        HoverTips.SetToolTip(FilesTree, "")
        Exit Sub
      End If

      If n.Tag Is Nothing OrElse Not (TypeOf n.Tag Is ProjectItem) Then
        Exit Sub
      End If

      Dim item As ProjectItem = DirectCast(n.Tag, ProjectItem)
      Dim fileName As String = item.FileNames(1) ' we have only one file name
      ' The tooltip is set only when the text changes, not on every mouse move. Over a folder
      ' node it is left as it is.
      If fileName <> HoverTips.GetToolTip(FilesTree) Then
        HoverTips.SetToolTip(FilesTree, fileName)
      End If
    Catch
    End Try
  End Sub


#Region "FILE TREE HELPER METHODS"


  ''' <summary>
  ''' Fills the files tree with the project items of the selected profile.
  ''' </summary>
  Private Sub PopulateFilesTree()

    ' clear the tree, fill project files here, change check status and sort tree
    _statisticsEnabled = False
    FilesTree.Nodes.Clear()
    Dim mainProjectPath As String = Nothing

    ' Initialize project items list if necessary.
    If _selectedProfile.SelectedCodeFiles Is Nothing Then
      ' With no stored list, every item of the current project is offered.
      _selectedProfile.SelectedCodeFiles = DteProjectHelper.GetAllProjectItems(CurrentProject)
    End If

    Dim projectItems As ProjectItemCollection = _selectedProfile.SelectedCodeFiles
    FilesTree.BeginUpdate()

    ' add files to the tree
    Dim itemNodeDict As New Dictionary(Of ProjectItem, TreeNode)
    For Each item As ProjectItem In projectItems
      Try
        ' All paths are made relative to the first item's project, so the tree mirrors that
        ' project's folders.
        If mainProjectPath Is Nothing Then mainProjectPath = DteProjectHelper.GetContainingProjectPath(item)
        Dim itemPath As String = DteProjectHelper.GetProjectItemRelativePath(item, mainProjectPath)
        Dim itemNode As TreeNode = AddFileNode(itemPath)
        itemNode.ImageIndex = GetItemImageIndex(item)
        itemNode.SelectedImageIndex = itemNode.ImageIndex
        itemNode.NodeFont = GetNodeFont(False)
        itemNode.Tag = item
        ' The dictionary lets saved selections be matched to their nodes below. A failing item
        ' is skipped without stopping the loop.
        itemNodeDict.Add(item, itemNode)
      Catch
      End Try
    Next

    ' check previously added files
    For Each item As ProjectItem In _selectedProfile.comCodeFiles
      Try
        Dim tn As TreeNode = Nothing
        ' Saved files that have no node in the tree are ignored.
        itemNodeDict.TryGetValue(item, tn)
        If tn IsNot Nothing Then
          tn.Checked = True
        End If
      Catch
      End Try
    Next

    ' update files tree statistics and tree structure
    FilesTree.EndUpdate()
    ' Statistics stay off until every node exists. Checking nodes above raises AfterCheck, and
    ' folder texts must stay bare while FindOrAddChildNode matches them by name.
    _statisticsEnabled = True
    UpdateFileStatistics()

    ' sort tree
    FilesTree.TreeViewNodeSorter = TreeView3State.FoldersFirstNodeSorter
    ' Sorting comes last, once all nodes exist, so folders end up ahead of files at each level.
    FilesTree.Sort()

  End Sub

  ''' <summary>
  ''' Updates the files tree statistics.
  ''' </summary>
  Private Sub UpdateFileStatistics()

    ' Skipped while the tree is being filled (see PopulateFilesTree).
    If Not _statisticsEnabled Then Exit Sub

    With FilesTree
      .BeginUpdate()
      ' update files statistics and folder node texts
      Dim statistics As SubNodesInfo = CountNodes(
          .Nodes, AddressOf UpdateFolderNodeText)
      .EndUpdate()

      ' update labels showing selected/total files
      FilesStatisticsLabel.Text = "Selected/total files: "
      ' TotalCheckedFileCount is checked files, TotalFileCount is all files and TotalFolderCount is all folders, each taken over
      ' the whole tree.
      FilesStatisticsLabel.Text &=
          statistics.TotalCheckedFileCount & "/"
      FilesStatisticsLabel.Text &=
          statistics.TotalFileCount & "   Total Folders: "
      FilesStatisticsLabel.Text &=
          statistics.TotalFolderCount
    End With
  End Sub

  ''' <summary>
  ''' Used as a visitor in CountNodes() - updates the text, font and color of a folder node.
  ''' </summary>
  ''' <param name="node">The folder node to update.</param>
  ''' <param name="statistics">The statistics of the node's subnodes.</param>
  Private Sub UpdateFolderNodeText(node As TreeNode, statistics As SubNodesInfo)
    Try
      If node.Nodes.Count <= 0 Then Exit Sub

      Dim nodeName As String = node.Text
      ' Any earlier " (checked/total)" suffix is cut at the first "(" before the new counts are
      ' appended, so repeated updates don't pile up suffixes. A "(" inside the folder name cuts
      ' the name there too.
      Dim pos As Integer = nodeName.IndexOf("("c)
      If pos >= 0 Then
        nodeName = nodeName.Substring(0, pos).TrimEnd
      End If
      nodeName &= " ("
      nodeName &= statistics.TotalCheckedFileCount
      nodeName &= "/"
      nodeName &= statistics.TotalFileCount
      nodeName &= ")"
      node.Text = nodeName

      ' change font
      node.NodeFont = GetNodeFont(True)

      ' Gray when no file below is checked, DimGray when some are, Black when all are.
      If statistics.TotalCheckedFileCount <> 0 Then
        If statistics.TotalCheckedFileCount < statistics.TotalFileCount Then
          node.ForeColor = Color.DimGray
        Else
          node.ForeColor = Color.Black
        End If
      Else
        node.ForeColor = Color.Gray
      End If

    Catch
    End Try
  End Sub

  Private Function GetNodeFont(isBold As Boolean) As Font

    If _boldFont Is Nothing Then
      ' Fonts are made once. The tree's own font becomes bold and serves folders, while file
      ' nodes get a regular copy of it.
      FilesTree.Font = New Font(FilesTree.Font, FontStyle.Bold)
      _boldFont = FilesTree.Font
      _regularFont = New Font(_boldFont, FontStyle.Regular)
    End If

    If Not isBold Then Return _regularFont
    Return _boldFont

  End Function

  ''' <summary>
  ''' Returns image index (in TreeView3State.ImageList) according to the file type.
  ''' </summary>
  ''' <param name="item">The project item.</param>
  ''' <returns>The image index.</returns>
  Private Function GetItemImageIndex(item As ProjectItem) As Integer
    Dim item_name As String = item.FileNames(0).ToLower

    ' Names are lower-cased first, so ".CS" matches too.
    If item_name.EndsWith(".cs") Then
      ' Forms, user controls and components share icons across C# and VB. Other code files get 3
      ' (C#) or 4 (VB).
      Dim subType As String = GetItemSubType(item)
      If subType = "Form" Then
        Return 5
      ElseIf subType = "UserControl" Then
        Return 6
      ElseIf subType = "Component" Then
        Return 13
      Else
        Return 3
      End If
    End If

    If item_name.EndsWith(".vb") Then
      Dim subType As String = GetItemSubType(item)
      If subType = "Form" Then
        Return 5
      ElseIf subType = "UserControl" Then
        Return 6
      ElseIf subType = "Component" Then
        Return 13
      Else
        Return 4
      End If
    End If
    If item_name.EndsWith(".aspx") Then
      Return 7
    End If
    If item_name.EndsWith(".asax") Then
      Return 11
    End If
    If item_name.EndsWith(".ascx") Then
      Return 8
    End If
    If item_name.EndsWith(".ashx") Then
      Return 12
    End If
    If item_name.EndsWith(".asmx") Then
      Return 9
    End If
    If item_name.EndsWith(".master") Then
      Return 10
    End If
    Return 2
  End Function

  ''' <summary>
  ''' Gets a subtype of a Project item (maybe its file type).
  ''' </summary>
  ''' <param name="item">A project item to get its subtype.</param>
  ''' <returns>Subtype name as a string.</returns>
  Private Function GetItemSubType(item As ProjectItem) As String
    Dim Subtype As String = String.Empty
    ' get a Subtype property and try to cast it with checking for errors. The first action is important because some projects or files doesn't have Subtype property
    Try
      ' Projects or items without a SubType property throw here. The empty result then falls
      ' through to the plain code-file icon.
      Subtype = item.Properties.Item("SubType").Value.ToString()
    Catch
    End Try
    Return Subtype
  End Function

  ''' <summary>
  ''' Adds nodes in the folders structure. If folder structure already exist, then only file node is added. 
  ''' </summary>
  ''' <param name="fullPath">A string containing path of a file including subfolders.</param>
  ''' <returns>The added file node.</returns>
  Private Function AddFileNode(fullPath As String) As TreeNode

    Dim parentPath As String = GetParentPath(fullPath)
    If parentPath.Length <= 0 Then
      Return FilesTree.Nodes.Add(fullPath)
    End If

    ' If folders don't exist then create folder structure.
    ' The parentFolder variable contains a parent folder of the file.
    Dim parentFolder As TreeNode = GetOrCreateFolderNode(parentPath)
    Return parentFolder.Nodes.Add(GetFileNamePart(fullPath))
  End Function

  ''' <summary>
  ''' Gets folders from a path including file name.
  ''' </summary>
  ''' <param name="fullPath">A string with path and file name.</param>
  ''' <returns>A string with path.</returns>
  Private Function GetParentPath(fullPath As String) As String
    ' Split at the platform's separator. "A\B\c.vb" gives "A\B", and a bare "c.vb" gives an empty string,
    ' so that file goes at the root.
    Dim i As Integer = fullPath.LastIndexOf(IO.Path.DirectorySeparatorChar)
    If i < 0 Then Return String.Empty
    Return fullPath.Substring(0, i)
  End Function


  ''' <summary>
  ''' Gets the name of a file from the full path.
  ''' </summary>
  ''' <param name="fullPath">A string with path and filename.</param>
  ''' <returns>A string with filename (without path).</returns>
  Private Function GetFileNamePart(fullPath As String) As String
    ' "A\B\c.vb" gives "c.vb". With no separator, the whole string is the name.
    Dim i As Integer = fullPath.LastIndexOf(IO.Path.DirectorySeparatorChar)
    If i < 0 Then Return fullPath
    Return fullPath.Substring(i + 1)
  End Function


  ''' <summary>
  ''' Checks if folders in the path exist and if not then adds them. 
  ''' </summary>
  ''' <param name="folderPath">A string containing folders to add.</param>
  ''' <returns>The last folder node.</returns>
  Private Function GetOrCreateFolderNode(folderPath As String) As TreeNode
    Dim i As Integer
    ' Each segment is found or created under the previous one, so "A\B" makes or reuses A, then
    ' B inside A.
    Dim p() As String = folderPath.Split(New Char() {IO.Path.DirectorySeparatorChar})
    Dim collection As TreeNodeCollection = FilesTree.Nodes
    Dim NewNode As TreeNode = Nothing
    For i = 0 To p.Length - 1
      NewNode = FindOrAddChildNode(collection, p(i))
      collection = NewNode.Nodes
    Next
    Return NewNode
  End Function

  ''' <summary>
  ''' Finds a folder node in the collection and adds it if it doesn't exist. 
  ''' </summary>
  ''' <param name="collection">The collection to search.</param>
  ''' <param name="folderName">The name of the folder.</param>
  ''' <returns>The folder node.</returns>
  Private Function FindOrAddChildNode(collection As TreeNodeCollection,
      folderName As String) As TreeNode
    Dim mainNode As TreeNode
    For Each n As TreeNode In collection
      ' The match is case-sensitive and on the whole trimmed text, which is why counts are
      ' appended only after the tree is filled.
      If n.Text.Trim().Equals(folderName) Then
        mainNode = n
        Return mainNode
      End If
    Next
    mainNode = collection.Add(folderName)
    ' Image 0 is the collapsed folder, matching SetNodeImageClosed. Image 1 is used when the
    ' folder is expanded.
    mainNode.ImageIndex = 0
    mainNode.SelectedImageIndex = mainNode.ImageIndex
    Return mainNode
  End Function

  ''' <summary>
  ''' Calculates the number of selected (checked) and existing files and folders in the collection and all its subnodes.
  ''' This method can be invoked with a delegate enabling the implementation of specific functionality like e.g. updating 
  ''' the node name or so.
  ''' </summary>
  ''' <param name="nodes">A collection of TreeNodeCollection type.</param>
  ''' <param name="visitor">A delegate called for each folder node with the node and the statistics of its subnodes.</param>
  ''' <returns>A SubNodesInfo instance containing the counts for the nodes and their subnodes.</returns>
  Private Function CountNodes(
      nodes As System.Windows.Forms.TreeNodeCollection,
      visitor As NodeVisitor) As SubNodesInfo
    ' A childless node counts as a file, a node with children as a folder. The Total counts add
    ' up through every level, the others count only this level. Example: one checked root file
    ' plus folder A holding three files, two of them checked, gives TotalFileCount = 4,
    ' TotalCheckedFileCount = 3, TotalFolderCount = 1, FileCount = 1, FolderCount = 1.
    Dim result As New SubNodesInfo()
    For Each node As TreeNode In nodes
      Dim subResult As SubNodesInfo

      ' Check if node is a file node (without children)
      If node.Nodes.Count <= 0 Then
        result.FileCount += 1
        result.TotalFileCount += 1

        If node.Checked Then
          result.CheckedFileCount += 1
          result.TotalCheckedFileCount += 1
        End If
      Else ' folder node with children node

        ' collect information about subnodes in subResult 
        subResult = CountNodes(node.Nodes, visitor)

        If visitor IsNot Nothing Then
          ' call visitor to make an user-defined operation
          visitor(node, subResult)
        End If

        ' update folders and files counters for the current node:
        result.FolderCount += 1
        result.TotalFolderCount += subResult.TotalFolderCount + 1
        result.TotalFileCount += subResult.TotalFileCount
        result.TotalCheckedFileCount += subResult.TotalCheckedFileCount
        result.TotalCheckedFolderCount += subResult.TotalCheckedFolderCount

        If node.Checked Then
          result.CheckedFolderCount += 1
          result.TotalCheckedFolderCount += 1
        End If
      End If
    Next
    Return result
  End Function

#End Region

  Private Sub RadioButton13_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton13.CheckedChanged
    Try
      If RadioButton13.Checked Then
        ' The text box is usable only while RadioButton13 is not checked.
        TextBox13.Enabled = False
      Else
        TextBox13.Enabled = True
      End If
    Catch
    End Try
  End Sub

  Private Sub OnXmlPrefixChanged(sender As Object, e As EventArgs) Handles XMLprefixBox.TextChanged
    Try
      ' Stored raw on each keystroke. Trimming and the apostrophe check wait for Leave.
      SettingsState.CurrentPreferences.xmlCommentLinePrefixVb = XMLprefixBox.Text
    Catch
    End Try
  End Sub

  Private Sub NormalizeXmlPrefix(sender As Object, e As EventArgs) Handles XMLprefixBox.Leave
    Try
      SettingsState.CurrentPreferences.xmlCommentLinePrefixVb = XMLprefixBox.Text
      SettingsState.CurrentPreferences.xmlCommentLinePrefixVb = Trim(SettingsState.CurrentPreferences.xmlCommentLinePrefixVb)
      ' The prefix must start with an apostrophe, the VB comment mark, or it is reset to "'''".
      ' For example, "  '''  " becomes "'''" and "//" is replaced by "'''".
      If SettingsState.CurrentPreferences.xmlCommentLinePrefixVb.StartsWith("'") Then
        ' Written back only when trimming changed it, since setting Text raises
        ' OnXmlPrefixChanged again.
        If SettingsState.CurrentPreferences.xmlCommentLinePrefixVb <> XMLprefixBox.Text Then
          XMLprefixBox.Text = SettingsState.CurrentPreferences.xmlCommentLinePrefixVb
        End If
      Else
        XMLprefixBox.Text = "'''"
        SettingsState.CurrentPreferences.xmlCommentLinePrefixVb = "'''"
      End If
    Catch
    End Try
  End Sub

#End Region


End Class
