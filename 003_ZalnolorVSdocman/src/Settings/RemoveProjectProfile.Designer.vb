Namespace Settings
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RemoveProjectProfile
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
    Friend WithEvents ProfilesListBox As System.Windows.Forms.ListBox
    Friend WithEvents RemoveBtn As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.ProfilesListBox = New System.Windows.Forms.ListBox
        Me.CloseBtn = New System.Windows.Forms.Button
        Me.RemoveBtn = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(240, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Project Profile name:"
        '
        'ProfilesListBox
        '
        Me.ProfilesListBox.Location = New System.Drawing.Point(12, 24)
        Me.ProfilesListBox.Name = "ProfilesListBox"
        Me.ProfilesListBox.Size = New System.Drawing.Size(228, 186)
        Me.ProfilesListBox.TabIndex = 1
        '
        'CloseBtn
        '
        Me.CloseBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseBtn.Location = New System.Drawing.Point(248, 220)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(80, 24)
        Me.CloseBtn.TabIndex = 5
        Me.CloseBtn.Text = "Close"
        '
        'RemoveBtn
        '
        Me.RemoveBtn.Location = New System.Drawing.Point(248, 24)
        Me.RemoveBtn.Name = "RemoveBtn"
        Me.RemoveBtn.Size = New System.Drawing.Size(80, 24)
        Me.RemoveBtn.TabIndex = 3
        Me.RemoveBtn.Text = "Remove"
        '
        'RemoveProjectProfile
        '
        Me.AcceptButton = Me.CloseBtn
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.CloseBtn
        Me.ClientSize = New System.Drawing.Size(336, 254)
        Me.Controls.Add(Me.RemoveBtn)
        Me.Controls.Add(Me.CloseBtn)
        Me.Controls.Add(Me.ProfilesListBox)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RemoveProjectProfile"
        Me.ShowInTaskbar = False
        Me.Text = "Remove Project Profiles"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
