' Lets the user choose the target of a documentation reference, either a code element or topic
' from a tree or an external file path, and returns it through Selected as a comment id or as "^"
' plus a path. The tree is built once, on the first activation after Load. The active project's
' code model and the reflected types of referenced assemblies become SymbolNode entries in two
' SymbolTable instances, and Consolidate links each entry to synthetic namespace parents. The
' nodes are then mirrored into the TreeView, followed by the profile's custom topics.
' SelectCurrentReference resolves the incoming Selected value against those tables and walks the
' tree by dotted name to preselect it, while searching rebuilds the view from clones taken right
' after the build.
Imports System.IO
Imports System.Reflection
Imports System.Text

Imports EnvDTE

Imports System.CodeDom
Imports System.CodeDom.Compiler

Imports Zalnolor.CommentEditor
Imports Zalnolor.VSdocman.Settings


''' <summary>
''' Callers set AllowedReferenceType and Selected, show the dialog, and read Selected afterward.
''' Cancel, a failing OK or a disabled panel leaves Selected empty; a code member gives its comment
''' id, and a file gives "^" followed by the path.
''' </summary>
Friend Class ReferenceSelectDlg
    Inherits System.Windows.Forms.Form
    Implements Zalnolor.CommentEditor.IReferenceSelectDialog


#Region " Private fields and properties "

    ''' <summary>
    ''' Backs AllowedReferenceType; the setter also switches which input mode the user can reach.
    ''' </summary>
    Private allowedTypes As AllowedReferenceTypes

    ''' <summary>
    ''' Setting the value rearranges the controls at once. CodeMember and ExternalFile hide the mode
    ''' radio buttons and their group and force RadioButton1 (tree) or RadioButton2 (file) checked,
    ''' while All shows both and starts on the tree. A value outside these three only stores the
    ''' field. When the checked state actually changes, RadioButton1_CheckedChanged swaps Panel1 and
    ''' Panel2.
    ''' </summary>
    Friend Property AllowedReferenceType() As AllowedReferenceTypes Implements IReferenceSelectDialog.AllowedReferenceType
        Get
            Return allowedTypes
        End Get
        Set(ByVal value As AllowedReferenceTypes)
            allowedTypes = value
            Select Case value
                Case AllowedReferenceTypes.CodeMember
                    Call ShowCodeMemberOnly()
                    Exit Select
                Case AllowedReferenceTypes.ExternalFile
                    Call ShowExternalFileOnly()
                    Exit Select
                Case AllowedReferenceTypes.All
                    Call ShowAllReferenceKinds()
                    Exit Select
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Symbols taken from the active project's code model, keyed by full name plus parameter list.
    ''' LoadProjectSymbols replaces this table on each build, and ResolveReference searches it
    ''' before referencedSymbols.
    ''' </summary>
    Private projectSymbols As New SymbolTable()

    ''' <summary>
    ''' Types of referenced assemblies obtained by reflection. It also gains each member that
    ''' LoadMembers reads later when a type node is expanded, so ResolveReference can find those
    ''' members afterward.
    ''' </summary>
    Private referencedSymbols As New SymbolTable()

    Private _dte As EnvDTE.DTE

    Private _currentElement As CodeMember2

    ''' <summary>
    ''' May be passed in by the constructor; when it is Nothing, ActiveRepository takes the
    ''' repository of CurrentElement on first use.
    ''' </summary>
    Private repository As CommentRepository = Nothing

    ''' <summary>
    ''' Project settings that supply the code files to scan, the custom topics shown in the tree and
    ''' the folders used for file references.
    ''' </summary>
    Private currentProfile As ProjectProfile

    ''' <summary>
    ''' Holds the reference to preselect when the dialog opens and, after it closes, the chosen
    ''' reference.
    ''' </summary>
    Private selectedValue As String

    Friend Property Selected() As String Implements IReferenceSelectDialog.Selected
        Get
            Return selectedValue
        End Get
        Set(ByVal value As String)
            selectedValue = value
        End Set
    End Property

    ''' <summary>
    ''' The labels are the visible texts of the three root nodes and are also matched as text.
    ''' SelectCurrentReference prepends a root label to the dotted path it walks, and
    ''' FindCustomTopicNode and NodeSorter recognize roots by their text. None of the labels
    ''' contains a dot, so each stays a single path segment.
    ''' </summary>
    Private Shared currentProjectLabel As String = "<Current Project>"

    Private Shared referencedAssembliesLabel As String = "Referenced Assemblies"

    Private Shared customTopicsLabel As String = "Custom Topics"

    ''' <summary>
    ''' Serves both as the hint shown in the empty filter box and as the value ButtonSearch_Click
    ''' treats as no search text, so typing exactly this text searches nothing.
    ''' </summary>
    Private Shared searchPlaceholder As String = "<Search>"

    ''' <summary>
    ''' Keeps BuildTree to a single run per dialog instance, however often the form is activated.
    ''' </summary>
    Private treeBuilt As Boolean = False

    ''' <summary>
    ''' Set by the Load handler and cleared by the next Activated event, so the tree build and
    ''' preselection run once the form is on screen and not on later activations unless Load runs
    ''' again.
    ''' </summary>
    Private isLoaded As Boolean = False

    Friend Property DteInstance() As EnvDTE.DTE
        Get
            Return _dte
        End Get
        Set(ByVal Value As EnvDTE.DTE)
            _dte = Value
        End Set
    End Property

    Friend Property CurrentElement() As CodeMember2
        Get
            Return _currentElement
        End Get
        Set(ByVal Value As CodeMember2)
            _currentElement = Value
        End Set
    End Property

    ''' <summary>
    ''' Falls back lazily to CurrentElement.Repository. It stays Nothing when neither the
    ''' constructor nor CurrentElement supplied one, and calls made on it then throw inside the
    ''' callers' own handlers.
    ''' </summary>
    Private ReadOnly Property ActiveRepository() As CommentRepository
        Get
            If repository Is Nothing Then
                If CurrentElement IsNot Nothing Then
                    repository = CurrentElement.Repository
                End If
            End If
            Return repository
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Stores the environment, the element whose comment is being edited, the profile and the
    ''' repository. No symbols are read here; the tree is built later, on first activation.
    ''' </summary>
    Public Sub New(ByVal dteApp As EnvDTE.DTE, ByVal cm As CodeMember2, ByVal projectProfile As ProjectProfile, ByVal repositoryInstance As CommentRepository)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        DteInstance = dteApp
        CurrentElement = cm

        currentProfile = projectProfile
        repository = repositoryInstance

        Zalnolor.VSdocman.FormFontAndScaleFixer.FixFont(Me)
        Zalnolor.VSdocman.FormFontAndScaleFixer.FixDpiScale(Me)

        ' A professional color table set to system colors feeds the renderer of the filter tool
        ' strip, so the strip follows the system palette.
        Dim tableProf As System.Windows.Forms.ProfessionalColorTable = New System.Windows.Forms.ProfessionalColorTable
        tableProf.UseSystemColors = True
        Dim rendererProf As New Zalnolor.Controls.ToolStripProfessionalRendererNoStrip(tableProf)
        Me.FilterToolStrip.Renderer = rendererProf

        ' Starts the filter box with the placeholder, which TextBoxFilter_Enter clears and
        ' TextBoxFilter_Leave restores.
        TextBoxFilter.Text = searchPlaceholder
    End Sub

    ''' <summary>
    ''' Hides the base ShowDialog to satisfy the interface and runs the form modally; callers read
    ''' the outcome from Selected.
    ''' </summary>
    Public Overloads Function ShowDialog() As System.Windows.Forms.DialogResult Implements Zalnolor.CommentEditor.IReferenceSelectDialog.ShowDialog
        MyBase.ShowDialog()
        Return Nothing
    End Function

    Private Sub ShowAllReferenceKinds()
        Me.RadioButton1.Visible = True
        Me.RadioButton2.Visible = True
        Me.GroupBox1.Visible = True
        Me.RadioButton1.Checked = True
    End Sub

    Private Sub ShowExternalFileOnly()
        Me.RadioButton1.Visible = False
        Me.RadioButton2.Visible = False
        Me.GroupBox1.Visible = False
        Me.RadioButton2.Checked = True
    End Sub

    Private Sub ShowCodeMemberOnly()
        Me.RadioButton1.Visible = False
        Me.RadioButton2.Visible = False
        Me.GroupBox1.Visible = False
        Me.RadioButton1.Checked = True
    End Sub

    ''' <summary>
    ''' Builds the tree in a fixed order. Symbols are loaded first, and the sorter is installed
    ''' before any node is added, so the nodes added below are ordered by NodeSorter. Then the
    ''' project, referenced assembly and custom topic roots are added, each only when it has
    ''' children.
    ''' </summary>
    Private Sub BuildTree()
        Try
            TreeView1.BeginUpdate()
            TreeView1.Nodes.Clear()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            Me.LoadProjectSymbols(DteProjectHelper.GetActiveProject(DteInstance))

            Me.TreeView1.TreeViewNodeSorter = New NodeSorter()
            Me.TreeView1.Sorted = True
            Dim rootSymbol As SymbolNode

            'find all namespaces of current project
            rootSymbol = Me.projectSymbols.RootSymbol
            If rootSymbol IsNot Nothing Then
                ' The root keeps its empty full name but gets KindNone instead of KindNamespace.
                ' GetDocCommentId therefore returns an empty string for it, and choosing a root
                ' node yields an empty Selected.
                rootSymbol.Kind = SymbolKind.KindNone
                If rootSymbol.Children.Count > 0 Then
                    Dim currentProjectNode As TreeNode = Me.TreeView1.Nodes.Add(currentProjectLabel)
                    currentProjectNode.Tag = rootSymbol
                    ' Root nodes use image 14 while collapsed; TreeView1_AfterExpand and
                    ' TreeView1_AfterCollapse switch them between 15 and 14.
                    currentProjectNode.ImageIndex = 14
                    currentProjectNode.SelectedImageIndex = currentProjectNode.ImageIndex
                    Me.AddChildNodes(currentProjectNode)
                End If
            End If

            'find all namespaces of referenced assemblies
            rootSymbol = Me.referencedSymbols.RootSymbol
            If rootSymbol IsNot Nothing Then
                ' Same treatment as the project root above.
                rootSymbol.Kind = SymbolKind.KindNone
                If rootSymbol.Children.Count > 0 Then
                    Dim referencedAssembliesNode As TreeNode = Me.TreeView1.Nodes.Add(referencedAssembliesLabel)
                    referencedAssembliesNode.Tag = rootSymbol
                    referencedAssembliesNode.ImageIndex = 14
                    referencedAssembliesNode.SelectedImageIndex = referencedAssembliesNode.ImageIndex
                    Me.AddChildNodes(referencedAssembliesNode)
                End If
            End If

            'find custom topics
            rootSymbol = New SymbolNode(String.Empty, String.Empty, SymbolAccess.AccessPublic, SymbolKind.KindNone)
            ' Custom topics have no symbol table. A fresh empty KindNone symbol serves as their
            ' root, and AddTopicNodes attaches each topic symbol to it while creating the nodes.
            If currentProfile.customTopics.Count > 0 Then
                Dim customTopicsNode As TreeNode = Me.TreeView1.Nodes.Add(customTopicsLabel)
                customTopicsNode.Tag = rootSymbol
                customTopicsNode.ImageIndex = 14
                customTopicsNode.SelectedImageIndex = customTopicsNode.ImageIndex
                Me.AddTopicNodes(currentProfile.customTopics, customTopicsNode)
            End If

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ' The snapshot is taken after every node exists, so it holds the full initial tree,
            ' with reflected types still showing only the single ToString child they start with.
            ' Searches filter this snapshot, and clearing a search restores it.
            SnapshotTree()
            TreeView1.EndUpdate()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Builds the symbol tree and the tree nodes side by side. Namespace placeholder topics are
    ''' skipped together with everything under them.
    ''' </summary>
    Private Sub AddTopicNodes(ByVal topics As TopicCollection, ByVal parentNode As TreeNode)
        Dim parentSymbol As SymbolNode = DirectCast(parentNode.Tag, SymbolNode)
        Dim childNode As TreeNode
        For Each topic As Topic2 In topics
            If Not topic.IsNamespacePlaceholder Then
                Dim topicSymbol As New SymbolNode(topic)
                topicSymbol.Parent = parentSymbol
                parentSymbol.Children.Add(topicSymbol)
                childNode = parentNode.Nodes.Add(topicSymbol.Name)
                childNode.Tag = topicSymbol
                ' The node is new and collapsed here, so a topic folder gets image 16 from
                ' SetNodeImage.
                SetNodeImage(childNode)
                Me.AddTopicNodes(topic.Topics, childNode)
            End If
        Next topic
    End Sub

    ''' <summary>
    ''' Recursively mirrors the whole symbol subtree into tree nodes, eagerly and depth first.
    ''' DoEvents runs before each node's children are added so the window keeps painting during a
    ''' long build. A reflected type starts with just the shared ToString symbol from its
    ''' constructor as a child, which gives its node an expand marker until TreeView1_BeforeExpand
    ''' loads the real members.
    ''' </summary>
    Private Sub AddChildNodes(ByVal parentNode As System.Windows.Forms.TreeNode)
        Dim childNode As TreeNode
        Try
            System.Windows.Forms.Application.DoEvents()
            For Each symbol As SymbolNode In DirectCast(parentNode.Tag, SymbolNode).Children
                ' The node text is the name followed by the parameter list, which stays empty for
                ' reflected symbols. SelectCurrentReference therefore matches path segments on the
                ' symbol Name rather than on this text.
                childNode = parentNode.Nodes.Add(String.Concat(symbol.Name, symbol.ParameterList))
                childNode.Tag = symbol
                SetNodeImage(childNode)
                Me.AddChildNodes(childNode)
            Next symbol
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Maps the symbol kind to an index in the tree's image list and copies it into
    ''' SelectedImageIndex, so the icon does not change on selection. A field whose parent is an
    ''' enum gets image 5, the same as an enum member. KindNone gets -1, and a topic folder's image
    ''' depends on whether the node is expanded.
    ''' </summary>
    Private Sub SetNodeImage(ByVal node As System.Windows.Forms.TreeNode)
        Try
            Dim symbol As SymbolNode = DirectCast(node.Tag, SymbolNode)
            Select Case symbol.Kind
                Case SymbolKind.KindNone
                    node.ImageIndex = -1
                Case SymbolKind.KindClass
                    node.ImageIndex = 1
                Case SymbolKind.KindField
                    If symbol.Parent.Kind = SymbolKind.KindEnum Then
                        node.ImageIndex = 5
                    Else
                        node.ImageIndex = 2
                    End If
                Case SymbolKind.KindDelegate
                    node.ImageIndex = 3
                Case SymbolKind.KindEnum
                    node.ImageIndex = 4
                Case SymbolKind.KindEnumMember
                    node.ImageIndex = 5
                Case SymbolKind.KindEvent
                    node.ImageIndex = 6
                Case SymbolKind.KindInterface
                    node.ImageIndex = 7
                Case SymbolKind.KindMethod
                    node.ImageIndex = 8
                Case SymbolKind.KindModule
                    node.ImageIndex = 9
                Case SymbolKind.KindNamespace
                    node.ImageIndex = 10
                Case SymbolKind.KindProperty
                    node.ImageIndex = 11
                Case SymbolKind.KindStructure
                    node.ImageIndex = 12
                Case SymbolKind.KindVariable
                    node.ImageIndex = 13
                Case SymbolKind.KindTopicFolder
                    If Not node.IsExpanded Then
                        node.ImageIndex = 16
                    Else
                        node.ImageIndex = 17
                    End If
                Case SymbolKind.KindTopic
                    node.ImageIndex = 18
            End Select
            node.SelectedImageIndex = node.ImageIndex
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds both symbol tables from scratch. Project symbols are collected from the code model
    ''' and consolidated. Then each type that the repository's member resolver reports for the
    ''' project becomes a SymbolNode holding its System.Type. The second Consolidate gives these
    ''' types namespace parents and a root under the empty key, which BuildTree reads through
    ''' RootSymbol.
    ''' </summary>
    Friend Sub LoadProjectSymbols(ByVal project As EnvDTE.Project)
        Me.projectSymbols = New SymbolTable()
        Me.CollectProjectSymbols(project)
        ActiveRepository.Release()
        Me.projectSymbols.Consolidate()

        Me.referencedSymbols = New SymbolTable()
        Dim symbol As SymbolNode
        For Each assemblyType As Type In ActiveRepository.MemberResolverInstance.GetAssemblyTypes(project)
            symbol = New SymbolNode(assemblyType)
            Me.referencedSymbols.Add(symbol)
        Next assemblyType
        Me.referencedSymbols.Consolidate()
    End Sub

    ''' <summary>
    ''' When the profile has no SelectedCodeFiles, they are filled with every project item, and
    ''' that list stays stored in the profile. Web project files without a code model are opened
    ''' first, and openedForCodeModel records that their windows must be closed afterward.
    ''' </summary>
    Friend Sub CollectProjectSymbols(ByVal project As EnvDTE.Project)
        Try
            ActiveRepository.Release()
            If currentProfile.SelectedCodeFiles Is Nothing Then currentProfile.SelectedCodeFiles = DteProjectHelper.GetAllProjectItems(project)
            For Each item As ProjectItem In currentProfile.SelectedCodeFiles
                Try
                    Dim codeModel As FileCodeModel = DteProjectHelper.GetFileCodeModel(item)

                    Dim windowCloser As New DocumentWindowCloser()
                    Dim openedForCodeModel As Boolean = False
                    'For WebProjects; FileCodeModel is nothing, need to open file.
                    If codeModel Is Nothing Then
                        Try
                            CType(item.Object, VsWebSite.VSWebProjectItem).Load()
                            CType(item.Object, VsWebSite.VSWebProjectItem).WaitUntilReady()
                            codeModel = item.FileCodeModel
                            openedForCodeModel = True
                        Catch
                        End Try
                    End If
                    ' Each top-level code element is registered on its own, and the repository's
                    ' AllItems is then converted to symbols. Add throws on a key already in
                    ' projectSymbols and that exception is swallowed, so the first symbol added
                    ' under a key wins. If the code model is still Nothing after the web project
                    ' attempt, this loop throws and the item-level handler moves on to the next
                    ' item.
                    For Each element As CodeElement In codeModel.CodeElements
                        Try
                            ActiveRepository.Release()
                            ActiveRepository.RegisterCodeElement(element, element, False, Nothing, Nothing)
                            Dim collection As SymbolTable = Me.BuildSymbolTable(ActiveRepository.AllItems)
                            For Each symbol As SymbolNode In collection
                                Try
                                    Me.projectSymbols.Add(symbol)
                                Catch
                                End Try
                            Next symbol
                        Catch
                        End Try
                    Next element
                    windowCloser.CloseItemWindows(item, project)
                    If openedForCodeModel Then
                        DocumentWindowCloser.CloseProjectItemWindows(item)
                    End If
                Catch
                End Try
            Next item
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Converts repository members to symbols one by one. A member whose conversion fails, or whose
    ''' key repeats one already added, is skipped, so the result never holds two entries with the
    ''' same full name and parameter list.
    ''' </summary>
    Private Function BuildSymbolTable(ByVal members As CodeMemberCollection) As SymbolTable
        Dim collection As New SymbolTable()
        For Each cm As CodeMember2 In members
            Try
                Dim symbol As New SymbolNode(cm)
                collection.Add(symbol)
            Catch
            End Try
        Next cm
        Return collection
    End Function

    ''' <summary>
    ''' Centers the form on the primary screen before the stored layout is applied, so any position
    ''' that the layout restores takes precedence. isLoaded is set only when both steps succeed, and
    ''' it is what lets the next Activated build the tree.
    ''' </summary>
    Private Sub ReferenceSelectDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Left = CInt((Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2)
            Me.Top = CInt((Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2)

            Settings.ProfileSettings.LoadReferenceSelectDlgLayout(DteInstance, Me)
            isLoaded = True
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Saves the layout on every close, whether by OK, Cancel or the window frame.
    ''' </summary>
    Private Sub ReferenceSelectDlg_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            Settings.ProfileSettings.SaveReferenceSelectDlgLayout(DteInstance, Me)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Preselects the node or file that matches Selected. A value starting with a quote or ^ is a
    ''' file reference: the first character is dropped and file mode is shown. An id starting with
    ''' "Y:" is searched in the custom topics subtree. Any other value is resolved against
    ''' projectSymbols, then referencedSymbols, and the root label of the table that resolved it is
    ''' chosen; if neither resolves it, the raw value is walked under the current project root.
    ''' </summary>
    Private Sub SelectCurrentReference()
        Dim foundNode As TreeNode = Nothing

        Try
            If Selected.StartsWith("""") Or Selected.StartsWith("^") Then
                Me.FileText.Text = Mid(Selected, 2)
                Me.TreeView1.SelectedNode = Nothing
                Me.RadioButton2.Checked = True
                Exit Sub
            End If

            Me.FileText.Text = String.Empty

            Dim selected_ As String = Selected

            Dim positionDot As Integer
            Dim prevPart As String
            Dim levelNodes As System.Windows.Forms.TreeNodeCollection
            Dim searchedValue As String
            Dim rootNode As String = String.Empty

            If selected_.Length > 0 Then

                If selected_.StartsWith("Y:") Then
                    'find node in custom topics node
                    Dim topicNode As TreeNode = FindCustomTopicNode(selected_)
                    TreeView1.SelectedNode = topicNode
                    TreeView1.Select()
                    Exit Sub
                End If

                'find class into all namespaces of current project
                selected_ = ResolveReference(selected_, Me.projectSymbols, CurrentElement)

                If selected_.Length = 0 Then
                    'find class into all namespaces of referenced assemblies
                    selected_ = Selected
                    selected_ = ResolveReference(selected_, Me.referencedSymbols, CurrentElement)
                    If selected_.Length = 0 Then
                        selected_ = Selected
                        rootNode = currentProjectLabel & "."
                    Else
                        rootNode = referencedAssembliesLabel & "."
                    End If
                Else
                    rootNode = currentProjectLabel & "."
                End If
            End If

            ' searchedValue keeps the full id, prefix included, because the final match compares
            ' it with GetDocCommentId. Only the copy used for walking loses a two-character prefix
            ' such as "T:".
            searchedValue = selected_

            If selected_.Length > 1 Then
                If selected_.Chars(1) = ":"c Then
                    selected_ = selected_.Substring(2)
                End If
            End If

            ' Walks the dotted path one segment at a time. At each level it descends into the
            ' first node whose text (for roots) or symbol Name equals the segment, and a segment
            ' with no match leaves the level unchanged. For example, "T:MyApp.Util.Parser"
            ' resolved in the project becomes "<Current Project>.MyApp.Util.Parser". The walk
            ' descends through the root, MyApp and Util, and the last segment is matched by id
            ' below.
            selected_ = String.Concat(rootNode, selected_)
            levelNodes = TreeView1.Nodes
            positionDot = InStr(selected_, ".")
            Do While positionDot > 0
                prevPart = Strings.Left(selected_, positionDot - 1)
                selected_ = Mid(selected_, positionDot + 1)

                For Each foundNode In levelNodes
                    If foundNode.Parent Is Nothing AndAlso foundNode.Text.Equals(prevPart) Then
                        levelNodes = foundNode.Nodes
                        Exit For
                    ElseIf DirectCast(foundNode.Tag, SymbolNode).Name.Equals(prevPart) Then
                        levelNodes = foundNode.Nodes
                        Exit For
                    End If
                Next foundNode
                positionDot = InStr(selected_, ".")
            Loop

            ' An id that matches no node at the reached level selects none.
            Dim matchingNode As TreeNode = Nothing
            For Each foundNode In levelNodes
                If DirectCast(foundNode.Tag, SymbolNode).GetDocCommentId() = searchedValue Then
                    matchingNode = foundNode
                    Exit For
                End If
            Next foundNode

            TreeView1.SelectedNode = matchingNode
            TreeView1.Select()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Searches only under the root whose text is the custom topics label. It returns Nothing when
    ''' that root does not exist, which is the case when the profile has no custom topics.
    ''' </summary>
    Private Function FindCustomTopicNode(ByVal commentId As String) As TreeNode
        Dim foundNode As TreeNode = Nothing

        For Each rootNode As TreeNode In TreeView1.Nodes
            If rootNode.Text.Equals(customTopicsLabel) Then
                foundNode = FindNodeById(commentId, rootNode)
                Exit For
            End If
        Next rootNode

        Return foundNode
    End Function

    ''' <summary>
    ''' Depth-first search that compares each node's symbol id with commentId, the given node first,
    ''' and returns the first match in tree order.
    ''' </summary>
    Private Function FindNodeById(ByVal commentId As String, ByVal node As TreeNode) As TreeNode
        If DirectCast(node.Tag, SymbolNode).GetDocCommentId().Equals(commentId) Then Return node

        Dim treeNodeFound As TreeNode
        For Each childNode As TreeNode In node.Nodes
            treeNodeFound = FindNodeById(commentId, childNode)
            If treeNodeFound IsNot Nothing Then
                Return treeNodeFound
            End If
        Next childNode
        Return Nothing
    End Function

    ''' <summary>
    ''' Turns a reference as written in a comment into the comment id of a known symbol, or an empty
    ''' string. A parenthesized parameter part is split off for overload matching, the prefix or
    ''' "Overload:" is stripped, and the name is tried as given. Failing that, it is completed from
    ''' element's context. Names with a leading dot are appended to element.ParentFullName, and
    ''' names without a dot are tried in the element's namespace, then under its parent, or under
    ''' itself for a type. Dotted names get the namespace prepended.
    ''' </summary>
    Private Function ResolveReference(ByVal reference As String, ByVal symbols As SymbolTable, ByVal element As CodeMember2) As String
        Dim symbol As SymbolNode = Nothing

        Try
            'resolve preffix of member id
            If reference.StartsWith("""") Or reference.StartsWith("^") Then
                Return String.Empty
            End If

            Dim memberDef As String = String.Empty
            Dim bracket As Integer = reference.IndexOf("(")
            If bracket >= 0 Then
                memberDef = reference.Substring(bracket)
                reference = reference.Substring(0, bracket)
            End If

            Dim prefix As String = String.Empty
            Try
                ' A reference shorter than two characters makes Substring throw. This leaves
                ' prefix empty, so the whole text is searched as a name.
                prefix = reference.Substring(0, 2)
            Catch
            End Try

            Dim searchedName As String = reference
            Select Case prefix
                Case "N:", "T:"
                    searchedName = reference.Substring(2)
                Case "P:", "F:", "M:", "E:", "O:"
                    searchedName = reference.Substring(2)
                ' References with the "!:" prefix are never looked up and give an empty string.
                Case "!:"
                    Return String.Empty
                ' Any other two characters are not a prefix, so prefix becomes empty and the full
                ' text is the name. The exception is text starting with "Overload:", which is
                ' stripped and kept as the prefix for the inherited-member search below; for
                ' example, "Overload:MyApp.Calc.Add" searches "MyApp.Calc.Add".
                Case Else
                    prefix = String.Empty
                    If Not reference.StartsWith("Overload:") Then Exit Select
                    prefix = "Overload:"
                    searchedName = reference.Substring(("Overload:").Length)
            End Select

            symbol = symbols.ResolveSymbol(searchedName, memberDef)
            If symbol Is Nothing Then
                Dim namespaceName As String = element.NamespaceName
                If Not (searchedName.StartsWith(".")) Then
                    If InStr(searchedName, ".") = 0 Then
                        'search class into root namespace (namespaces that has no parent namespace or
                        'current root if it is root namespace
                        If prefix = "T:" Or prefix.Length = 0 Then
                            ' Worked case: for an element in namespace "MyApp" and the unprefixed
                            ' reference "Parser", this tries "MyApp.Parser". If that fails and
                            ' element is a method whose ParentFullName is "MyApp.Util.Reader", the
                            ' next attempt is "MyApp.Util.Reader.Parser".
                            If namespaceName.Length <= 0 Then
                                symbol = symbols.ResolveSymbol(searchedName, "")
                            Else
                                symbol = symbols.ResolveSymbol(String.Concat(namespaceName, ".", searchedName), "")
                            End If
                        End If
                        If symbol Is Nothing Then
                            'search class into current namespace & referenced assemblies
                            If Not element.CrefPrefix = "T:" Then
                                ' When element is itself a type, its own full name is the scope;
                                ' otherwise its parent's full name is used, so a simple name is
                                ' looked up as a member of the enclosing type.
                                searchedName = String.Concat(element.ParentFullName, ".", searchedName)
                                symbol = symbols.ResolveSymbol(searchedName, memberDef)
                            Else
                                searchedName = String.Concat(element.FullName, ".", searchedName)
                                symbol = symbols.ResolveSymbol(searchedName, memberDef)
                            End If
                        End If
                    Else
                        'search relative full name (partial name that start directly at root namespace)
                        If namespaceName.Length > 0 Then
                            ' With namespace "MyApp", "Util.Parser" becomes "MyApp.Util.Parser",
                            ' while "MyApp.Util.Parser" is left as it is.
                            If Not searchedName.StartsWith(String.Concat(namespaceName, ".")) Then
                                searchedName = String.Concat(namespaceName, ".", searchedName)
                            End If
                        End If
                        symbol = symbols.ResolveSymbol(searchedName, memberDef)
                    End If
                Else
                    'search name with starting dot (partif of current class full name)
                    searchedName = String.Concat(element.ParentFullName, searchedName)
                    symbol = symbols.ResolveSymbol(searchedName, memberDef)
                End If

                'if not found, maybe have refer to inherited member
                If symbol Is Nothing Then
                    ' This last attempt runs only when there is no parameter part. FindByFullName
                    ' takes the first symbol with the name composed by the last attempt above,
                    ' regardless of parameters, and for "M:" and "P:" it must also be a method or
                    ' property. Once a type's members are loaded, reflected members carry the
                    ' derived type's name, so an inherited member such as ToString is found there.
                    ' A reference with no prefix gets no such attempt.
                    If memberDef.Length = 0 Then
                        Select Case prefix
                            Case String.Empty
                            Case "Overload:", "O:"
                                symbol = symbols.FindByFullName(searchedName)
                            Case "M:"
                                symbol = symbols.FindByFullName(searchedName)
                                If symbol IsNot Nothing AndAlso symbol.Kind <> SymbolKind.KindMethod Then
                                    symbol = Nothing
                                End If
                            Case "P:"
                                symbol = symbols.FindByFullName(searchedName)
                                If symbol IsNot Nothing AndAlso symbol.Kind <> SymbolKind.KindProperty Then
                                    symbol = Nothing
                                End If
                        End Select
                    End If
                End If

            End If

        Catch
        End Try
        ' The returned id is the symbol's own, so a short or relative reference comes back in full
        ' form, which SelectCurrentReference then matches against node ids.
        If symbol IsNot Nothing Then
            Return symbol.GetDocCommentId()
        End If
        Return String.Empty

    End Function

    ''' <summary>
    ''' The panel of the unchecked mode is also disabled, and cmdOK_Click reads that state to decide
    ''' whether there is anything to return.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        Try
            If Me.RadioButton1.Checked Then
                Me.Panel1.Visible = True
                Me.Panel1.Enabled = True
                Me.Panel2.Visible = False
                Me.Panel2.Enabled = False
            Else
                Me.Panel1.Visible = False
                Me.Panel1.Enabled = False
                Me.Panel2.Visible = True
                Me.Panel2.Enabled = True
            End If
        Catch
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.Selected = String.Empty
            Me.Close()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Selected is cleared first so that every early exit or exception leaves it empty. In file
    ''' mode the path is made relative to the external files folder, or to the output folder when no
    ''' external folder is set, unless absolute paths are requested; "^" marks the result as a file.
    ''' In tree mode with no node selected, reading the node's Tag throws and the dialog stays open
    ''' with Selected empty.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Me.Selected = String.Empty

            If Not Me.RadioButton1.Checked Then
                If Not Me.Panel2.Enabled Then
                    Me.Close()
                    Exit Sub
                End If

                Dim rootPath As String
                If Not Me.AbsolutePathCheck.Checked Then
                    If currentProfile.externalFilesFolder.Trim.Length = 0 Then
                        rootPath = currentProfile.ResolvedOutputPath
                    Else : rootPath = currentProfile.ResolvedExternalFilesFolder
                    End If
                    Me.Selected = MakeRelativePath(Me.FileText.Text, rootPath)
                    Me.Selected = String.Concat("^", Me.Selected)
                Else
                    Me.Selected = String.Concat("^", Me.FileText.Text)
                End If
            Else
                If Not Me.Panel1.Enabled Then
                    Me.Close()
                    Exit Sub
                End If

                ' Before the id is read, AllItems receives the source element of every project
                ' symbol except the chosen one, and then the chosen one is added last. Symbols
                ' from assemblies or topics have no source element and add nothing. The repository
                ' is released again after the id is read.
                ActiveRepository.Release()
                Dim selectedSymbol As SymbolNode = DirectCast(TreeView1.SelectedNode.Tag, SymbolNode)

                Try
                    For Each symbol As SymbolNode In projectSymbols
                        If symbol.sourceElement IsNot Nothing AndAlso symbol IsNot selectedSymbol Then
                            ActiveRepository.AllItems.Add(symbol.sourceElement)
                        End If
                    Next symbol

                    If selectedSymbol.sourceElement IsNot Nothing Then
                        ActiveRepository.AllItems.Add(selectedSymbol.sourceElement)
                    End If
                Catch
                End Try

                Me.Selected = selectedSymbol.GetDocCommentId()
                ActiveRepository.Release()
            End If

            Me.Close()

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns filePath as given when either path is not absolute, because the Uri constructor
    ''' throws, or when the file is on another drive, which has no relative path.
    ''' The trailing backslash makes the base path count as a folder. For example,
    ''' "C:\Docs\out\img\a.htm" against "C:\Docs\out" gives "img\a.htm".
    ''' </summary>
    Private Function MakeRelativePath(ByVal filePath As String, ByVal basePath As String) As String
        Dim fileUri As Uri
        Dim result As String = filePath
        Try
            fileUri = New Uri(filePath)
            If Not (basePath.EndsWith("\")) Then
                basePath = basePath + "\"
            End If
            Dim baseUri As Uri = New Uri(basePath)
            Dim relativeUri As Uri = baseUri.MakeRelativeUri(fileUri)
            If relativeUri.IsAbsoluteUri Then Return filePath
            result = relativeUri.ToString
            ' Uri output uses forward slashes and escapes characters such as spaces, so both are
            ' turned back for a Windows path; for example, "My%20Docs/a.htm" becomes "My
            ' Docs\a.htm".
            If (basePath.Contains("\")) Then
                result = result.Replace("/", "\")
                result = Uri.UnescapeDataString(result)
            End If
        Catch

        End Try
        Return result
    End Function

    ''' <summary>
    ''' The starting folder follows the same rule as cmdOK_Click, so the picked file and the base it
    ''' is later made relative to agree. The current text is offered as the file name, and Cancel or
    ''' an empty name keeps the text unchanged.
    ''' </summary>
    Private Sub SelectFileBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectFileBtn.Click
        Try
            With Me.FileDialog
                .Title = "Select File"
                .Filter = "Text (*.txt)|*.txt|HTML files (*.html; *.htm)|*.htm;*.html|All files (*.*)|*.*"
                If currentProfile.externalFilesFolder.Trim.Length = 0 Then
                    .InitialDirectory = currentProfile.ResolvedOutputPath
                Else
                    .InitialDirectory = currentProfile.ResolvedExternalFilesFolder
                End If
                .FileName = Me.FileText.Text
                Dim dlgresult As System.Windows.Forms.DialogResult = .ShowDialog
                If dlgresult = System.Windows.Forms.DialogResult.Cancel Or Len(.FileName) = 0 Then Exit Sub
                Me.FileText.Text = .FileName
            End With
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Refresh paints the form before the blocking build. treeBuilt limits the build to one run per
    ''' instance, while isLoaded lets the preselection run once for each Load.
    ''' </summary>
    Private Sub ReferenceSelectDlg_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            If Me.isLoaded Then
                Me.isLoaded = False
                If Not treeBuilt Then
                    Me.Refresh()
                    Me.BuildTree()
                    treeBuilt = True
                End If
                SelectCurrentReference()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Loads the members of type-like symbols on demand. LoadMembers also writes each loaded member
    ''' into referencedSymbols, so ResolveReference can find it later, and it returns at once for
    ''' symbols already populated, such as every project symbol. A node with no children makes
    ''' Nodes(0) throw, and the expansion then goes on unchanged.
    ''' </summary>
    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        Try
            Dim symbol As SymbolNode = DirectCast(e.Node.Tag, SymbolNode)

            Select Case symbol.Kind
                Case SymbolKind.KindClass, SymbolKind.KindEnum, SymbolKind.KindInterface, SymbolKind.KindModule, SymbolKind.KindStructure
                    ' A node restored from the search snapshot can still hold the placeholder
                    ' child after its symbol was loaded, so its children are rebuilt then too.
                    If Not symbol.IsPopulated OrElse Not symbol.Children.Contains(DirectCast(e.Node.Nodes(0).Tag, SymbolNode)) Then
                        symbol.LoadMembers(Me.referencedSymbols)
                        e.Node.Nodes.Clear()
                        AddChildNodes(e.Node)
                    End If
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Root nodes switch to image 15 when expanded and topic folders to 17, copied into
    ''' SelectedImageIndex. TreeView1_AfterCollapse reverses both, which matches what SetNodeImage
    ''' picks for a collapsed folder.
    ''' </summary>
    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        Try
            If e.Node.Parent Is Nothing Then
                e.Node.ImageIndex = 15
                e.Node.SelectedImageIndex = e.Node.ImageIndex
            ElseIf DirectCast(e.Node.Tag, SymbolNode).Kind = SymbolKind.KindTopicFolder Then
                e.Node.ImageIndex = 17
                e.Node.SelectedImageIndex = e.Node.ImageIndex
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Restores the collapsed images: 14 for roots and 16 for topic folders.
    ''' </summary>
    Private Sub TreeView1_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCollapse
        Try
            If e.Node.Parent Is Nothing Then
                e.Node.ImageIndex = 14
                e.Node.SelectedImageIndex = e.Node.ImageIndex
            ElseIf DirectCast(e.Node.Tag, SymbolNode).Kind = SymbolKind.KindTopicFolder Then
                e.Node.ImageIndex = 16
                e.Node.SelectedImageIndex = e.Node.ImageIndex
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A double-click on a selected node accepts it through the same path as the OK button.
    ''' </summary>
    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DoubleClick
        Try
            If TreeView1.SelectedNode IsNot Nothing Then cmdOK.PerformClick()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Clones of the root nodes, taken once the tree is built. They are never shown themselves,
    ''' only cloned again, so every search starts from the same initial tree.
    ''' </summary>
    Private treeSnapshot As List(Of TreeNode) = Nothing

    ''' <summary>
    ''' TreeNode.Clone copies a node with its whole subtree and shares its Tag, so the clones point
    ''' at the same SymbolNode objects as the live tree.
    ''' </summary>
    Private Sub SnapshotTree()
        Me.treeSnapshot = New List(Of TreeNode)
        For Each node As TreeNode In Me.TreeView1.Nodes
            Me.treeSnapshot.Add(DirectCast(node.Clone, TreeNode))
        Next node
    End Sub

    ''' <summary>
    ''' Restoring adds fresh clones, which keeps the snapshot untouched for the next search.
    ''' </summary>
    Private Sub RestoreTree()
        Try
            TreeView1.BeginUpdate()
            TreeView1.Nodes.Clear()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            For Each node As TreeNode In Me.treeSnapshot
                TreeView1.Nodes.Add(DirectCast(node.Clone, TreeNode))
            Next node

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            TreeView1.EndUpdate()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the tree with a flat list of matches. Every node anywhere in the snapshot whose
    ''' name matches becomes a top-level node, so results from different roots appear side by side.
    ''' </summary>
    Private Sub FilterTree(ByVal filterText As String)
        Try
            TreeView1.BeginUpdate()
            TreeView1.Nodes.Clear()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            For Each node As TreeNode In Me.treeSnapshot
                Me.AddMatchingNodes(node, filterText, TreeView1.Nodes)
            Next node

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            TreeView1.EndUpdate()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A match is cloned without its children and renamed to its dotted path below the root,
    ''' without the root label. For example, "Parse" under MyApp and Parser in the current project
    ''' is shown as "MyApp.Parser.Parse". Children are searched even below a match, so a type and
    ''' its members can all appear.
    ''' </summary>
    Private Sub AddMatchingNodes(ByVal node As TreeNode, ByVal filterText As String, ByVal targetNodes As TreeNodeCollection)
        Dim referencedAssembliesNode As TreeNode
        Dim fullName As String

        If Me.NodeMatches(node, filterText) Then
            referencedAssembliesNode = DirectCast(node.Clone, TreeNode)
            referencedAssembliesNode.Nodes.Clear()
            fullName = referencedAssembliesNode.Text
            Dim customTopicsNode As System.Windows.Forms.TreeNode = node.Parent
            While customTopicsNode IsNot Nothing
                If customTopicsNode.Parent Is Nothing Then Exit While
                fullName = String.Concat(customTopicsNode.Text, ".", fullName)
                customTopicsNode = customTopicsNode.Parent
            End While
            referencedAssembliesNode.Text = fullName

            targetNodes.Add(referencedAssembliesNode)
        End If

        For Each childNode As TreeNode In node.Nodes
            Me.AddMatchingNodes(childNode, filterText, targetNodes)
        Next childNode
    End Sub

    ''' <summary>
    ''' Root nodes never match. Only the text before "(" is compared, case-insensitively in the
    ''' current culture, so parameter types do not produce hits: with the filter "pars", "Parser"
    ''' and "Parse(String)" match but "Load(Parser)" does not.
    ''' </summary>
    Private Function NodeMatches(ByVal node As TreeNode, ByVal filterText As String) As Boolean
        If node.Parent Is Nothing Then Return False
        Dim substr As String = node.Text

        Dim bracket As Integer = substr.IndexOf("(")
        If bracket >= 0 Then
            substr = substr.Substring(0, bracket)
        End If

        If substr.IndexOf(filterText, StringComparison.CurrentCultureIgnoreCase) < 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Searching needs text other than the placeholder; otherwise a message asks for a name and
    ''' focus returns to the box. ButtonClearSearch becomes available only after a search has run.
    ''' </summary>
    Private Sub ButtonSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSearch.Click
        Try
            If Not TextBoxFilter.Text = searchPlaceholder AndAlso Not TextBoxFilter.Text = "" Then
                'nalezení prvků
                FilterTree(TextBoxFilter.Text)
                ButtonClearSearch.Enabled = True
            Else
                System.Windows.Forms.MessageBox.Show("Enter a symbol name, or a portion of a symbol name, to search.", System.Windows.Forms.Application.ProductName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                TextBoxFilter.Focus()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Puts back the placeholder text and the full tree from the snapshot.
    ''' </summary>
    Private Sub ButtonClearSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClearSearch.Click
        Try
            TextBoxFilter.Text = searchPlaceholder
            RestoreTree()
            ButtonClearSearch.Enabled = False
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Holds the form's AcceptButton while the filter box has focus, so it can be put back when
    ''' focus leaves.
    ''' </summary>
    Private savedAcceptButton As IButtonControl

    ''' <summary>
    ''' The form's accept button is removed while the box has focus, so pressing Enter there runs a
    ''' search through TextBoxFilter_KeyDown instead of the accept button.
    ''' </summary>
    Private Sub TextBoxFilter_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxFilter.Enter
        Try
            If TextBoxFilter.Text = searchPlaceholder Then
                TextBoxFilter.Text = ""
            End If
            savedAcceptButton = Me.AcceptButton
            Me.AcceptButton = Nothing
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A blank box gets the placeholder back.
    ''' </summary>
    Private Sub TextBoxFilter_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxFilter.Leave
        Try
            If TextBoxFilter.Text.Trim = "" Then TextBoxFilter.Text = searchPlaceholder
            Me.AcceptButton = savedAcceptButton
        Catch
        End Try
    End Sub

    Private Sub TextBoxFilter_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxFilter.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                ButtonSearch_Click(Me, System.EventArgs.Empty)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Sizes the filter box to the width the other items leave. For example, a display width of 300
    ''' with two buttons 23 wide, each with a horizontal margin of 2, and a box margin of 2 gives
    ''' 300 - 25 - 25 - 2 = 248.
    ''' </summary>
    Private Sub FilterToolStrip_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilterToolStrip.Resize
        Try
            Dim displayRect As Rectangle = Me.FilterToolStrip.DisplayRectangle
            Dim remainingWidth As Integer = displayRect.Width
            For Each item As ToolStripItem In Me.FilterToolStrip.Items
                If item Is TextBoxFilter Then
                    'this is the item that should fill the remaining space,
                    'so DON'T set the width here!
                    remainingWidth -= item.Margin.Horizontal
                Else
                    'this is a normal Button
                    remainingWidth -= item.Width + item.Margin.Horizontal
                End If
            Next item
            TextBoxFilter.Width = remainingWidth
            ' Mono lays a hosted box out at its preferred size, which only a minimum size widens.
            TextBoxFilter.TextBox.MinimumSize = New Size(remainingWidth, 0)
        Catch
        End Try
    End Sub

#Region "Nested class"

    ''' <summary>
    ''' Dictionary of symbols keyed by full name plus parameter list, used both for the flat tables
    ''' of the dialog and as the Children of each SymbolNode. Until the first addition, every
    ''' instance points at one shared empty dictionary, and AddKeyed swaps in a private one before
    ''' adding. The shared instance is therefore never written, and symbols without children
    ''' allocate none. Enumeration yields the values in dictionary order.
    ''' </summary>
    Private Class SymbolTable
        Implements System.Collections.Generic.IEnumerable(Of SymbolNode)

        Private Shared emptyEntries As New System.Collections.Generic.Dictionary(Of String, SymbolNode)

        Private entries As System.Collections.Generic.Dictionary(Of String, SymbolNode)

        Public Sub New()
            Me.entries = SymbolTable.emptyEntries
        End Sub

        Private _rootSymbol As SymbolNode = Nothing

        ''' <summary>
        ''' Looked up under the empty key, where Consolidate places the root namespace created for
        ''' top-level names. A root that is found is cached; a missing one is looked up again on the
        ''' next read.
        ''' </summary>
        Public ReadOnly Property RootSymbol() As SymbolNode
            Get
                If Me._rootSymbol Is Nothing Then
                    Me._rootSymbol = Me.Find("")
                End If
                Return Me._rootSymbol
            End Get
        End Property

        ''' <summary>
        ''' The key joins full name and parameter list: "MyApp.Calc.Add" with a list "(Integer)"
        ''' gives "MyApp.Calc.Add(Integer)". Dictionary.Add throws on a key already present, and
        ''' callers either check ContainsKey first or catch the exception.
        ''' </summary>
        Friend Sub Add(ByVal symbol As SymbolNode)
            Me.AddKeyed(String.Concat(symbol.FullName, symbol.ParameterList), symbol)
        End Sub

        Friend Sub AddKeyed(ByVal key As String, ByVal symbol As SymbolNode)
            If Me.entries Is SymbolTable.emptyEntries Then
                Me.entries = New System.Collections.Generic.Dictionary(Of String, SymbolNode)
            End If
            Me.entries.Add(key, symbol)
        End Sub

        Friend Function Find(ByVal key As String) As SymbolNode
            Dim symbol As SymbolNode = Nothing
            If Me.entries.TryGetValue(key, symbol) Then Return symbol
            Return Nothing
        End Function

        Friend ReadOnly Property Count() As Integer
            Get
                Return Me.entries.Count
            End Get
        End Property

        Public Function TryGetSymbol(ByVal key As String, ByRef symbol As SymbolNode) As Boolean
            Return Me.entries.TryGetValue(key, symbol)
        End Function

        Public Function ContainsKey(ByVal key As String) As Boolean
            Return Me.entries.ContainsKey(key)
        End Function

        ''' <summary>
        ''' Linear scan over all entries, used to collect overloads, which share a full name but
        ''' differ in key.
        ''' </summary>
        Friend Function SelectByFullName(ByVal fullName As String) As SymbolTable
            Dim matches As New SymbolTable()
            For Each symbol As SymbolNode In Me
                If symbol.FullName.Equals(fullName) Then
                    matches.Add(symbol)
                End If
            Next symbol
            Return matches
        End Function

        Friend Function FindByFullName(ByVal fullName As String) As SymbolNode
            For Each symbol As SymbolNode In Me
                If symbol.FullName.Equals(fullName) Then
                    Return symbol
                End If
            Next symbol
            Return Nothing
        End Function

        ''' <summary>
        ''' Tries the full name alone as a key first. That hits only a symbol with an empty
        ''' parameter list and returns it whatever parameters were requested. Otherwise every symbol
        ''' with that full name is checked with MatchesParameters, and the first in dictionary order
        ''' wins. With an empty parameters string, only an overload whose list is empty can match.
        ''' </summary>
        Friend Function ResolveSymbol(ByVal fullName As String, ByVal parameters As String) As SymbolNode
            Dim candidate As SymbolNode = Nothing
            If Me.TryGetSymbol(fullName, candidate) Then
                Return candidate
            End If
            Dim matches As SymbolTable = Me.SelectByFullName(fullName)
            For Each candidate In matches
                If candidate.MatchesParameters(parameters) Then
                    Return candidate
                End If
            Next candidate
            Return Nothing
        End Function

        ''' <summary>
        ''' Links every symbol to its parent chain. Parents created along the way are gathered in a
        ''' separate table and added after the loop, because adding to a dictionary while
        ''' enumerating it throws. Example: with only "MyApp.Util.Parser" present, the namespaces
        ''' "MyApp.Util" and "MyApp" and the root with an empty full name are created, linked and
        ''' then added.
        ''' </summary>
        Friend Sub Consolidate()
            Try
                Dim createdParents As New SymbolTable()
                For Each symbol As SymbolNode In Me
                    Call Me.AttachToParent(symbol, createdParents)
                Next symbol
                For Each symbol As SymbolNode In createdParents
                    Call Me.Add(symbol)
                Next symbol
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' A missing parent is taken from this table first, then from the parents already created,
        ''' and only then made new. Siblings therefore share one parent, and a real type found in
        ''' the table wins over a synthetic namespace. The child is registered under the same key
        ''' formula as the table, and the recursion climbs to the parent, linking it the same way,
        ''' until it reaches the root.
        ''' </summary>
        Private Sub AttachToParent(ByVal symbol As SymbolNode, ByVal createdParents As SymbolTable)
            If symbol.IsRoot Then Exit Sub

            If symbol.Parent Is Nothing Then
                Dim parentSymbol As SymbolNode = Me.Find(symbol.GetParentName())
                If parentSymbol Is Nothing Then
                    parentSymbol = createdParents.Find(symbol.GetParentName())
                    If parentSymbol Is Nothing Then
                        parentSymbol = symbol.GetParentSymbol()
                        If parentSymbol IsNot Nothing Then
                            createdParents.Add(parentSymbol)
                        End If
                    End If
                End If

                If parentSymbol IsNot Nothing Then
                    symbol.Parent = parentSymbol

                    Dim refKey As String = String.Concat(symbol.FullName, symbol.ParameterList)
                    If Not parentSymbol.Children.ContainsKey(refKey) Then
                        parentSymbol.Children.AddKeyed(refKey, symbol)
                    End If
                End If
            End If

            Me.AttachToParent(symbol.Parent, createdParents)
        End Sub

        ''' <summary>
        ''' Loads the members of every symbol in the table into a scratch table, then adds those
        ''' whose keys are new and keeps existing entries as they are.
        ''' </summary>
        Friend Sub MergeFrom()
            Try
                Dim loadedMembers As New SymbolTable()
                For Each symbol As SymbolNode In Me
                    symbol.LoadMembers(loadedMembers)
                Next symbol
                For Each symbol As SymbolNode In loadedMembers
                    Dim refKey As String = String.Concat(symbol.FullName, symbol.ParameterList)
                    If Not Me.ContainsKey(refKey) Then
                        Me.AddKeyed(refKey, symbol)
                    End If
                Next symbol
            Catch
            End Try
        End Sub

        Private Function IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.GetEnumerator
        End Function

        Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of SymbolNode) Implements System.Collections.Generic.IEnumerable(Of SymbolNode).GetEnumerator
            Return Me.entries.Values.GetEnumerator
        End Function
    End Class

    ''' <summary>
    ''' One entry of the tree: a namespace, type, member or topic, built from a System.Type, a
    ''' MemberInfo, a code model element or a Topic2, or made directly by name. At most one of
    ''' clrType, sourceElement and topic is set. GetDocCommentId chooses its id format by which one
    ''' is set and otherwise falls back to the kind.
    ''' </summary>
    Private Class SymbolNode

        ''' <summary>
        ''' Shared by all reflected types as their first child, so each shows an expand marker
        ''' before LoadMembers replaces Children. Its Parent stays Nothing.
        ''' </summary>
        Private Shared toStringSymbol As SymbolNode = New SymbolNode("ToString", "System.Object.ToString", SymbolAccess.AccessPublic, SymbolKind.KindMethod)

        Private _parameterList As String = String.Empty

        Friend ReadOnly Property ParameterList() As String
            Get
                Return Me._parameterList
            End Get
        End Property

        Friend ReadOnly Property IsPopulated() As Boolean
            Get
                Return Me._isPopulated
            End Get
        End Property

        ''' <summary>
        ''' Creates a new node on each call, with empty name and full name. GetParentSymbol uses it
        ''' as the parent of top-level names, and its empty full name makes IsRoot true and its key
        ''' empty.
        ''' </summary>
        Friend ReadOnly Property RootNamespace() As SymbolNode
            Get
                Return New SymbolNode("", "", SymbolAccess.AccessPublic, SymbolKind.KindNamespace)
            End Get
        End Property

        ''' <summary>
        ''' Reflected types start unpopulated. Access follows the type's visibility, and nested
        ''' types that are neither public nor private map to project access. The kind follows
        ''' IsClass, IsEnum, IsInterface and IsValueType, so delegates count as classes.
        ''' </summary>
        Public Sub New(ByVal typ As System.Type)
            Me.clrType = Nothing
            Me.sourceElement = Nothing
            Me.topic = Nothing

            Me._isPopulated = False

            Me._children = New SymbolTable()
            Me.clrType = typ

            'access
            Dim typeAccess As SymbolAccess
            If Not typ.IsNested Then
                If Not typ.IsPublic Then
                    typeAccess = SymbolAccess.AccessPrivate
                Else
                    typeAccess = SymbolAccess.AccessPublic
                End If
            Else
                If Not typ.IsNestedPublic Then
                    If typ.IsNestedPrivate Then
                        typeAccess = SymbolAccess.AccessPrivate
                    Else
                        typeAccess = SymbolAccess.AccessProject
                    End If
                Else
                    typeAccess = SymbolAccess.AccessPublic
                End If
            End If

            'kind
            Dim typeKind As SymbolKind
            If Not typ.IsClass Then
                If Not typ.IsEnum Then
                    If typ.IsInterface Then
                        typeKind = SymbolKind.KindInterface
                    ElseIf typ.IsValueType Then
                        typeKind = SymbolKind.KindStructure
                    Else
                        typeKind = SymbolKind.KindClass
                    End If
                Else
                    typeKind = SymbolKind.KindEnum
                End If
            Else
                typeKind = SymbolKind.KindClass
            End If

            Me.SetIdentity(typ.Name, typ.FullName, typeAccess, typeKind)

            Me.Children.Add(toStringSymbol)

        End Sub

        Public Sub New(ByVal nodeName As String, ByVal nodeFullName As String, ByVal nodeAccess As SymbolAccess, ByVal nodeKind As SymbolKind)
            Me.clrType = Nothing
            Me.sourceElement = Nothing
            Me.topic = Nothing

            Me._isPopulated = False

            Me._children = New SymbolTable()
            Me.SetIdentity(nodeName, nodeFullName, nodeAccess, nodeKind)

        End Sub

        ''' <summary>
        ''' Members all get public access, matching the public-only lookup in LoadMembers. The full
        ''' name is built from ReflectedType, the type the member was requested from, so an
        ''' inherited member appears under the derived type. A constructor is named "#ctor", as in
        ''' "MyLib.Widget.#ctor". The parameter list stays empty, so overloads share one key.
        ''' </summary>
        Public Sub New(ByVal memInfo As System.Reflection.MemberInfo)
            Me.clrType = Nothing
            Me.sourceElement = Nothing
            Me.topic = Nothing

            Me._isPopulated = False

            Me._children = New SymbolTable()
            Dim memberAccess As SymbolAccess = SymbolAccess.AccessPublic
            Dim memberKind As SymbolKind
            Select Case memInfo.MemberType
                Case MemberTypes.Constructor
                    memberKind = SymbolKind.KindMethod
                Case MemberTypes.Event
                    memberKind = SymbolKind.KindEvent
                Case MemberTypes.Field
                    memberKind = SymbolKind.KindVariable
                Case MemberTypes.Method
                    memberKind = SymbolKind.KindMethod
                Case MemberTypes.Property
                    memberKind = SymbolKind.KindProperty
            End Select
            Dim memberFullName As String = String.Concat(memInfo.ReflectedType.FullName, ".")
            If Not memInfo.Name.Equals(".ctor") Then
                memberFullName += memInfo.Name
            Else : memberFullName += "#ctor"
            End If

            Me.SetIdentity(memInfo.Name, memberFullName, memberAccess, memberKind)
        End Sub

        ''' <summary>
        ''' The kind comes from the first matching element type, in the order shown. A constructor
        ''' gets the name ".ctor", and the last segment of its full name becomes "#ctor", so
        ''' "MyApp.Parser.New" turns into "MyApp.Parser.#ctor". These symbols count as populated at
        ''' once, and the element is kept for GetDocCommentId and cmdOK_Click.
        ''' </summary>
        Public Sub New(ByVal cm As CodeMember2)
            Me.clrType = Nothing
            Me.sourceElement = Nothing
            Me.topic = Nothing

            Me._isPopulated = False

            Me._children = New SymbolTable()

            Dim memberName As String = cm.Name
            Dim memberFullName As String = cm.FullName
            Dim accessibility As SymbolAccess
            Select Case cm.Accessibility
                Case EnvDTE.vsCMAccess.vsCMAccessPublic
                    accessibility = SymbolAccess.AccessPublic
                Case EnvDTE.vsCMAccess.vsCMAccessPrivate
                    accessibility = SymbolAccess.AccessPrivate
                Case EnvDTE.vsCMAccess.vsCMAccessProject
                    accessibility = SymbolAccess.AccessProject
                Case EnvDTE.vsCMAccess.vsCMAccessProtected
                    accessibility = SymbolAccess.AccessProtected
                Case EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected
                    accessibility = SymbolAccess.AccessProjectOrProtected
                Case Else
                    accessibility = SymbolAccess.AccessPrivate
            End Select
            Dim nodeKind As SymbolKind
            If TypeOf cm Is ClassElement Then
                If (cm.ElementKind <> vsCMElement.vsCMElementModule) Then
                    nodeKind = SymbolKind.KindClass
                Else
                    nodeKind = SymbolKind.KindModule
                End If
            ElseIf TypeOf cm Is FieldDocElement Then
                nodeKind = SymbolKind.KindField
                ' If IsEnumItem throws, the symbol stays a plain field.
                Try
                    If (cm.IsEnumItem) Then
                        nodeKind = SymbolKind.KindEnumMember
                    End If
                Catch
                End Try
            ElseIf TypeOf cm Is MethodDocumentation Then
                nodeKind = SymbolKind.KindMethod
            ElseIf TypeOf cm Is DelegateMember Then
                nodeKind = SymbolKind.KindDelegate
            ElseIf TypeOf cm Is EnumDocElement Then
                nodeKind = SymbolKind.KindEnum
            ElseIf TypeOf cm Is EventMember Then
                nodeKind = SymbolKind.KindEvent
            ElseIf TypeOf cm Is InterfaceElement Then
                nodeKind = SymbolKind.KindInterface
            ElseIf TypeOf cm Is MethodMember Then
                nodeKind = SymbolKind.KindMethod
                If (DirectCast(cm, MethodMember).FunctionKind = vsCMFunction.vsCMFunctionConstructor) Then
                    memberName = ".ctor"
                    Dim index As Integer = memberFullName.LastIndexOf("."c)
                    memberFullName = String.Concat(memberFullName.Substring(0, index + 1), "#ctor")
                End If
            ElseIf TypeOf cm Is PropertyDocumenter Then
                nodeKind = SymbolKind.KindProperty
            ElseIf TypeOf cm Is StructureDocElement Then
                nodeKind = SymbolKind.KindStructure
            ElseIf TypeOf cm Is NamespaceDocElement Then
                nodeKind = SymbolKind.KindNamespace
            ElseIf TypeOf cm Is VariableElement Then
                nodeKind = SymbolKind.KindVariable
            End If

            Me.SetIdentity(memberName, memberFullName, accessibility, nodeKind)
            Me._isPopulated = True
            Me._parameterList = cm.GetParamListShort()
            Me.sourceElement = cm
            Dim item As ProjectItem = cm.ContainingItem
            Dim isVisualBasic As Boolean = cm.IsVisualBasic
        End Sub

        ''' <summary>
        ''' A topic with child Topics is a folder. Otherwise it is a leaf topic.
        ''' </summary>
        Public Sub New(ByVal topic As Topic2)
            Me.clrType = Nothing
            Me.sourceElement = Nothing
            Me.topic = Nothing

            Me._isPopulated = False

            Me._children = New SymbolTable()
            Me.topic = topic

            'kind
            Dim topicKind As SymbolKind
            If topic.Topics.Count <= 0 Then
                topicKind = SymbolKind.KindTopic
            Else
                topicKind = SymbolKind.KindTopicFolder
            End If

            Me.SetIdentity(topic.Title, topic.FullName, SymbolAccess.AccessPublic, topicKind)

        End Sub

        Private Sub SetIdentity(ByVal nameValue As String, ByVal fullNameValue As String, ByVal accessValue As SymbolAccess, ByVal kindValue As SymbolKind)
            Me.FullName = fullNameValue
            Me.Name = nameValue
            Me.Access = accessValue
            Me.Kind = kindValue

        End Sub

        Private _children As SymbolTable

        Private _kind As SymbolKind

        Private _access As SymbolAccess

        Private _name As String

        Private _fullName As String

        Private _parent As SymbolNode

        Private _isPopulated As Boolean

        Private clrType As System.Type

        Friend sourceElement As CodeMember2

        Private topic As Topic2

        Public Property Children() As SymbolTable
            Get
                Return Me._children
            End Get
            Set(ByVal Value As SymbolTable)
                Me._children = Value
            End Set
        End Property

        Public Property Kind() As SymbolKind
            Get
                Return Me._kind
            End Get
            Set(ByVal Value As SymbolKind)
                Me._kind = Value
            End Set
        End Property

        Public Property Access() As SymbolAccess
            Get
                Return Me._access
            End Get
            Set(ByVal Value As SymbolAccess)
                Me._access = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return Me._name
            End Get
            Set(ByVal Value As String)
                Me._name = Value
            End Set
        End Property

        Public Property FullName() As String
            Get
                Return Me._fullName
            End Get
            Set(ByVal Value As String)
                Me._fullName = Value
            End Set
        End Property

        Public Property Parent() As SymbolNode
            Get
                Return Me._parent
            End Get
            Set(ByVal Value As SymbolNode)
                Me._parent = Value
            End Set
        End Property

        ''' <summary>
        ''' Only an empty full name marks the root; a full name of Nothing does not.
        ''' </summary>
        Public ReadOnly Property IsRoot() As Boolean
            Get
                If Not Me.FullName Is Nothing AndAlso Me.FullName.Length = 0 Then
                    Return True
                End If

                Return False
            End Get
        End Property

        ''' <summary>
        ''' Builds a synthetic namespace for the text before the last dot, named after its last
        ''' segment. "MyApp.Util.Parser" gives a namespace "Util" with full name "MyApp.Util", and a
        ''' name without a dot gives the root. Consolidate uses this only when no parent under that
        ''' name exists yet.
        ''' </summary>
        Friend Function GetParentSymbol() As SymbolNode
            Dim parentSymbol As SymbolNode = Nothing
            If Not Me.IsRoot Then
                Dim index As Integer = Me.FullName.LastIndexOf("."c)
                If index = -1 Then
                    parentSymbol = Me.RootNamespace
                Else
                    Dim parentFullName As String = Me.FullName.Substring(0, index)
                    index = parentFullName.LastIndexOf("."c)
                    Dim namespaceName As String
                    If index = -1 Then
                        namespaceName = parentFullName
                    Else
                        namespaceName = parentFullName.Substring(index + 1)
                    End If
                    parentSymbol = New SymbolNode(namespaceName, parentFullName, SymbolAccess.AccessPublic, SymbolKind.KindNamespace)
                End If
            End If
            Return parentSymbol
        End Function

        ''' <summary>
        ''' The same split without creating anything: "MyApp.Util.Parser" gives "MyApp.Util", a
        ''' top-level name gives an empty string (the root's key), and the root itself gives
        ''' Nothing.
        ''' </summary>
        Friend Function GetParentName() As String
            Dim parentName As String = Nothing
            If Not Me.IsRoot Then
                Dim index As Integer = Me.FullName.LastIndexOf("."c)
                If index = -1 Then
                    parentName = String.Empty
                Else
                    parentName = Me.FullName.Substring(0, index)
                End If
            End If
            Return parentName
        End Function

        ''' <summary>
        ''' Runs once per symbol and does work only for reflected types; other symbols are just
        ''' marked populated. Public static and instance members, inherited instance members
        ''' included, replace Children, which drops the ToString child. Special-name methods such as
        ''' property and event accessors are left out. Nested types come from GetNestedTypes instead
        ''' and are loaded recursively. Each new child also goes into allSymbols, and a key already
        ''' present is skipped in both tables, so among overloads sharing one key only the first is
        ''' kept.
        ''' </summary>
        Friend Sub LoadMembers(ByVal allSymbols As SymbolTable)
            If Me.IsPopulated Then Exit Sub

            Dim childNode As SymbolNode = Nothing
            If Me.clrType IsNot Nothing Then
                Dim inheritedMembers As System.Reflection.MemberInfo() = Me.clrType.GetMembers((Reflection.BindingFlags.[Static] Or (Reflection.BindingFlags.Instance Or Reflection.BindingFlags.[Public])))
                Me.Children = New SymbolTable()
                For Each memberItem As System.Reflection.MemberInfo In inheritedMembers
                    'exclude properties & inderixers
                    Dim excludeMember As Boolean = False
                    If memberItem.MemberType = MemberTypes.Method Then
                        Dim methodItem As System.Reflection.MethodInfo = DirectCast(memberItem, System.Reflection.MethodInfo)
                        If methodItem.IsSpecialName Then
                            excludeMember = True
                        End If
                    End If
                    'exclude nested types
                    If memberItem.MemberType = MemberTypes.NestedType Then
                        excludeMember = True
                    End If

                    If Not excludeMember Then
                        childNode = New SymbolNode(memberItem)
                        childNode.Parent = Me
                        Dim refKey As String = String.Concat(childNode.FullName, childNode.ParameterList)

                        If Not Me.Children.ContainsKey(refKey) Then
                            Me.Children.AddKeyed(refKey, childNode)
                        End If

                        'collections cannot contains same references twice
                        If Not allSymbols.ContainsKey(refKey) Then
                            allSymbols.AddKeyed(refKey, childNode)
                        End If
                    End If

                Next memberItem
                Dim namedNestedTypes As Type() = Me.clrType.GetNestedTypes()
                For Each nestedType As Type In namedNestedTypes
                    Try
                        childNode = New SymbolNode(nestedType)
                        childNode.Parent = Me
                        Dim key As String = String.Concat(childNode.FullName, childNode.ParameterList)
                        If Not Me.Children.ContainsKey(key) Then
                            Me.Children.AddKeyed(key, childNode)
                        End If
                        'collections cannot contains same references twice
                        If Not allSymbols.ContainsKey(key) Then
                            allSymbols.AddKeyed(key, childNode)
                        End If
                    Catch
                    End Try
                    childNode.LoadMembers(allSymbols)
                Next nestedType
            End If

            Me._isPopulated = True
        End Sub

        ''' <summary>
        ''' Code elements get their id from TopicNameResolver.GetCrefKey, which needs the file's
        ''' code model, so a web file is loaded first and its windows are closed afterward.
        ''' Reflected types get "T:" plus the full name, and topics get their own Id. Other symbols
        ''' get a prefix chosen by kind; for example, a reflected method "MyLib.Widget.ToString"
        ''' gives "M:MyLib.Widget.ToString". Kinds without a case, such as KindNone, give an empty
        ''' string, as does any exception.
        ''' </summary>
        Friend Function GetDocCommentId() As String
            Dim commentId As String = String.Empty
            Try
                If Me.sourceElement IsNot Nothing Then
                    Dim item As ProjectItem = Me.sourceElement.ContainingItem
                    Dim codeModel As FileCodeModel = DteProjectHelper.GetFileCodeModel(item)
                    Dim windowCloser As New DocumentWindowCloser()
                    Dim needsClosing As Boolean = False
                    'For WebProjects; FileCodeModel is nothing, need to open the file.
                    If codeModel Is Nothing Then
                        Try
                            CType(item.Object, VsWebSite.VSWebProjectItem).Load()
                            CType(item.Object, VsWebSite.VSWebProjectItem).WaitUntilReady()
                            codeModel = item.FileCodeModel
                            needsClosing = True
                        Catch
                        End Try
                    End If

                    commentId = TopicNameResolver.GetCrefKey(Me.sourceElement)
                    windowCloser.CloseItemWindows(item, DteProjectHelper.GetActiveProject(item.DTE))

                    If needsClosing Then DocumentWindowCloser.CloseProjectItemWindows(item)

                    If commentId Is Nothing Then
                        commentId = String.Empty
                    End If
                ElseIf Not Me.clrType Is Nothing Then
                    commentId = String.Concat("T:", Me.FullName)
                ElseIf Not Me.topic Is Nothing Then
                    commentId = Me.topic.Id
                Else
                    Select Case Me.Kind
                        Case SymbolKind.KindEvent
                            commentId = String.Concat("E:", Me.FullName)
                        Case SymbolKind.KindMethod
                            commentId = String.Concat("M:", Me.FullName)
                            commentId = commentId.Replace("..ctor", ".#ctor")
                        Case SymbolKind.KindNamespace
                            commentId = String.Concat("N:", Me.FullName)
                        Case SymbolKind.KindProperty
                            commentId = String.Concat("P:", Me.FullName)
                        Case SymbolKind.KindVariable
                            commentId = String.Concat("F:", Me.FullName)
                    End Select
                End If
            Catch
            End Try
            Return commentId
        End Function

        ''' <summary>
        ''' An empty list on the symbol matches only an empty request. Otherwise an exact match
        ''' wins, and a different string is retried only when both have the same number of commas.
        ''' The request is then normalized, and its System type names become the keywords of the
        ''' element's language. Example: a Visual Basic symbol "(Integer, String)" and the request
        ''' "(System.Int32,System.String)" both have one comma; the request normalizes to
        ''' "(System.Int32, System.String)" and then to "(Integer, String)", which matches. Symbols
        ''' without a source element are compared after normalization only.
        ''' </summary>
        Friend Function MatchesParameters(ByVal parameters As String) As Boolean
            If Me.ParameterList.Length = 0 Then
                Return (parameters.Length = 0)
            End If

            If Not Me.ParameterList.Equals(parameters) Then
                Dim symbolCommaCount As Integer = (Me.ParameterList.Length - Me.ParameterList.Replace(",", "").Length)
                Dim referenceCommaCount As Integer = (parameters.Length - parameters.Replace(",", "").Length)
                If (symbolCommaCount = referenceCommaCount) Then
                    parameters = Me.NormalizeParameters(parameters)

                    If Not Me.sourceElement Is Nothing Then
                        If (Me.sourceElement.IsVisualBasic) Then
                            parameters = parameters.Replace("System.Int32", "Integer")
                            parameters = parameters.Replace("System.Int16", "Short")
                            parameters = parameters.Replace("System.Int64", "Long")

                            parameters = parameters.Replace("System.String", "String")
                            parameters = parameters.Replace("System.Byte", "Byte")
                            parameters = parameters.Replace("System.Object", "Object")

                            parameters = parameters.Replace("System.Single", "Single")
                            parameters = parameters.Replace("System.Double", "Double")

                            parameters = parameters.Replace("System.Boolean", "Boolean")
                            parameters = parameters.Replace("System.Char", "Char")
                            parameters = parameters.Replace("System.Decimal", "Decimal")
                        Else
                            parameters = parameters.Replace("System.Int32", "int")
                            parameters = parameters.Replace("System.Int16", "short")
                            parameters = parameters.Replace("System.Int64", "long")

                            parameters = parameters.Replace("System.String", "string")
                            parameters = parameters.Replace("System.Byte", "byte")
                            parameters = parameters.Replace("System.Object", "object")

                            parameters = parameters.Replace("System.Single", "float")
                            parameters = parameters.Replace("System.Double", "double")

                            parameters = parameters.Replace("System.Boolean", "bool")
                            parameters = parameters.Replace("System.Char", "char")
                            parameters = parameters.Replace("System.Decimal", "decimal")
                        End If
                    End If

                    Return Me.ParameterList.Equals(parameters)
                End If

                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' "[]" becomes "()", "@" and spaces are removed, and each comma is followed by one space;
        ''' for example, "(System.String[],System.Int32@)" becomes "(System.String(),
        ''' System.Int32)".
        ''' </summary>
        Private Function NormalizeParameters(ByVal parameters As String) As String
            Dim builder As New System.Text.StringBuilder(parameters)

            builder.Replace("[]", "()")
            builder.Replace("@", "")
            builder.Replace(" ", "")
            builder.Replace(",", ", ")

            Return builder.ToString()
        End Function

    End Class

    'Třída slouží k setřídění stromu. Vše se řadí abecedně, krom podadresáře Custom Topics.
    Private Class NodeSorter
        Implements System.Collections.IComparer

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Only nodes below a root other than the custom topics root are compared, by
        ''' culture-sensitive String.Compare of their texts. Root nodes and custom topic nodes
        ''' compare as equal, so the comparer imposes no order on them. Inspecting only x is enough,
        ''' because the tree sorts siblings, which share a parent and root.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim xNode As TreeNode = DirectCast(x, TreeNode)
            Dim yNode As TreeNode = DirectCast(y, TreeNode)

            If xNode.Parent IsNot Nothing Then
                If GetRootText(xNode) <> customTopicsLabel Then
                    Return String.Compare(xNode.Text, yNode.Text)
                End If
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Climbs to the top-level ancestor and returns its text, or the node's own text when it is
        ''' a root.
        ''' </summary>
        Private Function GetRootText(ByVal node As TreeNode) As String
            Do While node.Parent IsNot Nothing
                node = node.Parent
            Loop
            Return node.Text
        End Function

    End Class

#End Region

End Class
