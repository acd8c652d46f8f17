Namespace Settings.Gui
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewProjectProfile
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

    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents OkBtn As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ProfileTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CopyFromComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CreateSolProfileCheckBox As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.OkBtn = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.ProfileTextBox = New System.Windows.Forms.TextBox
        Me.CopyFromComboBox = New System.Windows.Forms.ComboBox
        Me.CreateSolProfileCheckBox = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'CancelBtn
        '
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(216, 140)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(68, 24)
        Me.CancelBtn.TabIndex = 5
        Me.CancelBtn.Text = "Cancel"
        '
        'OkBtn
        '
        Me.OkBtn.Location = New System.Drawing.Point(136, 140)
        Me.OkBtn.Name = "OkBtn"
        Me.OkBtn.Size = New System.Drawing.Size(68, 24)
        Me.OkBtn.TabIndex = 4
        Me.OkBtn.Text = "OK"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(272, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Project Profile Name:"
        '
        'ProfileTextBox
        '
        Me.ProfileTextBox.Location = New System.Drawing.Point(12, 24)
        Me.ProfileTextBox.Name = "ProfileTextBox"
        Me.ProfileTextBox.Size = New System.Drawing.Size(272, 20)
        Me.ProfileTextBox.TabIndex = 1
        Me.ProfileTextBox.Text = ""
        '
        'CopyFromComboBox
        '
        Me.CopyFromComboBox.Location = New System.Drawing.Point(12, 68)
        Me.CopyFromComboBox.Name = "CopyFromComboBox"
        Me.CopyFromComboBox.Size = New System.Drawing.Size(272, 21)
        Me.CopyFromComboBox.TabIndex = 2
        '
        'CreateSolProfileCheckBox
        '
        Me.CreateSolProfileCheckBox.Checked = True
        Me.CreateSolProfileCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CreateSolProfileCheckBox.Location = New System.Drawing.Point(12, 100)
        Me.CreateSolProfileCheckBox.Name = "CreateSolProfileCheckBox"
        Me.CreateSolProfileCheckBox.Size = New System.Drawing.Size(272, 16)
        Me.CreateSolProfileCheckBox.TabIndex = 3
        Me.CreateSolProfileCheckBox.Text = "Also create new solution profile"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(272, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Copy Settings From"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(12, 128)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(280, 4)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(284, 128)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(8, 12)
        Me.Label3.TabIndex = 8
        '
        'NewProjectProfile
        '
        Me.AcceptButton = Me.OkBtn
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(292, 170)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CreateSolProfileCheckBox)
        Me.Controls.Add(Me.CopyFromComboBox)
        Me.Controls.Add(Me.ProfileTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.OkBtn)
        Me.Controls.Add(Me.CancelBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewProjectProfile"
        Me.ShowInTaskbar = False
        Me.Text = "New Project Profile"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
