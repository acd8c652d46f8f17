<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class CommentRuleEditor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelNameCond As System.Windows.Forms.Label
    Friend WithEvents TextBoxNameCond As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxTypeCond As System.Windows.Forms.TextBox
    Friend WithEvents LabelTypeCond As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CommentMacroSelector1 As Zalnolor.VSdocman.CommentMacroSelector
    Friend WithEvents TextBoxTemplate As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.NameTextBox = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ButtonTest2 = New System.Windows.Forms.Button
        Me.ButtonTest1 = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBoxTypeCond = New System.Windows.Forms.TextBox
        Me.LabelTypeCond = New System.Windows.Forms.Label
        Me.TextBoxNameCond = New System.Windows.Forms.TextBox
        Me.LabelNameCond = New System.Windows.Forms.Label
        Me.CommentMacroSelector1 = New Zalnolor.VSdocman.CommentMacroSelector
        Me.TextBoxTemplate = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(248, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Rule name:"
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(8, 24)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(504, 20)
        Me.NameTextBox.TabIndex = 1
        Me.NameTextBox.Text = ""
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.ButtonTest2, Me.ButtonTest1, Me.Label2, Me.TextBoxTypeCond, Me.LabelTypeCond, Me.TextBoxNameCond, Me.LabelNameCond})
        Me.GroupBox1.Location = New System.Drawing.Point(8, 56)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(504, 128)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Conditions"
        '
        'ButtonTest2
        '
        Me.ButtonTest2.Location = New System.Drawing.Point(448, 54)
        Me.ButtonTest2.Name = "ButtonTest2"
        Me.ButtonTest2.Size = New System.Drawing.Size(48, 24)
        Me.ButtonTest2.TabIndex = 10
        Me.ButtonTest2.Text = "Test"
        '
        'ButtonTest1
        '
        Me.ButtonTest1.Location = New System.Drawing.Point(448, 20)
        Me.ButtonTest1.Name = "ButtonTest1"
        Me.ButtonTest1.Size = New System.Drawing.Size(48, 24)
        Me.ButtonTest1.TabIndex = 9
        Me.ButtonTest1.Text = "Test"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(480, 32)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Use regular expressions in these fields. Leave blank for any value."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxTypeCond
        '
        Me.TextBoxTypeCond.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxTypeCond.Location = New System.Drawing.Point(224, 56)
        Me.TextBoxTypeCond.Name = "TextBoxTypeCond"
        Me.TextBoxTypeCond.Size = New System.Drawing.Size(224, 20)
        Me.TextBoxTypeCond.TabIndex = 3
        Me.TextBoxTypeCond.Text = ""
        '
        'LabelTypeCond
        '
        Me.LabelTypeCond.AutoSize = True
        Me.LabelTypeCond.Location = New System.Drawing.Point(8, 56)
        Me.LabelTypeCond.Name = "LabelTypeCond"
        Me.LabelTypeCond.Size = New System.Drawing.Size(94, 13)
        Me.LabelTypeCond.TabIndex = 2
        Me.LabelTypeCond.Text = "Type must match:"
        '
        'TextBoxNameCond
        '
        Me.TextBoxNameCond.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxNameCond.Location = New System.Drawing.Point(224, 22)
        Me.TextBoxNameCond.Name = "TextBoxNameCond"
        Me.TextBoxNameCond.Size = New System.Drawing.Size(224, 20)
        Me.TextBoxNameCond.TabIndex = 1
        Me.TextBoxNameCond.Text = ""
        '
        'LabelNameCond
        '
        Me.LabelNameCond.AutoSize = True
        Me.LabelNameCond.Location = New System.Drawing.Point(8, 24)
        Me.LabelNameCond.Name = "LabelNameCond"
        Me.LabelNameCond.Size = New System.Drawing.Size(99, 13)
        Me.LabelNameCond.TabIndex = 0
        Me.LabelNameCond.Text = "Name must match:"
        '
        'CommentMacroSelector1
        '
        Me.CommentMacroSelector1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CommentMacroSelector1.Location = New System.Drawing.Point(8, 392)
        Me.CommentMacroSelector1.Name = "CommentMacroSelector1"
        Me.CommentMacroSelector1.Size = New System.Drawing.Size(104, 24)
        Me.CommentMacroSelector1.TabIndex = 7
        '
        'TextBoxTemplate
        '
        Me.TextBoxTemplate.AcceptsReturn = True
        Me.TextBoxTemplate.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxTemplate.Location = New System.Drawing.Point(8, 208)
        Me.TextBoxTemplate.Multiline = True
        Me.TextBoxTemplate.Name = "TextBoxTemplate"
        Me.TextBoxTemplate.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBoxTemplate.Size = New System.Drawing.Size(504, 184)
        Me.TextBoxTemplate.TabIndex = 6
        Me.TextBoxTemplate.Text = ""
        Me.TextBoxTemplate.WordWrap = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 192)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(336, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "XML Comment:"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(432, 416)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(80, 24)
        Me.ButtonCancel.TabIndex = 8
        Me.ButtonCancel.Text = "Cancel"
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.Location = New System.Drawing.Point(344, 416)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(80, 24)
        Me.ButtonOK.TabIndex = 9
        Me.ButtonOK.Text = "OK"
        '
        'CommentRuleEditor
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(520, 454)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ButtonOK, Me.ButtonCancel, Me.CommentMacroSelector1, Me.TextBoxTemplate, Me.Label3, Me.GroupBox1, Me.NameTextBox, Me.Label1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "CommentRuleEditor"
        Me.ShowInTaskbar = False
        Me.Text = "Edit Comment Rule"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonTest1 As System.Windows.Forms.Button
    Friend WithEvents ButtonTest2 As System.Windows.Forms.Button
End Class
