<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MemberAutoCommentSettingsEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents CheckBoxInherit As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RulesListBox As System.Windows.Forms.ListBox
    Friend WithEvents ButtonAddRule As System.Windows.Forms.Button
    Friend WithEvents ButtonDeleteRule As System.Windows.Forms.Button
    Friend WithEvents ButtonEditRule As System.Windows.Forms.Button
    Friend WithEvents ButtonMoveUp As System.Windows.Forms.Button
    Friend WithEvents ButtonMoveDown As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxCommonComments As System.Windows.Forms.TextBox
    Friend WithEvents CommentMacroSelector1 As CommentMacroSelector

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CheckBoxInherit = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ButtonMoveDown = New System.Windows.Forms.Button
        Me.ButtonMoveUp = New System.Windows.Forms.Button
        Me.ButtonEditRule = New System.Windows.Forms.Button
        Me.ButtonDeleteRule = New System.Windows.Forms.Button
        Me.ButtonAddRule = New System.Windows.Forms.Button
        Me.RulesListBox = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBoxCommonComments = New System.Windows.Forms.TextBox
        Me.CommentMacroSelector1 = New CommentMacroSelector
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBoxInherit
        '
        Me.CheckBoxInherit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxInherit.Location = New System.Drawing.Point(8, 8)
        Me.CheckBoxInherit.Name = "CheckBoxInherit"
        Me.CheckBoxInherit.Size = New System.Drawing.Size(336, 16)
        Me.CheckBoxInherit.TabIndex = 0
        Me.CheckBoxInherit.Text = "Try to inherit from overridden member"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.ButtonMoveDown, Me.ButtonMoveUp, Me.ButtonEditRule, Me.ButtonDeleteRule, Me.ButtonAddRule, Me.RulesListBox})
        Me.GroupBox1.Location = New System.Drawing.Point(8, 32)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(336, 136)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Rules"
        '
        'ButtonMoveDown
        '
        Me.ButtonMoveDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonMoveDown.Location = New System.Drawing.Point(104, 104)
        Me.ButtonMoveDown.Name = "ButtonMoveDown"
        Me.ButtonMoveDown.Size = New System.Drawing.Size(88, 22)
        Me.ButtonMoveDown.TabIndex = 5
        Me.ButtonMoveDown.Text = "Move Down"
        '
        'ButtonMoveUp
        '
        Me.ButtonMoveUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonMoveUp.Location = New System.Drawing.Point(8, 104)
        Me.ButtonMoveUp.Name = "ButtonMoveUp"
        Me.ButtonMoveUp.Size = New System.Drawing.Size(88, 22)
        Me.ButtonMoveUp.TabIndex = 4
        Me.ButtonMoveUp.Text = "Move Up"
        '
        'ButtonEditRule
        '
        Me.ButtonEditRule.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonEditRule.Location = New System.Drawing.Point(240, 72)
        Me.ButtonEditRule.Name = "ButtonEditRule"
        Me.ButtonEditRule.Size = New System.Drawing.Size(88, 22)
        Me.ButtonEditRule.TabIndex = 3
        Me.ButtonEditRule.Text = "Edit..."
        '
        'ButtonDeleteRule
        '
        Me.ButtonDeleteRule.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonDeleteRule.Location = New System.Drawing.Point(240, 44)
        Me.ButtonDeleteRule.Name = "ButtonDeleteRule"
        Me.ButtonDeleteRule.Size = New System.Drawing.Size(88, 22)
        Me.ButtonDeleteRule.TabIndex = 2
        Me.ButtonDeleteRule.Text = "Delete"
        '
        'ButtonAddRule
        '
        Me.ButtonAddRule.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonAddRule.Location = New System.Drawing.Point(240, 16)
        Me.ButtonAddRule.Name = "ButtonAddRule"
        Me.ButtonAddRule.Size = New System.Drawing.Size(88, 22)
        Me.ButtonAddRule.TabIndex = 1
        Me.ButtonAddRule.Text = "Add..."
        '
        'RulesListBox
        '
        Me.RulesListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RulesListBox.DisplayMember = "Name"
        Me.RulesListBox.IntegralHeight = False
        Me.RulesListBox.Location = New System.Drawing.Point(8, 16)
        Me.RulesListBox.Name = "RulesListBox"
        Me.RulesListBox.Size = New System.Drawing.Size(224, 80)
        Me.RulesListBox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 184)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(336, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Additional Common Comments:"
        '
        'TextBoxCommonComments
        '
        Me.TextBoxCommonComments.AcceptsReturn = True
        Me.TextBoxCommonComments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxCommonComments.Location = New System.Drawing.Point(8, 200)
        Me.TextBoxCommonComments.Multiline = True
        Me.TextBoxCommonComments.Name = "TextBoxCommonComments"
        Me.TextBoxCommonComments.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBoxCommonComments.Size = New System.Drawing.Size(336, 128)
        Me.TextBoxCommonComments.TabIndex = 3
        Me.TextBoxCommonComments.Text = ""
        Me.TextBoxCommonComments.WordWrap = False
        '
        'CommentMacroSelector1
        '
        Me.CommentMacroSelector1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CommentMacroSelector1.Location = New System.Drawing.Point(8, 328)
        Me.CommentMacroSelector1.Name = "CommentMacroSelector1"
        Me.CommentMacroSelector1.Size = New System.Drawing.Size(104, 24)
        Me.CommentMacroSelector1.TabIndex = 4
        '
        'MemberAutoCommentSettingsEditor
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.CommentMacroSelector1, Me.TextBoxCommonComments, Me.Label1, Me.GroupBox1, Me.CheckBoxInherit})
        Me.Name = "MemberAutoCommentSettingsEditor"
        Me.Size = New System.Drawing.Size(352, 352)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
