' Hosts an editor for a hierarchical table of contents, where each TreeView node's Tag holds the
' Topic2 it shows. Initialize or the Load event fills the tree from a TopicCollection. Selection
' events move data between the tree and the detail controls: BeforeSelect saves the node being
' left, and AfterSelect shows the new one. Buttons, drag and drop, and the move commands
' restructure the nodes directly. The Topics property rebuilds the collection from the tree.
' Placeholder topics are kept as leaves by the move, drop, add-child and radio-button rules.
Imports EnvDTE
Imports EnvDTE80
Imports Zalnolor.VSdocman.Settings

''' <summary>
''' Keeps the topic hierarchy only in the tree's node structure while editing; the Topic2 objects in
''' the Tags receive their child lists again whenever BuildTopics walks the tree.
''' </summary>
Friend Class TopicCollectionEditor
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' These run after InitializeComponent so the controls they adjust already exist.
        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Signature for the per-node callbacks that ForEachNode applies to the whole tree.
    ''' </summary>
    Private Delegate Sub TreeNodeAction(ByVal node As TreeNode)

#Region "Class variables and properties"

    Private _projectProfile As ProjectProfile
    Private _preferences As Preferences
    ''' <summary>
    ''' Holds the collection passed to Initialize until the first read of Topics, which replaces it
    ''' with one rebuilt from the tree.
    ''' </summary>
    Private _topics As TopicCollection
    Private _dte As DTE
    ''' <summary>
    ''' Cleared while ShowSelectedTopic fills the detail controls, so the TextChanged and
    ''' CheckedChanged handlers this triggers don't save half-loaded values back into the topic.
    ''' </summary>
    Private _allowUpdate As Boolean = True

    ''' <summary>
    ''' Each read rebuilds the collection from the current node order and nesting, so moves and
    ''' deletions made in the tree are included.
    ''' </summary>
    Friend ReadOnly Property Topics() As TopicCollection
        Get
            Me.CollectTopics()
            Return Me._topics
        End Get
    End Property

    Friend ReadOnly Property Dte() As DTE
        Get
            Return _dte
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Stores the context used later by the editors and new topics, then builds the tree; a failure
    ''' while loading leaves the tree as it is rather than propagating.
    ''' </summary>
    Friend Sub Initialize(ByVal dteInstance As DTE, ByVal profile As ProjectProfile, ByVal prefs As Preferences, ByVal topicList As TopicCollection)
        Me._dte = dteInstance
        Me._projectProfile = profile
        Me._preferences = prefs
        Me._topics = topicList
        Try
            Me.LoadTree()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Load and Initialize both call LoadTree. FillNodes clears the nodes first, so the second call
    ''' replaces the first instead of duplicating it. If Load runs before Initialize, _topics is
    ''' still Nothing, and the resulting exception is caught here.
    ''' </summary>
    Private Sub TopicCollectionEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.LoadTree()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Selects the first root and refreshes buttons and details explicitly, so the panel matches
    ''' the tree even when nothing is selected.
    ''' </summary>
    Private Sub LoadTree()
        Me.FillNodes(Me._topics, Me.TreeView1.Nodes)
        If Me.TreeView1.Nodes.Count > 0 Then
            Me.TreeView1.SelectedNode = Me.TreeView1.Nodes(0)
        End If
        Me.UpdateButtons()
        Me.ShowSelectedTopic()
    End Sub

    ''' <summary>
    ''' Recursive pre-order fill: each topic becomes a node tagged with the topic itself, and its
    ''' child topics go into that node's Nodes.
    ''' </summary>
    Private Sub FillNodes(ByVal topicList As TopicCollection, ByVal nodes As TreeNodeCollection)
        Dim topic As Topic2
        Dim node As TreeNode
        nodes.Clear()
        For Each topic In topicList
            node = nodes.Add(topic.Title)
            node.Tag = topic
            Me.UpdateNodeAppearance(node)
            Me.FillNodes(topic.Topics, node.Nodes)
        Next topic
    End Sub

    ''' <summary>
    ''' Maps the topic kind onto the three radio buttons. Normal topics enable source and comment
    ''' editing and the default flag. Chapters without text keep the detail panel but disable
    ''' editing and the default flag. Placeholders swap the detail panel for the namespace-pattern
    ''' group.
    ''' </summary>
    Private Sub ShowSelectedTopic()
        Me._allowUpdate = False
        If Not (Me.TreeView1.SelectedNode Is Nothing) Then
            Dim topic As Topic2 = DirectCast(Me.TreeView1.SelectedNode.Tag, Topic2)
            If Not topic.IsNamespacePlaceholder Then
                If Not topic.IsChapterWithoutText Then
                    Me.RadioButtonNormal.Checked = True
                    Me.Panel1.Enabled = True
                    Me.GroupBoxPlaceholder.Enabled = False
                    Me.ButtonEditSrc.Enabled = True
                    Me.ButtonEditor.Enabled = True
                    Me.CheckBoxDefaultTopic.Enabled = True
                Else
                    Me.RadioButtonChapterWithoutText.Checked = True
                    Me.Panel1.Enabled = True
                    Me.GroupBoxPlaceholder.Enabled = False
                    Me.ButtonEditSrc.Enabled = False
                    Me.ButtonEditor.Enabled = False
                    Me.CheckBoxDefaultTopic.Enabled = False
                End If
            Else
                Me.RadioButtonPlaceholder.Checked = True
                Me.Panel1.Enabled = False
                Me.GroupBoxPlaceholder.Enabled = True
            End If
            Me.TextBoxTitle.Text = topic.Title
            ' The first two characters of a stored ID are not shown; GetUniqueId also skips them
            ' when comparing IDs.
            Me.TextBoxId.Text = topic.Id.Substring(2)
            Me.CheckBoxDefaultTopic.Checked = topic.IsDefault
            Me.TextBoxNamespacePattern.Text = topic.Namespaces
            ' The placeholder option is offered only for nodes without children, because a
            ' placeholder must stay a leaf.
            If Me.TreeView1.SelectedNode.Nodes.Count <= 0 Then
                Me.RadioButtonPlaceholder.Enabled = True
            Else
                Me.RadioButtonPlaceholder.Enabled = False
            End If
        End If
        Me._allowUpdate = True
    End Sub

    ''' <summary>
    ''' Placeholders show their namespace pattern in brackets instead of a title. For example, a
    ''' pattern of Foo.* shows as [Foo.*], and an empty pattern shows the all-namespaces label. The
    ''' default topic is drawn in blue.
    ''' </summary>
    Private Sub UpdateNodeAppearance(ByVal node As TreeNode)
        If Not (node Is Nothing) Then
            Dim topic As Topic2 = DirectCast(node.Tag, Topic2)
            If Not topic.IsNamespacePlaceholder Then
                node.Text = topic.Title
                If topic.IsDefault Then
                    node.ForeColor = Color.Blue
                Else
                    node.ForeColor = SystemColors.WindowText
                End If
            Else
                If topic.Namespaces.Length = 0 Then
                    node.Text = "[ALL NAMESPACES]"
                Else
                    node.Text = "[" + topic.Namespaces + "]"
                End If
                node.ForeColor = Color.DarkGreen
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the rebuilt collection for the Topics getter.
    ''' </summary>
    Private Sub CollectTopics()
        Me._topics = Me.BuildTopics(Me.TreeView1.Nodes)
    End Sub

    ''' <summary>
    ''' Recursively converts nodes back to topics, skipping any node whose Tag is not a Topic2.
    ''' </summary>
    Private Function BuildTopics(ByVal nodes As TreeNodeCollection) As TopicCollection
        Dim node As TreeNode
        Dim topic As Topic2
        Dim result As New TopicCollection
        For Each node In nodes
            If TypeOf (node.Tag) Is Topic2 Then
                topic = DirectCast(node.Tag, Topic2)
                ' Overwrites the Tag topic's own child list with the current child nodes, so
                ' calling this also synchronises the Tag objects with the tree.
                topic.Topics = Me.BuildTopics(node.Nodes)
                result.AddTopic(topic)
            End If
        Next node
        Return result
    End Function


    ''' <summary>
    ''' Starts a move-only drag carrying the TreeNode itself, which the other drag handlers read
    ''' back by its type name.
    ''' </summary>
    Private Sub TreeView1_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TreeView1.ItemDrag
        Try
            Me.TreeView1.DoDragDrop(e.Item, DragDropEffects.Move)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Accepts the drag only when it carries a TreeNode; any other data shows the no-drop cursor.
    ''' </summary>
    Private Sub TreeView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragEnter
        Try
            If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
                e.Effect = DragDropEffects.Move
            Else
                e.Effect = DragDropEffects.None
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Uses the tree's SelectedNode to remember the node under the cursor between DragOver events
    ''' and to pass it to DragDrop. Setting it also fires the selection handlers, which save and
    ''' show topics during the drag.
    ''' </summary>
    Public Sub HandleDragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragOver
        Try
            If Not e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
                Return
            End If

            Dim tree As TreeView = DirectCast(sender, TreeView)
            Dim clientPoint As Point
            ' Drag coordinates arrive in screen space and are converted so GetNodeAt can find the
            ' node under the cursor.
            clientPoint = tree.PointToClient(New Point(e.X, e.Y))

            Dim targetNode, neighbourNode, draggedNode As TreeNode
            targetNode = tree.GetNodeAt(clientPoint)
            ' Revealing the nodes above and below the hovered one scrolls the tree when the cursor
            ' is near its top or bottom edge.
            If targetNode IsNot Nothing Then
                neighbourNode = targetNode.PrevVisibleNode

                If neighbourNode IsNot Nothing AndAlso Not neighbourNode.IsVisible Then
                    neighbourNode.EnsureVisible()
                End If

                neighbourNode = targetNode.NextVisibleNode

                If neighbourNode IsNot Nothing AndAlso Not neighbourNode.IsVisible Then
                    neighbourNode.EnsureVisible()
                End If
            End If

            ' The target is unchanged since the last DragOver, so the effect already chosen for it
            ' stands unless the target refuses the drop, as the first DragOver may land here.
            If tree.SelectedNode Is targetNode Then
                If Not Me.CanDropOn(DirectCast(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode), targetNode) Then
                    e.Effect = DragDropEffects.None
                End If
                Return
            End If

            ' Over empty space, GetNodeAt returns Nothing, so this clears the selection and
            ' DragDrop treats the drop as a new root.
            tree.SelectedNode = targetNode
            draggedNode = DirectCast(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
            ' Refuses a drop onto a placeholder, which must stay a leaf, or onto the dragged node
            ' or any of its descendants. A Nothing target is allowed and means a new root.
            If Not Me.CanDropOn(draggedNode, targetNode) Then
                e.Effect = DragDropEffects.None
            Else
                e.Effect = DragDropEffects.Move
                ' Expanding the target shows its existing children before the node is dropped in.
                If targetNode IsNot Nothing Then
                    targetNode.Expand()
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reads its target from SelectedNode, which DragOver set. The dragged node becomes the last
    ''' child of that target, or the last root when no node is selected.
    ''' </summary>
    Private Sub TreeView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragDrop
        Try
            If Not e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
                Return
            End If

            ' A refused target leaves the effect at None from DragOver, so nothing is moved.
            If e.Effect <> DragDropEffects.Move Then
                Return
            End If

            Dim tree As TreeView = DirectCast(sender, TreeView)
            Dim targetNode As TreeNode
            Dim draggedNode As TreeNode
            draggedNode = DirectCast(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)

            targetNode = tree.SelectedNode

            ' The node must leave its old collection before it can be added elsewhere; its
            ' children and Tag move with it.
            draggedNode.Remove()

            If targetNode IsNot Nothing Then
                targetNode.Nodes.Add(draggedNode)
            Else
                tree.Nodes.Add(draggedNode)
            End If

            draggedNode.EnsureVisible()
            tree.SelectedNode = draggedNode
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Refuses a placeholder target, then walks from the target up to the root looking for
    ''' the dragged node. Example: with A containing B, dragging A onto B returns False.
    ''' </summary>
    Private Function CanDropOn(ByVal draggedNode As TreeNode, ByVal targetNode As TreeNode) As Boolean
        ' Placeholders must stay leaves.
        If targetNode IsNot Nothing AndAlso DirectCast(targetNode.Tag, Topic2).IsNamespacePlaceholder Then
            Return False
        End If
        While targetNode IsNot Nothing
            If targetNode Is draggedNode Then
                Return False
            End If
            targetNode = targetNode.Parent
        End While
        Return True
    End Function

    ''' <summary>
    ''' Mirrors the branches of MoveUp, so the button is enabled exactly when MoveUp would move the
    ''' node.
    ''' </summary>
    Private Function CanMoveUp(ByVal node As TreeNode) As Boolean
        If node IsNot Nothing Then
            If node.PrevNode Is Nothing OrElse DirectCast(node.PrevNode.Tag, Topic2).IsNamespacePlaceholder Then
                If node.Parent IsNot Nothing Then
                    Return True
                End If
            Else
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Moves a node one step up the outline. For example, with roots A and B, moving B up makes it
    ''' the last child of A. With roots A and B(C), moving C up gives A, C, B.
    ''' </summary>
    Private Sub MoveUp(ByVal node As TreeNode)
        If node IsNot Nothing Then
            Dim targetNodes As TreeNodeCollection
            Dim index As Integer
            ' A previous sibling that is a placeholder cannot take children, so the node moves out
            ' to its parent's level instead.
            If node.PrevNode IsNot Nothing AndAlso Not DirectCast(node.PrevNode.Tag, Topic2).IsNamespacePlaceholder Then
                Dim previousNode As TreeNode = node.PrevNode
                node.Remove()
                previousNode.Nodes.Add(node)
                node.EnsureVisible()
                node.TreeView.SelectedNode = node
            ElseIf node.Parent IsNot Nothing Then
                If node.Parent.Parent Is Nothing Then
                    targetNodes = node.TreeView.Nodes
                Else
                    targetNodes = node.Parent.Parent.Nodes
                End If
                ' The parent's index is read before Remove. Removing the node only changes the
                ' parent's child list, not the collection the node is inserted into, so the index
                ' still places the node just before its parent.
                index = node.Parent.Index
                node.Remove()
                targetNodes.Insert(index, node)
                node.EnsureVisible()
                node.TreeView.SelectedNode = node
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the branches of MoveDown for enabling the button.
    ''' </summary>
    Private Function CanMoveDown(ByVal node As TreeNode) As Boolean
        If node IsNot Nothing Then
            If node.NextNode IsNot Nothing AndAlso Not DirectCast(node.NextNode.Tag, Topic2).IsNamespacePlaceholder Then
                Return True
            End If
            If node.Parent IsNot Nothing Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Moves a node one step down the outline. For example, with roots A and B, moving A down makes
    ''' it the first child of B. With roots A(C) and B, moving C down gives A, C, B.
    ''' </summary>
    Private Sub MoveDown(ByVal node As TreeNode)
        If node IsNot Nothing Then
            Dim targetNodes As TreeNodeCollection
            Dim index As Integer
            If node.NextNode IsNot Nothing AndAlso Not DirectCast(node.NextNode.Tag, Topic2).IsNamespacePlaceholder Then
                Dim followingNode As TreeNode = node.NextNode
                node.Remove()
                followingNode.Nodes.Insert(0, node)
                node.EnsureVisible()
                node.TreeView.SelectedNode = node
            ElseIf node.Parent IsNot Nothing Then
                If node.Parent.Parent Is Nothing Then
                    targetNodes = node.TreeView.Nodes
                Else
                    targetNodes = node.Parent.Parent.Nodes
                End If
                index = node.Parent.Index
                node.Remove()
                targetNodes.Insert(index + 1, node)
                node.EnsureVisible()
                node.TreeView.SelectedNode = node
            End If
        End If
    End Sub

    ''' <summary>
    ''' Move Up and Move Down depend on where the selected node sits. Add Child is disabled for
    ''' placeholders because they must stay leaves.
    ''' </summary>
    Private Sub UpdateButtons()
        If Me.TreeView1.SelectedNode Is Nothing Then
            Me.ButtonAddChild.Enabled = False
            Me.ButtonDelete.Enabled = False
            Me.ButtonMoveUp.Enabled = False
            Me.ButtonMoveDown.Enabled = False
        Else
            Me.ButtonAddChild.Enabled = True
            Me.ButtonDelete.Enabled = True
            Me.ButtonMoveUp.Enabled = Me.CanMoveUp(Me.TreeView1.SelectedNode)
            Me.ButtonMoveDown.Enabled = Me.CanMoveDown(Me.TreeView1.SelectedNode)
            ' Overrides the True set above only for placeholder nodes.
            If DirectCast(Me.TreeView1.SelectedNode.Tag, Topic2).IsNamespacePlaceholder Then
                Me.ButtonAddChild.Enabled = False
            End If
        End If
    End Sub

    Private Sub ButtonAddRoot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddRoot.Click
        Try
            ' Nothing is passed as the topic to exclude because the new topic is not in the tree
            ' yet; repeated adds get numbered IDs.
            Dim topic As New Topic2("New Topic", Me.GetUniqueId("New Topic", Nothing), New LineList, False, False, _projectProfile)
            Dim node As TreeNode = Me.TreeView1.Nodes.Add(topic.Title)
            node.Tag = topic
            Me.TreeView1.SelectedNode = node
            Me.UpdateNodeAppearance(node)
            Me.UpdateButtons()
            Me.ShowSelectedTopic()
        Catch
        End Try
    End Sub

    Private Sub ButtonAddChild_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddChild.Click
        Try
            If Me.TreeView1.SelectedNode IsNot Nothing Then
                ' The child is added under the current selection, which becomes the new node's
                ' parent and then loses the selection to it.
                Dim topic As New Topic2("New Topic", Me.GetUniqueId("New Topic", Nothing), New LineList, False, False, _projectProfile)
                Dim node As TreeNode = Me.TreeView1.SelectedNode.Nodes.Add(topic.Title)
                node.Tag = topic
                Me.TreeView1.SelectedNode = node
                Me.UpdateNodeAppearance(node)
                Me.UpdateButtons()
                Me.ShowSelectedTopic()
            End If
        Catch
        End Try
    End Sub

    Private Sub ButtonMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMoveUp.Click
        Try
            Me.MoveUp(Me.TreeView1.SelectedNode)
            Me.UpdateButtons()
        Catch
        End Try
    End Sub

    Private Sub ButtonMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMoveDown.Click
        Try
            Me.MoveDown(Me.TreeView1.SelectedNode)
            Me.UpdateButtons()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Moves the selection to the next sibling, or else the previous one, before removing the node,
    ''' so the selection stays at the same level when possible.
    ''' </summary>
    Private Sub ButtonDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDelete.Click
        Try
            Dim node As TreeNode
            If Me.TreeView1.SelectedNode IsNot Nothing Then
                ' AndAlso stops at the first No, so later prompts appear only after earlier ones
                ' are accepted. Buttons and details are refreshed even when the deletion is
                ' cancelled.
                If Me.ConfirmDeleteLastTopic(Me.TreeView1.SelectedNode) AndAlso Me.ConfirmDeleteChapter(Me.TreeView1.SelectedNode) AndAlso Me.ConfirmRemovePlaceholder(Me.TreeView1.SelectedNode) Then
                    node = Me.TreeView1.SelectedNode
                    If node.NextNode Is Nothing Then
                        If node.PrevNode IsNot Nothing Then
                            Me.TreeView1.SelectedNode = node.PrevNode
                        End If
                    Else
                        Me.TreeView1.SelectedNode = node.NextNode
                    End If
                    node.Remove()
                    If Me.TreeView1.SelectedNode IsNot Nothing Then
                        Me.TreeView1.SelectedNode.EnsureVisible()
                    End If
                End If
                Me.UpdateButtons()
                Me.ShowSelectedTopic()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Asks only when the node is a root and the tree has exactly one root; all other cases pass.
    ''' </summary>
    Private Function ConfirmDeleteLastTopic(ByVal node As TreeNode) As Boolean
        If Not (node Is Nothing) AndAlso node.Parent Is Nothing AndAlso node.TreeView.Nodes.Count = 1 Then
            Select Case MessageBox.Show("This is the only topic in your TOC. Do you really want to delete it?", "Delete topic?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                Case DialogResult.Yes
                    Return True

                Case DialogResult.No
                    Return False
            End Select
        End If

        Return True
    End Function

    ''' <summary>
    ''' Any node with children counts as a chapter here; removing it removes the whole subtree.
    ''' </summary>
    Private Function ConfirmDeleteChapter(ByVal node As TreeNode) As Boolean
        If Not (node Is Nothing) AndAlso node.Nodes.Count > 0 Then
            Select Case MessageBox.Show("This chapter contains topics. Do you really want to delete this chapter with all topics?", "Delete chapter?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                Case DialogResult.Yes
                    Return True

                Case DialogResult.No
                    Return False
            End Select
        End If

        Return True
    End Function

    ''' <summary>
    ''' Asks only when the node is the last placeholder anywhere in the tree. The count uses the
    ''' topics rebuilt from the tree, so it reflects unsaved structural changes.
    ''' </summary>
    Private Function ConfirmRemovePlaceholder(ByVal node As TreeNode) As Boolean
        If Not (node Is Nothing) Then
            Dim topic As Topic2 = DirectCast(node.Tag, Topic2)
            If topic.IsNamespacePlaceholder Then
                Dim allTopics As TopicCollection
                Dim placeholderCount As Integer
                allTopics = New TopicCollection
                For Each topic In Me.BuildTopics(Me.TreeView1.Nodes)
                    allTopics.AddRange(topic.FlattenTopics(False))
                Next topic
                placeholderCount = 0
                For Each topic In allTopics
                    If topic.IsNamespacePlaceholder Then
                        placeholderCount += 1
                    End If
                Next topic
                ' The node being checked is itself a placeholder, so a count of 1 means it is the
                ' only one.
                If placeholderCount = 1 Then
                    Select Case System.Windows.Forms.MessageBox.Show("This is the only namespaces placeholder in your TOC. Removing it will cause that no API documentation will be included. Do you really want to continue?", "Remove the last placeholder?", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question)
                        Case System.Windows.Forms.DialogResult.Yes
                            Return True

                        Case System.Windows.Forms.DialogResult.No
                            Return False
                    End Select
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Saves the details into the node being left, before the selection changes, so the edits stay
    ''' with that topic.
    ''' </summary>
    Private Sub TreeView1_BeforeSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeSelect
        Try
            If Not Me.TreeView1.SelectedNode Is Nothing Then
                Me.SaveSelectedTopic()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes buttons and details for the newly selected node once the selection has changed.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Try
            Me.UpdateButtons()
            Me.ShowSelectedTopic()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Visits every node depth-first, parent before children.
    ''' </summary>
    Private Sub ForEachNode(ByVal nodes As TreeNodeCollection, ByVal action As TreeNodeAction)
        For Each node As TreeNode In nodes
            action.Invoke(node)
            Me.ForEachNode(node.Nodes, action)
        Next node
    End Sub

    ''' <summary>
    ''' Builds a case-insensitive unique ID from a base. For example, if the stripped base X is
    ''' taken, it tries X_2, then X_3, until one is free. ownTopic is ignored so a topic never
    ''' collides with its own ID.
    ''' </summary>
    Private Function GetUniqueId(ByVal baseId As String, ByVal ownTopic As Topic2) As String
        Dim topic As Topic2
        Dim allTopics As New TopicCollection
        For Each topic In BuildTopics(TreeView1.Nodes)
            allTopics.AddRange(topic.FlattenTopics(False))
        Next
        ' The stripped form is both the first candidate and the stem for numbered suffixes.
        baseId = Topic2.StripTopicName(baseId)
        Dim candidate As String = baseId
        Dim nextSuffix As Integer = 2
        ' Every change to candidate restarts the scan over all topics. nextSuffix only grows, so the loop
        ' ends once a free suffix is found.
        While True
            Dim idTaken As Boolean = False
            For Each topic In allTopics
                ' Existing IDs lose their first two characters before comparison, matching how IDs
                ' appear in the ID box.
                If topic IsNot ownTopic AndAlso topic.Id.Substring(2).ToLower.Equals(candidate.ToLower) Then
                    idTaken = True
                    candidate = baseId & "_" & nextSuffix.ToString
                    nextSuffix += 1
                    Exit For
                End If
            Next
            If Not idTaken Then
                Return candidate
            End If
        End While
    End Function

    ''' <summary>
    ''' Builds a fresh Topic2 from the detail controls and swaps it into the Tag instead of editing
    ''' the old object. Only the comment is carried over from the old topic; children are restored
    ''' later by BuildTopics from the node structure.
    ''' </summary>
    Private Sub SaveSelectedTopic()
        Dim topic As Topic2
        Dim isPlaceholder, isChapterWithoutText, isDefault As Boolean
        If (Me._allowUpdate AndAlso Not (Me.TreeView1.SelectedNode Is Nothing)) Then
            topic = DirectCast(Me.TreeView1.SelectedNode.Tag, Topic2)
            isPlaceholder = False
            isChapterWithoutText = False
            ' The placeholder option takes precedence; a chapter without text is recorded only
            ' when the placeholder option is not selected.
            If Not Me.RadioButtonPlaceholder.Checked Then
                If Me.RadioButtonChapterWithoutText.Checked Then
                    isChapterWithoutText = True
                End If
            Else
                isPlaceholder = True
            End If
            Dim title As String = Me.TextBoxTitle.Text
            Dim id As String = Me.TextBoxId.Text
            isDefault = Me.CheckBoxDefaultTopic.Checked
            Dim pattern As String = Me.TextBoxNamespacePattern.Text
            ' The ID is passed exactly as typed. Uniqueness is enforced only when the ID box loses
            ' focus.
            topic = New Topic2(title, id, topic.Comment, isChapterWithoutText, isPlaceholder, Me._projectProfile)
            topic.IsDefault = isDefault
            topic.Namespaces = pattern
            Me.TreeView1.SelectedNode.Tag = topic
            Me.UpdateNodeAppearance(Me.TreeView1.SelectedNode)
        End If
    End Sub

    ''' <summary>
    ''' Edits the namespace pattern in a regex tester dialog; the pattern changes only when the
    ''' dialog is not cancelled.
    ''' </summary>
    Private Sub ButtonTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTest.Click
        Try
            Dim regexTester As New RegexTester
            regexTester.AppliedRegex = Me.TextBoxNamespacePattern.Text()
            regexTester.ShowDialog()
            ' Writing the text back fires TextChanged, which saves the pattern into the topic.
            If Not regexTester.Cancelled Then
                Me.TextBoxNamespacePattern.Text = regexTester.AppliedRegex
            End If
            regexTester.Dispose()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Enables the same controls as ShowSelectedTopic's normal-topic branch, then saves the kind
    ''' change.
    ''' </summary>
    Private Sub RadioButtonNormal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonNormal.CheckedChanged
        Try
            If Me.RadioButtonNormal.Checked Then
                Me.Panel1.Enabled = True
                Me.GroupBoxPlaceholder.Enabled = False
                Me.ButtonEditSrc.Enabled = True
                Me.ButtonEditor.Enabled = True
                Me.CheckBoxDefaultTopic.Enabled = True
            End If
            ' SaveSelectedTopic does nothing while _allowUpdate is False, so kind changes made by
            ' ShowSelectedTopic are not saved back.
            Me.SaveSelectedTopic()
        Catch
        End Try
    End Sub

    Private Sub RadioButtonChapterWithoutText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonChapterWithoutText.CheckedChanged
        Try
            If Me.RadioButtonChapterWithoutText.Checked Then
                Me.Panel1.Enabled = True
                Me.GroupBoxPlaceholder.Enabled = False
                Me.ButtonEditSrc.Enabled = False
                Me.ButtonEditor.Enabled = False
                Me.CheckBoxDefaultTopic.Enabled = False
            End If
            Me.SaveSelectedTopic()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Leaving the placeholder kind goes through the last-placeholder prompt. Declining re-checks
    ''' the option, which fires this handler again and saves the topic as a placeholder.
    ''' </summary>
    Private Sub RadioButtonPlaceholder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonPlaceholder.CheckedChanged
        Try
            If Me.RadioButtonPlaceholder.Checked Then
                Me.Panel1.Enabled = False
                Me.GroupBoxPlaceholder.Enabled = True
            ElseIf Not Me.ConfirmRemovePlaceholder(Me.TreeView1.SelectedNode) Then
                Me.RadioButtonPlaceholder.Checked = True
            End If
            Me.SaveSelectedTopic()
        Catch
        End Try
    End Sub

    Private Sub TextBoxTitle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxTitle.TextChanged
        Try
            Me.SaveSelectedTopic()
        Catch
        End Try
    End Sub

    Private Sub TextBoxId_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxId.TextChanged
        Try
            Me.SaveSelectedTopic()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Makes the typed ID unique when the box loses focus. The selected topic is excluded so that
    ''' keeping its own ID is not treated as a clash.
    ''' </summary>
    Private Sub TextBoxId_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxId.Leave
        Try
            Dim enteredId As String = Me.TextBoxId.Text
            Dim uniqueId As String = Me.GetUniqueId(enteredId, DirectCast(Me.TreeView1.SelectedNode.Tag, Topic2))
            ' Writing the corrected ID back fires TextChanged, which saves it. This also replaces
            ' the entry with the MakeValidId form.
            If enteredId <> uniqueId Then
                Me.TextBoxId.Text = uniqueId
            End If
            Me.SaveSelectedTopic()
        Catch
        End Try
    End Sub

    Private Sub TextBoxNamespacePattern_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxNamespacePattern.TextChanged
        Try
            Me.SaveSelectedTopic()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Only one topic is meant to carry the default flag. Clearing it on every node first and
    ''' saving afterwards leaves only the selected topic with the flag.
    ''' </summary>
    Private Sub CheckBoxDefaultTopic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxDefaultTopic.CheckedChanged
        Try
            ' The _allowUpdate check prevents loading a default topic in ShowSelectedTopic from
            ' clearing the flag everywhere else.
            If (Me.CheckBoxDefaultTopic.Checked And Me._allowUpdate) Then
                Me.ForEachNode(Me.TreeView1.Nodes, New TreeNodeAction(AddressOf Me.ClearDefaultFlag))
            End If
            Me.SaveSelectedTopic()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Changes the existing Tag object in place and recolours the node to match.
    ''' </summary>
    Private Sub ClearDefaultFlag(ByVal node As TreeNode)
        Try
            DirectCast(node.Tag, Topic2).IsDefault = False
            Me.UpdateNodeAppearance(node)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Opens the source editor on the Topic2 object currently held in the selected node's Tag.
    ''' </summary>
    Private Sub ButtonEditSrc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEditSrc.Click
        Try
            Dim topicSourceEditor As New TopicSourceEditor(Dte)
            topicSourceEditor.Topic = DirectCast(Me.TreeView1.SelectedNode.Tag, Topic2)
            topicSourceEditor.ShowDialog()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the comment editor for the selected topic. A reader supplies the topic's data, a
    ''' TopicCommentWriter receives the edits, and a repository is built over a one-item profile
    ''' list.
    ''' </summary>
    Private Sub ButtonEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEditor.Click
        Try
            Dim commentEditorDlg As New CommentEditorDlg(Dte)
            Dim list As New List(Of ProjectProfile)
            list.Add(_projectProfile)
            Dim textConverter As ITextConverter = New FileHost()
            Dim repository As New CommentRepository(Dte, list, _projectProfile.customTopics, _preferences, textConverter)
            ' The repository is created disabled here; it is still passed to the member reader and
            ' the reference dialog.
            repository.IsEnabled = False
            Dim topic As Topic2 = CType(Me.TreeView1.SelectedNode.Tag, Topic2)
            Dim memberInfoReader As New TopicMemberInfoReader(topic, _projectProfile, _preferences, repository)
            Dim settingsInfo As New Zalnolor.CommentEditor.SettingsInfo(String.Empty, _preferences.UserTags.GetNames(), _
                                                                        HelpSettings.HelpFileName, EditorBusyState.IsRegistered(), _
                                                                        _projectProfile.helpTitle, _projectProfile.pageFooterText, _
                                                                        _projectProfile.ResolvedExternalFilesFolder, DteProjectHelper.GetProjectPath(_projectProfile.Project), Dte, _
                                                                        _preferences.HighlightRegionBorderColor, _preferences.HighlightRegionNoneditableBgColor)
            ' Init receives every collaborator before the title, parent window and saved layout
            ' are applied and the editor is refreshed.
            commentEditorDlg.CommentEditorCtl.Init(New InterestLinks(Nothing), _
                                                     New ReferenceSelectDlg(Dte, Nothing, _projectProfile, repository), _
                                                     memberInfoReader, New TopicCommentWriter(topic, _projectProfile, _preferences), settingsInfo)
            commentEditorDlg.CommentEditorCtl.EditorTitle = "Comment Editor"
            commentEditorDlg.CommentEditorCtl.DteParentWindow = Me.Dte.MainWindow
            ' The saved dialog layout is applied before UpdateEditor and ShowDialog; the dialog is
            ' owned by the form that contains this control.
            Settings.ProfileSettings.LoadCommentEditorDlgLayout(Dte, commentEditorDlg)

            commentEditorDlg.CommentEditorCtl.UpdateEditor()
            commentEditorDlg.ShowDialog(Me.FindForm())
        Catch
        End Try
    End Sub

End Class
