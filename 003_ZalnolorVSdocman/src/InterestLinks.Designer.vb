<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InterestLinks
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
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents List1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents CancelButtn As System.Windows.Forms.Button
    Friend WithEvents HintToolTip As System.Windows.Forms.ToolTip

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.OkButton = New System.Windows.Forms.Button
        Me.CancelButtn = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.List1 = New System.Windows.Forms.CheckedListBox
        Me.HintToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(160, 264)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(80, 28)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "Add selected"
        Me.HintToolTip.SetToolTip(Me.OkButton, "Add selected references to See Also list if they are not listed there yet")
        '
        'CancelButtn
        '
        Me.CancelButtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButtn.Location = New System.Drawing.Point(256, 264)
        Me.CancelButtn.Name = "CancelButtn"
        Me.CancelButtn.Size = New System.Drawing.Size(80, 28)
        Me.CancelButtn.TabIndex = 1
        Me.CancelButtn.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(328, 32)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Following classes that are somehow related to the current member were found:"
        '
        'List1
        '
        Me.List1.Location = New System.Drawing.Point(8, 36)
        Me.List1.Name = "List1"
        Me.List1.Size = New System.Drawing.Size(328, 214)
        Me.List1.Sorted = True
        Me.List1.TabIndex = 2
        '
        'InterestLinks
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(346, 303)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.List1, Me.Label1, Me.CancelButtn, Me.OkButton})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InterestLinks"
        Me.ShowInTaskbar = False
        Me.Text = "Interesting references"
        Me.ResumeLayout(False)

    End Sub
End Class
