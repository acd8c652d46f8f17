<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegexTester
#Region " Windows Form Designer generated code "

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxRegex As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxInput As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents ButtonApply As System.Windows.Forms.Button
    Friend WithEvents LabelResult As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBoxRegex = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBoxInput = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.LabelResult = New System.Windows.Forms.Label
        Me.ButtonClose = New System.Windows.Forms.Button
        Me.ButtonApply = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(264, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Regular expression:"
        '
        'TextBoxRegex
        '
        Me.TextBoxRegex.Location = New System.Drawing.Point(8, 24)
        Me.TextBoxRegex.Name = "TextBoxRegex"
        Me.TextBoxRegex.Size = New System.Drawing.Size(576, 20)
        Me.TextBoxRegex.TabIndex = 1
        Me.TextBoxRegex.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(264, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Test input:"
        '
        'TextBoxInput
        '
        Me.TextBoxInput.Location = New System.Drawing.Point(8, 80)
        Me.TextBoxInput.Multiline = True
        Me.TextBoxInput.Name = "TextBoxInput"
        Me.TextBoxInput.Size = New System.Drawing.Size(576, 80)
        Me.TextBoxInput.TabIndex = 3
        Me.TextBoxInput.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 184)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Result:"
        '
        'LabelResult
        '
        Me.LabelResult.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.LabelResult.ForeColor = System.Drawing.Color.Green
        Me.LabelResult.Location = New System.Drawing.Point(56, 184)
        Me.LabelResult.Name = "LabelResult"
        Me.LabelResult.Size = New System.Drawing.Size(112, 16)
        Me.LabelResult.TabIndex = 5
        Me.LabelResult.Text = "MATCH"
        '
        'ButtonClose
        '
        Me.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonClose.Location = New System.Drawing.Point(472, 216)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(112, 24)
        Me.ButtonClose.TabIndex = 6
        Me.ButtonClose.Text = "Close"
        '
        'ButtonApply
        '
        Me.ButtonApply.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonApply.Location = New System.Drawing.Point(240, 216)
        Me.ButtonApply.Name = "ButtonApply"
        Me.ButtonApply.Size = New System.Drawing.Size(216, 24)
        Me.ButtonApply.TabIndex = 7
        Me.ButtonApply.Text = "Close and apply modified regex"
        '
        'RegexTester
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.ButtonClose
        Me.ClientSize = New System.Drawing.Size(592, 254)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ButtonApply, Me.ButtonClose, Me.LabelResult, Me.Label3, Me.TextBoxInput, Me.Label2, Me.TextBoxRegex, Me.Label1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RegexTester"
        Me.ShowInTaskbar = False
        Me.Text = "Test Regular Expression"
        Me.ResumeLayout(False)

    End Sub 'InitializeComponent

#End Region
End Class 'RegexTester
