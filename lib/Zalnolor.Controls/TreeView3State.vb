''' <summary>
''' A tree view with three-state check boxes. Checking or unchecking a node does the same to its
''' enabled subnodes, and a parent node shows checked when all its children are checked, unchecked
''' when none is, and indeterminate otherwise. An indeterminate node's Checked is False. A disabled
''' node keeps its state: the user can't change it and its parent doesn't pass its own state down
''' to it.
''' </summary>
''' <remarks>
''' The check boxes are state images, so the nodes' ImageIndex stays free for the owner's icons.
''' AfterCheck is raised for every node whose Checked changes, the propagated ones included.
''' </remarks>
Public Class TreeView3State
    Inherits TreeView

    ' State image indexes of the check boxes.
    Private Const StateUnchecked As Integer = 0
    Private Const StateChecked As Integer = 1
    Private Const StateIndeterminate As Integer = 2

    Private Const WM_PAINT As Integer = &HF

    Private ReadOnly _disabledNodes As New HashSet(Of TreeNode)
    Private _isPropagating As Boolean

    ''' <summary>
    ''' Sorts folder nodes (nodes with subnodes) before the other nodes, each group by its text.
    ''' </summary>
    Public Shared ReadOnly Property FoldersFirstNodeSorter As IComparer = New FoldersFirstComparer()

    ''' <summary>
    ''' Whether the nodes show three-state check boxes. The base tree's own two-state boxes stay
    ''' off.
    ''' </summary>
    Public Shadows Property CheckBoxes() As Boolean
        Get
            Return StateImageList IsNot Nothing
        End Get
        Set(ByVal value As Boolean)
            If value Then
                StateImageList = CreateCheckBoxImages()
            Else
                StateImageList = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Enables or disables a node: a disabled node is grayed and its check state is left alone.
    ''' </summary>
    Public Sub SetNodeEnabled(ByVal node As TreeNode, ByVal enabled As Boolean)
        If enabled Then
            _disabledNodes.Remove(node)
            node.ForeColor = Color.Empty
        Else
            _disabledNodes.Add(node)
            node.ForeColor = SystemColors.GrayText
        End If
    End Sub

    Protected Overrides Sub OnAfterCheck(ByVal e As TreeViewEventArgs)
        e.Node.StateImageIndex = If(e.Node.Checked, StateChecked, StateUnchecked)
        MyBase.OnAfterCheck(e)

        ' Nodes changed below raise AfterCheck too, but only the first change propagates.
        If _isPropagating Then Return
        _isPropagating = True
        Try
            CheckSubnodes(e.Node)
            Dim parent As TreeNode = e.Node.Parent
            Do While parent IsNot Nothing
                UpdateFromSubnodes(parent)
                parent = parent.Parent
            Loop
        Finally
            _isPropagating = False
        End Try
    End Sub

    Protected Overrides Sub OnNodeMouseClick(ByVal e As TreeNodeMouseClickEventArgs)
        MyBase.OnNodeMouseClick(e)
        If e.Button = MouseButtons.Left AndAlso HitTest(e.Location).Location = TreeViewHitTestLocations.StateImage Then
            ToggleNode(e.Node)
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        If e.KeyCode = Keys.Space AndAlso SelectedNode IsNot Nothing Then ToggleNode(SelectedNode)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = WM_PAINT AndAlso CheckBoxes Then ShowCheckBoxes(Nodes)
        MyBase.WndProc(m)
    End Sub

    Private Sub ToggleNode(ByVal node As TreeNode)
        If CheckBoxes AndAlso Not _disabledNodes.Contains(node) Then node.Checked = Not node.Checked
    End Sub

    ''' <summary>
    ''' Gives the node's enabled subnodes, at every level, the node's check state. A node left with
    ''' differing subnodes (a disabled one among them) turns indeterminate.
    ''' </summary>
    Private Sub CheckSubnodes(ByVal node As TreeNode)
        For Each child As TreeNode In node.Nodes
            If Not _disabledNodes.Contains(child) Then
                If child.Checked <> node.Checked Then child.Checked = node.Checked
                CheckSubnodes(child)
            End If
        Next
        If node.Nodes.Count > 0 Then UpdateFromSubnodes(node)
    End Sub

    ''' <summary>
    ''' Sets a node checked, unchecked or indeterminate from the states of its subnodes.
    ''' </summary>
    Private Sub UpdateFromSubnodes(ByVal node As TreeNode)
        Dim checkedCount As Integer = 0
        Dim anyIndeterminate As Boolean = False
        For Each child As TreeNode In node.Nodes
            If child.Checked Then checkedCount += 1
            If child.StateImageIndex = StateIndeterminate Then anyIndeterminate = True
        Next

        Dim state As Integer = StateIndeterminate
        If checkedCount = node.Nodes.Count Then
            state = StateChecked
        ElseIf checkedCount = 0 AndAlso Not anyIndeterminate Then
            state = StateUnchecked
        End If

        If node.Checked <> (state = StateChecked) Then node.Checked = (state = StateChecked)
        node.StateImageIndex = state
    End Sub

    ''' <summary>
    ''' Gives each shown node that has no check box yet the box of its state.
    ''' </summary>
    Private Sub ShowCheckBoxes(ByVal nodes As TreeNodeCollection)
        For Each node As TreeNode In nodes
            If node.StateImageIndex < 0 Then node.StateImageIndex = If(node.Checked, StateChecked, StateUnchecked)
            If node.IsExpanded Then ShowCheckBoxes(node.Nodes)
        Next
    End Sub

    Private Shared Function CreateCheckBoxImages() As ImageList
        Dim images As New ImageList()
        images.ImageSize = New Size(16, 16)
        For Each state As Integer In New Integer() {StateUnchecked, StateChecked, StateIndeterminate}
            Dim image As New Bitmap(16, 16)
            Using g As Graphics = Graphics.FromImage(image)
                Dim box As New Rectangle(1, 1, 13, 13)
                Select Case state
                    Case StateUnchecked
                        ControlPaint.DrawCheckBox(g, box, ButtonState.Flat)
                    Case StateChecked
                        ControlPaint.DrawCheckBox(g, box, ButtonState.Flat Or ButtonState.Checked)
                    Case Else
                        ControlPaint.DrawMixedCheckBox(g, box, ButtonState.Flat Or ButtonState.Checked)
                End Select
            End Using
            images.Images.Add(image)
        Next
        Return images
    End Function

    ''' <summary>
    ''' Orders folder nodes before the other nodes, then by text, ignoring case.
    ''' </summary>
    Private Class FoldersFirstComparer
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim xNode As TreeNode = DirectCast(x, TreeNode)
            Dim yNode As TreeNode = DirectCast(y, TreeNode)
            Dim xIsFolder As Boolean = xNode.Nodes.Count > 0
            If xIsFolder <> (yNode.Nodes.Count > 0) Then Return If(xIsFolder, -1, 1)
            Return String.Compare(xNode.Text, yNode.Text, StringComparison.CurrentCultureIgnoreCase)
        End Function
    End Class

End Class
