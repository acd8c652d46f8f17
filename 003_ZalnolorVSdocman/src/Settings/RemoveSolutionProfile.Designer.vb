Namespace Settings
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RemoveSolutionProfile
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
    Friend WithEvents RemoveBtn As System.Windows.Forms.Button
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
    Friend WithEvents ProfilesListBox As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RemoveBtn = New System.Windows.Forms.Button
        Me.CloseBtn = New System.Windows.Forms.Button
        Me.ProfilesListBox = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'RemoveBtn
        '
        Me.RemoveBtn.Location = New System.Drawing.Point(248, 24)
        Me.RemoveBtn.Name = "RemoveBtn"
        Me.RemoveBtn.Size = New System.Drawing.Size(80, 24)
        Me.RemoveBtn.TabIndex = 8
        Me.RemoveBtn.Text = "Remove"
        '
        'CloseBtn
        '
        Me.CloseBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseBtn.Location = New System.Drawing.Point(248, 220)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(80, 24)
        Me.CloseBtn.TabIndex = 9
        Me.CloseBtn.Text = "Close"
        '
        'ProfilesListBox
        '
        Me.ProfilesListBox.Location = New System.Drawing.Point(12, 24)
        Me.ProfilesListBox.Name = "ProfilesListBox"
        Me.ProfilesListBox.Size = New System.Drawing.Size(228, 186)
        Me.ProfilesListBox.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(240, 16)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Project Profile name:"
        '
        'RemoveSolutionProfile
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(336, 254)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.RemoveBtn, Me.CloseBtn, Me.ProfilesListBox, Me.Label1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RemoveSolutionProfile"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Remove Solution Profile"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
