<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CheckUpdates
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.LabelVersions = New System.Windows.Forms.Label()
        Me.WhatsNewBox = New System.Windows.Forms.TextBox()
        Me.DownloadLink = New System.Windows.Forms.LinkLabel()
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelStatus
        '
        Me.LabelStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LabelStatus.Location = New System.Drawing.Point(12, 9)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(400, 18)
        Me.LabelStatus.TabIndex = 0
        '
        'LabelVersions
        '
        Me.LabelVersions.Location = New System.Drawing.Point(12, 30)
        Me.LabelVersions.Name = "LabelVersions"
        Me.LabelVersions.Size = New System.Drawing.Size(400, 32)
        Me.LabelVersions.TabIndex = 1
        '
        'WhatsNewBox
        '
        Me.WhatsNewBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WhatsNewBox.Location = New System.Drawing.Point(12, 66)
        Me.WhatsNewBox.Multiline = True
        Me.WhatsNewBox.Name = "WhatsNewBox"
        Me.WhatsNewBox.ReadOnly = True
        Me.WhatsNewBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.WhatsNewBox.Size = New System.Drawing.Size(400, 160)
        Me.WhatsNewBox.TabIndex = 2
        '
        'DownloadLink
        '
        Me.DownloadLink.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DownloadLink.Location = New System.Drawing.Point(12, 240)
        Me.DownloadLink.Name = "DownloadLink"
        Me.DownloadLink.Size = New System.Drawing.Size(240, 16)
        Me.DownloadLink.TabIndex = 3
        Me.DownloadLink.TabStop = True
        Me.DownloadLink.Text = "Open the download page"
        '
        'CloseBtn
        '
        Me.CloseBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseBtn.Location = New System.Drawing.Point(332, 236)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(80, 24)
        Me.CloseBtn.TabIndex = 4
        Me.CloseBtn.Text = "Close"
        '
        'CheckUpdates
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseBtn
        Me.ClientSize = New System.Drawing.Size(424, 270)
        Me.Controls.Add(Me.LabelStatus)
        Me.Controls.Add(Me.LabelVersions)
        Me.Controls.Add(Me.WhatsNewBox)
        Me.Controls.Add(Me.DownloadLink)
        Me.Controls.Add(Me.CloseBtn)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CheckUpdates"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Check for Updates"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents LabelVersions As System.Windows.Forms.Label
    Friend WithEvents WhatsNewBox As System.Windows.Forms.TextBox
    Friend WithEvents DownloadLink As System.Windows.Forms.LinkLabel
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
End Class
