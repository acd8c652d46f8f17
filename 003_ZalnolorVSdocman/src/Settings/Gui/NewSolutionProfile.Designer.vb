Namespace Settings.Gui
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewSolutionProfile
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CopyFromComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ProfileTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OkBtn As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents CreateProjProfileCheckBox As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.CreateProjProfileCheckBox = New System.Windows.Forms.CheckBox
        Me.CopyFromComboBox = New System.Windows.Forms.ComboBox
        Me.ProfileTextBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.OkBtn = New System.Windows.Forms.Button
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(284, 128)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(8, 12)
        Me.Label3.TabIndex = 17
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(12, 128)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(280, 4)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(272, 16)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Copy Settings From"
        '
        'CreateProjProfileCheckBox
        '
        Me.CreateProjProfileCheckBox.Checked = True
        Me.CreateProjProfileCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CreateProjProfileCheckBox.Location = New System.Drawing.Point(12, 100)
        Me.CreateProjProfileCheckBox.Name = "CreateProjProfileCheckBox"
        Me.CreateProjProfileCheckBox.Size = New System.Drawing.Size(272, 16)
        Me.CreateProjProfileCheckBox.TabIndex = 12
        Me.CreateProjProfileCheckBox.Text = "Also create new project profile(s)"
        '
        'CopyFromComboBox
        '
        Me.CopyFromComboBox.Location = New System.Drawing.Point(12, 68)
        Me.CopyFromComboBox.Name = "CopyFromComboBox"
        Me.CopyFromComboBox.Size = New System.Drawing.Size(272, 21)
        Me.CopyFromComboBox.TabIndex = 10
        '
        'ProfileTextBox
        '
        Me.ProfileTextBox.Location = New System.Drawing.Point(12, 24)
        Me.ProfileTextBox.Name = "ProfileTextBox"
        Me.ProfileTextBox.Size = New System.Drawing.Size(272, 20)
        Me.ProfileTextBox.TabIndex = 9
        Me.ProfileTextBox.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(272, 16)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Solution Profile Name:"
        '
        'OkBtn
        '
        Me.OkBtn.Location = New System.Drawing.Point(136, 140)
        Me.OkBtn.Name = "OkBtn"
        Me.OkBtn.Size = New System.Drawing.Size(68, 24)
        Me.OkBtn.TabIndex = 13
        Me.OkBtn.Text = "OK"
        '
        'CancelBtn
        '
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(216, 140)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(68, 24)
        Me.CancelBtn.TabIndex = 14
        Me.CancelBtn.Text = "Cancel"
        '
        'NewSolutionProfile
        '
        Me.AcceptButton = Me.OkBtn
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(290, 168)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label3, Me.GroupBox1, Me.Label2, Me.CreateProjProfileCheckBox, Me.CopyFromComboBox, Me.ProfileTextBox, Me.Label1, Me.OkBtn, Me.CancelBtn})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewSolutionProfile"
        Me.ShowInTaskbar = False
        Me.Text = "New Solution Profile"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
