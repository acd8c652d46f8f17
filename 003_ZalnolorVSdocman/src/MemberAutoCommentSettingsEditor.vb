' Edits a single CommentSettings2 object through three controls: a rule list box, an inherit check
' box and a common comments text box. The check box and text box write straight into Settings. The
' list box holds the working rule order, and each add, move or delete rebuilds Settings.Rules from
' its items. Assigning Settings or SettingsKind, or loading the control, refills every control
' through LoadRules. SettingsKind decides whether the inherit box shows and which rule type a new
' rule gets.
Imports System.ComponentModel

''' <summary>
''' Editor for member auto comment setings.
''' </summary>
''' <remarks>
''' The editor is used to set comment rule sequence for selected entity (classes, methods, etc.)
''' </remarks>
Friend Class MemberAutoCommentSettingsEditor
    Inherits System.Windows.Forms.UserControl

#Region "Windows Form Designer generated code"

    ''' <summary>
    ''' Initializes the component.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Kinds of code entity a rule set can target; the chosen kind drives check box visibility in
    ''' LoadRules and the rule class built in ButtonAddRule_Click.
    ''' </summary>
    Public Enum AutoCommentSettingsKind
        methods
        properties
        events
        fields
        constructors
        classes
        interfaces
        structures
        parameters
    End Enum

    Private m_SettingsKind As AutoCommentSettingsKind = AutoCommentSettingsKind.classes
    ''' <summary>
    ''' Starts as Nothing, so LoadRules throws until it is assigned; every caller of LoadRules
    ''' swallows that exception.
    ''' </summary>
    Private m_Settings As CommentSettings2

    Public Property SettingsKind() As AutoCommentSettingsKind
        Get
            Return m_SettingsKind
        End Get
        Set(ByVal Value As AutoCommentSettingsKind)
            m_SettingsKind = Value
            ' Reloading inside an empty Try lets SettingsKind be assigned before Settings without
            ' an error surfacing.
            Try
                LoadRules()
            Catch
            End Try
        End Set
    End Property

    Public Property Settings() As CommentSettings2
        Get
            Return m_Settings
        End Get
        Set(ByVal Value As CommentSettings2)
            m_Settings = Value
            Try
                LoadRules()
            Catch
            End Try
        End Set
    End Property

    Private Sub MemberAutoCommentSettingsEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadRules()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Loads the specified rules.
    ''' </summary>
    Private Sub LoadRules()

        ' Setting Checked raises CheckedChanged, which writes the same value back into
        ' Settings.TryInherit; the Text assignment at the end does the same for CommonComments.
        CheckBoxInherit.Checked = Settings.TryInherit

        ' Only methods, properties and constructors show the inherit option.
        Select Case SettingsKind
            Case AutoCommentSettingsKind.methods, AutoCommentSettingsKind.properties, AutoCommentSettingsKind.constructors
                CheckBoxInherit.Visible = True
            Case Else
                CheckBoxInherit.Visible = False
        End Select

        RulesListBox.Items.Clear()
        ' The list box items are the same CommentRule references held in Settings.Rules, and their
        ' display text comes from each item's ToString.
        For Each r As CommentRule In Settings.Rules
            RulesListBox.Items.Add(r)
        Next

        ' Selecting the first rule lets UpdateListButtons enable the buttons that apply to it.
        If RulesListBox.Items.Count > 0 Then
            RulesListBox.SelectedIndex = 0
        End If
        UpdateListButtons()

        TextBoxCommonComments.Text = Settings.CommonComments
    End Sub

    Private Sub CheckBoxInherit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxInherit.CheckedChanged
        Try
            ' Written through immediately, so this value needs no separate save step.
            Settings.TryInherit = CheckBoxInherit.Checked
        Catch
        End Try
    End Sub

    Private Sub TextBoxCommonComments_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxCommonComments.TextChanged
        Try
            Settings.CommonComments = TextBoxCommonComments.Text
        Catch
        End Try
    End Sub

    Private Sub CommentMacroSelector1_MacroSelected(ByVal macro As System.String) Handles CommentMacroSelector1.MacroSelected
        Try
            ' The macro replaces any highlighted text or is inserted at the caret, and focus
            ' returns to the box for further typing.
            TextBoxCommonComments.SelectedText = macro
            TextBoxCommonComments.Focus()
        Catch
        End Try
    End Sub

    Private Sub UpdateRuleList()

        ' Replaces the rule collection with a fresh one in list box order; after moving C up in
        ' [A, B, C], Settings.Rules becomes [A, C, B].
        Settings.Rules = New CommentRuleList
        For Each r As CommentRule In RulesListBox.Items
            Settings.Rules.Add(r)
        Next
    End Sub

    ''' <summary>
    ''' Everything is disabled first, then enabled by selection: edit for any rule, delete only for
    ''' unprotected rules, up unless first, down unless last. With three rules and index 2 selected,
    ''' edit and up are enabled and down is not.
    ''' </summary>
    Private Sub UpdateListButtons()
        ButtonEditRule.Enabled = False
        ButtonDeleteRule.Enabled = False
        ButtonMoveDown.Enabled = False
        ButtonMoveUp.Enabled = False
        If RulesListBox.SelectedIndex >= 0 Then
            ButtonEditRule.Enabled = True
            If Not DirectCast(RulesListBox.SelectedItem, CommentRule).IsProtected Then
                ButtonDeleteRule.Enabled = True
            End If
            If RulesListBox.SelectedIndex > 0 Then
                ButtonMoveUp.Enabled = True
            End If
            If RulesListBox.SelectedIndex < RulesListBox.Items.Count - 1 Then
                ButtonMoveDown.Enabled = True
            End If
        End If
    End Sub

    Private Sub RulesListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RulesListBox.SelectedIndexChanged
        Try
            UpdateListButtons()
        Catch
        End Try
    End Sub

    Private Sub ButtonMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMoveUp.Click
        Try
            Dim index As Integer = RulesListBox.SelectedIndex
            ' The rule is removed and reinserted one slot earlier, so index 2 moves to 1, and it
            ' stays selected.
            If index > 0 Then
                Dim item As Object = RulesListBox.Items.Item(index)
                RulesListBox.Items.RemoveAt(index)
                RulesListBox.Items.Insert(index - 1, item)
                RulesListBox.SelectedIndex = index - 1
                UpdateListButtons()
                UpdateRuleList()
            End If
        Catch
        End Try
    End Sub

    Private Sub ButtonMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMoveDown.Click
        Try
            Dim index As Integer = RulesListBox.SelectedIndex
            ' The upper bound keeps the last rule from moving past the end of the list.
            If index >= 0 AndAlso index < RulesListBox.Items.Count - 1 Then
                Dim item As Object = RulesListBox.Items.Item(index)
                RulesListBox.Items.RemoveAt(index)
                RulesListBox.Items.Insert(index + 1, item)
                RulesListBox.SelectedIndex = index + 1
                UpdateListButtons()
                UpdateRuleList()
            End If
        Catch
        End Try
    End Sub

    Private Sub ButtonAddRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddRule.Click
        Try
            Dim r As CommentRule
            ' Classes, interfaces and structures share one rule type.
            Select Case SettingsKind
                Case AutoCommentSettingsKind.methods
                    r = New MethodCommentTemplate
                Case AutoCommentSettingsKind.properties
                    r = New PropertyCommentTemplate
                Case AutoCommentSettingsKind.events
                    r = New EventCommentTemplate
                Case AutoCommentSettingsKind.fields
                    r = New FieldCommentTemplate
                Case AutoCommentSettingsKind.constructors
                    r = New ConstructorCodeMember
                Case AutoCommentSettingsKind.classes, AutoCommentSettingsKind.interfaces, AutoCommentSettingsKind.structures
                    r = New ClassCodeMember
                Case AutoCommentSettingsKind.parameters
                    r = New ParameterCommentTemplate
                Case Else
                    r = New CommentRule
            End Select
            ' The new rule goes above the current selection, or at the top when nothing is
            ' selected.
            Dim index As Integer = RulesListBox.SelectedIndex
            If index < 0 Then
                index = 0
            End If
            RulesListBox.Items.Insert(index, r)
            RulesListBox.SelectedIndex = index
            UpdateListButtons()
            UpdateRuleList()
            ' EditRule returns True when the dialog was cancelled, so a cancelled new rule is
            ' deleted again; it is still the selected item at that point.
            If EditRule() Then
                DeleteRule()
                UpdateListButtons()
                UpdateRuleList()
            End If
        Catch
        End Try
    End Sub

    Private Sub ButtonEditRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEditRule.Click
        Try
            EditRule()
        Catch
        End Try
    End Sub

    Private Function EditRule() As Boolean
        ' Defaults to True, so the result also reads as cancelled when nothing is selected or the
        ' dialog throws.
        Dim cancelled As Boolean = True
        Try
            Dim index As Integer = RulesListBox.SelectedIndex
            If index >= 0 Then
                Dim r As New CommentRuleEditor
                r.Rule = DirectCast(RulesListBox.SelectedItem, CommentRule)
                r.ShowDialog(Me.FindForm)
                ' Writing the item back into its own slot makes the list box redraw the edited
                ' rule's text.
                PutListValues(RulesListBox, RulesListBox.SelectedItem)
                RulesListBox.Focus()
                cancelled = r.Cancelled
                r.Dispose()
            End If
        Catch
        End Try

        Return cancelled
    End Function
    ''' <summary>
    ''' IndexOf finds the first matching item, and the selection is cleared before the replacement
    ''' and then restored. The Finally block keeps BeginUpdate paired with EndUpdate even if the
    ''' replacement throws.
    ''' </summary>
    Private Sub PutListValues(ByVal listBox As System.Windows.Forms.ListBox, ByVal value As Object)
        Dim index As Integer = listBox.Items.IndexOf(value)
        Dim oldSelectedIndex As Integer = listBox.SelectedIndex
        listBox.BeginUpdate()
        Try
            listBox.ClearSelected()
            listBox.Items(index) = value
            listBox.SelectedIndex = oldSelectedIndex
        Finally
            listBox.EndUpdate()
        End Try
    End Sub

    Private Sub ButtonDeleteRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDeleteRule.Click
        Try
            DeleteRule()
        Catch
        End Try
    End Sub

    Private Sub DeleteRule()
        Try
            Dim index As Integer = RulesListBox.SelectedIndex
            ' The protection check is repeated here because ButtonAddRule_Click calls this
            ' directly, not only through the delete button.
            If index >= 0 AndAlso Not DirectCast(RulesListBox.SelectedItem, CommentRule).IsProtected Then
                RulesListBox.Items.RemoveAt(index)
                UpdateListButtons()
                UpdateRuleList()
                ' Selects the item that moved into the removed slot, or the new last item.
                If index >= RulesListBox.Items.Count Then
                    ' Deleting index 2 of three rules leaves two, so the index drops to 1;
                    ' deleting the only rule gives -1, which leaves nothing selected.
                    index = RulesListBox.Items.Count - 1
                End If
                ' This selection change raises SelectedIndexChanged, which recomputes the buttons
                ' for the newly selected rule.
                RulesListBox.SelectedIndex = index
                RulesListBox.Focus()
            End If
        Catch
        End Try
    End Sub

End Class
