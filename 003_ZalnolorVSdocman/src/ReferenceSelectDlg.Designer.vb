<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReferenceSelectDlg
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents TreeImages As System.Windows.Forms.ImageList

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReferenceSelectDlg))
        Me.cmdOK = New System.Windows.Forms.Button
        Me.TreeImages = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.FilterToolStrip = New System.Windows.Forms.ToolStrip
        Me.TextBoxFilter = New System.Windows.Forms.ToolStripTextBox
        Me.ButtonClearSearch = New System.Windows.Forms.ToolStripButton
        Me.ButtonSearch = New System.Windows.Forms.ToolStripButton
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.AbsolutePathCheck = New System.Windows.Forms.CheckBox
        Me.SelectFileBtn = New System.Windows.Forms.Button
        Me.FileText = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.FileDialog = New System.Windows.Forms.OpenFileDialog
        Me.ToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.FilterToolStrip.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(116, 317)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(76, 24)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        '
        'TreeImages
        '
        Me.TreeImages.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TreeImages.TransparentColor = System.Drawing.Color.Transparent
        Me.TreeImages.Images.SetKeyName(0, "")
        Me.TreeImages.Images.SetKeyName(1, "")
        Me.TreeImages.Images.SetKeyName(2, "")
        Me.TreeImages.Images.SetKeyName(3, "")
        Me.TreeImages.Images.SetKeyName(4, "")
        Me.TreeImages.Images.SetKeyName(5, "")
        Me.TreeImages.Images.SetKeyName(6, "")
        Me.TreeImages.Images.SetKeyName(7, "")
        Me.TreeImages.Images.SetKeyName(8, "")
        Me.TreeImages.Images.SetKeyName(9, "")
        Me.TreeImages.Images.SetKeyName(10, "")
        Me.TreeImages.Images.SetKeyName(11, "")
        Me.TreeImages.Images.SetKeyName(12, "")
        Me.TreeImages.Images.SetKeyName(13, "")
        Me.TreeImages.Images.SetKeyName(14, "")
        Me.TreeImages.Images.SetKeyName(15, "")
        Me.TreeImages.Images.SetKeyName(16, "")
        Me.TreeImages.Images.SetKeyName(17, "")
        Me.TreeImages.Images.SetKeyName(18, "")
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(208, 317)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(76, 24)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New System.Drawing.Point(8, 8)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(156, 20)
        Me.RadioButton1.TabIndex = 2
        Me.RadioButton1.Text = "Code  member"
        Me.ToolTips.SetToolTip(Me.RadioButton1, "Select member of current project")
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(164, 8)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(156, 20)
        Me.RadioButton2.TabIndex = 3
        Me.RadioButton2.Text = "External file"
        Me.ToolTips.SetToolTip(Me.RadioButton2, "Select external file")
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 28)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 2)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(288, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(8, 16)
        Me.Label1.TabIndex = 5
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.FilterToolStrip)
        Me.Panel1.Controls.Add(Me.TreeView1)
        Me.Panel1.Location = New System.Drawing.Point(4, 36)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(288, 281)
        Me.Panel1.TabIndex = 6
        '
        'FilterToolStrip
        '
        Me.FilterToolStrip.AutoSize = False
        Me.FilterToolStrip.CanOverflow = False
        Me.FilterToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.FilterToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TextBoxFilter, Me.ButtonClearSearch, Me.ButtonSearch})
        Me.FilterToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.FilterToolStrip.Name = "FilterToolStrip"
        Me.FilterToolStrip.Size = New System.Drawing.Size(288, 25)
        Me.FilterToolStrip.Stretch = True
        Me.FilterToolStrip.TabIndex = 1
        Me.FilterToolStrip.Text = "ToolStrip1"
        '
        'TextBoxFilter
        '
        Me.TextBoxFilter.AcceptsReturn = True
        Me.TextBoxFilter.AutoSize = False
        Me.TextBoxFilter.Name = "TextBoxFilter"
        Me.TextBoxFilter.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.TextBoxFilter.Size = New System.Drawing.Size(100, 25)
        '
        'ButtonClearSearch
        '
        Me.ButtonClearSearch.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ButtonClearSearch.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ButtonClearSearch.Enabled = False
        Me.ButtonClearSearch.Image = My.Resources.Resources.command_clear_search
        Me.ButtonClearSearch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonClearSearch.Name = "ButtonClearSearch"
        Me.ButtonClearSearch.Size = New System.Drawing.Size(23, 22)
        Me.ButtonClearSearch.Text = "Clear Search"
        '
        'ButtonSearch
        '
        Me.ButtonSearch.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ButtonSearch.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ButtonSearch.Image = My.Resources.Resources.command_search
        Me.ButtonSearch.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonSearch.Name = "ButtonSearch"
        Me.ButtonSearch.Size = New System.Drawing.Size(23, 22)
        Me.ButtonSearch.Text = "Search"
        '
        'TreeView1
        '
        Me.TreeView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.TreeImages
        Me.TreeView1.Location = New System.Drawing.Point(4, 29)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.PathSeparator = "."
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(280, 248)
        Me.TreeView1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.AbsolutePathCheck)
        Me.Panel2.Controls.Add(Me.SelectFileBtn)
        Me.Panel2.Controls.Add(Me.FileText)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Location = New System.Drawing.Point(3, 34)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(288, 281)
        Me.Panel2.TabIndex = 7
        '
        'AbsolutePathCheck
        '
        Me.AbsolutePathCheck.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AbsolutePathCheck.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.AbsolutePathCheck.Location = New System.Drawing.Point(12, 76)
        Me.AbsolutePathCheck.Name = "AbsolutePathCheck"
        Me.AbsolutePathCheck.Size = New System.Drawing.Size(268, 44)
        Me.AbsolutePathCheck.TabIndex = 3
        Me.AbsolutePathCheck.Text = "File will be in other than output directory (use absolute path)"
        Me.AbsolutePathCheck.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ToolTips.SetToolTip(Me.AbsolutePathCheck, "If not checked, only file name without full path will be added")
        '
        'SelectFileBtn
        '
        Me.SelectFileBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectFileBtn.Location = New System.Drawing.Point(252, 36)
        Me.SelectFileBtn.Name = "SelectFileBtn"
        Me.SelectFileBtn.Size = New System.Drawing.Size(28, 20)
        Me.SelectFileBtn.TabIndex = 2
        Me.SelectFileBtn.Text = "..."
        Me.ToolTips.SetToolTip(Me.SelectFileBtn, "File browser")
        '
        'FileText
        '
        Me.FileText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FileText.Location = New System.Drawing.Point(12, 36)
        Me.FileText.Name = "FileText"
        Me.FileText.Size = New System.Drawing.Size(240, 20)
        Me.FileText.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(228, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "File name"
        '
        'ReferenceSelectDlg
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(294, 350)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 381)
        Me.Name = "ReferenceSelectDlg"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Select reference"
        Me.Panel1.ResumeLayout(False)
        Me.FilterToolStrip.ResumeLayout(False)
        Me.FilterToolStrip.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FileText As System.Windows.Forms.TextBox
    Friend WithEvents SelectFileBtn As System.Windows.Forms.Button
    Friend WithEvents AbsolutePathCheck As System.Windows.Forms.CheckBox

    Friend WithEvents FileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents FilterToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents TextBoxFilter As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ButtonSearch As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonClearSearch As System.Windows.Forms.ToolStripButton

End Class
