<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegexFilterEditor
	Inherits Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents TextBoxRegex As System.Windows.Forms.TextBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents TextBoxName As System.Windows.Forms.TextBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents RadioButtonInclude As System.Windows.Forms.RadioButton
	Friend WithEvents RadioButtonExclude As System.Windows.Forms.RadioButton
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents RadioButtonDeclaration As System.Windows.Forms.RadioButton
	Friend WithEvents RadioButtonName As System.Windows.Forms.RadioButton
	Friend WithEvents ButtonTest As System.Windows.Forms.Button
	Friend WithEvents ButtonCancel As System.Windows.Forms.Button
	Friend WithEvents ButtonOK As System.Windows.Forms.Button
	Friend WithEvents RadioButtonComments As System.Windows.Forms.RadioButton

	'Required by the Windows Form Designer
	Private components As Global.System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.TextBoxRegex = New System.Windows.Forms.TextBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.TextBoxName = New System.Windows.Forms.TextBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.RadioButtonExclude = New System.Windows.Forms.RadioButton()
		Me.RadioButtonInclude = New System.Windows.Forms.RadioButton()
		Me.GroupBox2 = New System.Windows.Forms.GroupBox()
		Me.RadioButtonDeclaration = New System.Windows.Forms.RadioButton()
		Me.RadioButtonName = New System.Windows.Forms.RadioButton()
		Me.ButtonTest = New System.Windows.Forms.Button()
		Me.ButtonCancel = New System.Windows.Forms.Button()
		Me.ButtonOK = New System.Windows.Forms.Button()
		Me.RadioButtonComments = New System.Windows.Forms.RadioButton()
		Me.GroupBox1.SuspendLayout
		Me.GroupBox2.SuspendLayout
		Me.SuspendLayout
		'
		'TextBoxRegex
		'
		Me.TextBoxRegex.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
		Me.TextBoxRegex.Location = New System.Drawing.Point(8, 202)
		Me.TextBoxRegex.Name = "TextBoxRegex"
		Me.TextBoxRegex.Size = New System.Drawing.Size(440, 20)
		Me.TextBoxRegex.TabIndex = 3
		Me.TextBoxRegex.Text = ""
		'
		'Label1
		'
		Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
		Me.Label1.Location = New System.Drawing.Point(8, 186)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(264, 16)
		Me.Label1.TabIndex = 2
		Me.Label1.Text = "Regular expression:"
		'
		'TextBoxName
		'
		Me.TextBoxName.Location = New System.Drawing.Point(8, 32)
		Me.TextBoxName.Name = "TextBoxName"
		Me.TextBoxName.Size = New System.Drawing.Size(496, 20)
		Me.TextBoxName.TabIndex = 5
		Me.TextBoxName.Text = ""
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(8, 16)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(264, 16)
		Me.Label2.TabIndex = 4
		Me.Label2.Text = "Filter name (optional):"
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.RadioButtonExclude, Me.RadioButtonInclude})
		Me.GroupBox1.Location = New System.Drawing.Point(8, 64)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(112, 72)
		Me.GroupBox1.TabIndex = 6
		Me.GroupBox1.TabStop = false
		Me.GroupBox1.Text = "Filter type"
		'
		'RadioButtonExclude
		'
		Me.RadioButtonExclude.Location = New System.Drawing.Point(16, 48)
		Me.RadioButtonExclude.Name = "RadioButtonExclude"
		Me.RadioButtonExclude.Size = New System.Drawing.Size(88, 16)
		Me.RadioButtonExclude.TabIndex = 1
		Me.RadioButtonExclude.Text = "Exclude"
		'
		'RadioButtonInclude
		'
		Me.RadioButtonInclude.Location = New System.Drawing.Point(16, 24)
		Me.RadioButtonInclude.Name = "RadioButtonInclude"
		Me.RadioButtonInclude.Size = New System.Drawing.Size(88, 16)
		Me.RadioButtonInclude.TabIndex = 0
		Me.RadioButtonInclude.Text = "Include"
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.RadioButtonComments, Me.RadioButtonDeclaration, Me.RadioButtonName})
		Me.GroupBox2.Location = New System.Drawing.Point(136, 64)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(368, 96)
		Me.GroupBox2.TabIndex = 7
		Me.GroupBox2.TabStop = false
		Me.GroupBox2.Text = "Filter applies to"
		'
		'RadioButtonDeclaration
		'
		Me.RadioButtonDeclaration.Location = New System.Drawing.Point(16, 48)
		Me.RadioButtonDeclaration.Name = "RadioButtonDeclaration"
		Me.RadioButtonDeclaration.Size = New System.Drawing.Size(344, 16)
		Me.RadioButtonDeclaration.TabIndex = 1
		Me.RadioButtonDeclaration.Text = "Member complete signature including attributes"
		'
		'RadioButtonName
		'
		Me.RadioButtonName.Location = New System.Drawing.Point(16, 24)
		Me.RadioButtonName.Name = "RadioButtonName"
		Me.RadioButtonName.Size = New System.Drawing.Size(344, 16)
		Me.RadioButtonName.TabIndex = 0
		Me.RadioButtonName.Text = "Member full name"
		'
		'ButtonTest
		'
		Me.ButtonTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
		Me.ButtonTest.Location = New System.Drawing.Point(448, 202)
		Me.ButtonTest.Name = "ButtonTest"
		Me.ButtonTest.Size = New System.Drawing.Size(56, 24)
		Me.ButtonTest.TabIndex = 8
		Me.ButtonTest.Text = "Test"
		'
		'ButtonCancel
		'
		Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
		Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.ButtonCancel.Location = New System.Drawing.Point(424, 250)
		Me.ButtonCancel.Name = "ButtonCancel"
		Me.ButtonCancel.Size = New System.Drawing.Size(80, 24)
		Me.ButtonCancel.TabIndex = 9
		Me.ButtonCancel.Text = "Cancel"
		'
		'ButtonOK
		'
		Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
		Me.ButtonOK.Location = New System.Drawing.Point(328, 250)
		Me.ButtonOK.Name = "ButtonOK"
		Me.ButtonOK.Size = New System.Drawing.Size(80, 24)
		Me.ButtonOK.TabIndex = 10
		Me.ButtonOK.Text = "OK"
		'
		'RadioButtonComments
		'
		Me.RadioButtonComments.Location = New System.Drawing.Point(16, 72)
		Me.RadioButtonComments.Name = "RadioButtonComments"
		Me.RadioButtonComments.Size = New System.Drawing.Size(344, 16)
		Me.RadioButtonComments.TabIndex = 2
		Me.RadioButtonComments.Text = "Member complete signature with attributes and XML comments"
		'
		'RegexFilterEditor
		'
		Me.AcceptButton = Me.ButtonOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.ButtonCancel
		Me.ClientSize = New System.Drawing.Size(512, 288)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ButtonOK, Me.ButtonCancel, Me.ButtonTest, Me.GroupBox2, Me.GroupBox1, Me.TextBoxName, Me.Label2, Me.TextBoxRegex, Me.Label1})
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = false
		Me.MinimizeBox = false
		Me.Name = "RegexFilterEditor"
		Me.ShowInTaskbar = false
		Me.Text = "Regex Filter Editor"
		Me.GroupBox1.ResumeLayout(false)
		Me.GroupBox2.ResumeLayout(false)
		Me.ResumeLayout(false)

	End Sub

End Class
