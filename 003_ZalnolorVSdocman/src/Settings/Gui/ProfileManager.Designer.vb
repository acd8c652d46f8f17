Namespace Settings.Gui
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProfileManager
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
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
    Friend WithEvents HelpBtn As System.Windows.Forms.Button
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ActiveProfileComboBox As System.Windows.Forms.ComboBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CloseBtn = New System.Windows.Forms.Button
        Me.HelpBtn = New System.Windows.Forms.Button
        Me.HelpProvider = New System.Windows.Forms.HelpProvider
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ActiveProfileComboBox = New System.Windows.Forms.ComboBox
        Me.ProjectListView = New ProfileListView
        Me.SuspendLayout()
        '
        'CloseBtn
        '
        Me.CloseBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseBtn.Location = New System.Drawing.Point(284, 240)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(72, 24)
        Me.CloseBtn.TabIndex = 0
        Me.CloseBtn.Text = "Close"
        '
        'HelpBtn
        '
        Me.HelpBtn.Location = New System.Drawing.Point(368, 240)
        Me.HelpBtn.Name = "HelpBtn"
        Me.HelpBtn.Size = New System.Drawing.Size(72, 24)
        Me.HelpBtn.TabIndex = 1
        Me.HelpBtn.Text = "Help"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(416, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Active Solution Profile:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(416, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Project Contexts (check the project profiles to compile):"
        '
        'ActiveProfileComboBox
        '
        Me.ActiveProfileComboBox.Location = New System.Drawing.Point(12, 24)
        Me.ActiveProfileComboBox.Name = "ActiveProfileComboBox"
        Me.ActiveProfileComboBox.Size = New System.Drawing.Size(244, 21)
        Me.ActiveProfileComboBox.TabIndex = 4
        '
        'ProjectListView
        '
        Me.ProjectListView.GridLines = True
        Me.ProjectListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ProjectListView.CheckBoxes = True
        Me.ProjectListView.Location = New System.Drawing.Point(12, 76)
        Me.ProjectListView.MultiSelect = False
        Me.ProjectListView.Name = "ProjectListView"
        Me.ProjectListView.Size = New System.Drawing.Size(428, 156)
        Me.ProjectListView.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ProjectListView.TabIndex = 8
        Me.ProjectListView.View = System.Windows.Forms.View.Details
        '
        'ProfileManager
        '
        Me.AcceptButton = Me.CloseBtn
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.CloseBtn
        Me.ClientSize = New System.Drawing.Size(452, 274)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ProjectListView, Me.ActiveProfileComboBox, Me.Label2, Me.Label1, Me.HelpBtn, Me.CloseBtn})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider.SetHelpKeyword(Me, "profiles.htm")
        Me.HelpProvider.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProfileManager"
        Me.HelpProvider.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.Text = "Profile Manager"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ProjectListView As ProfileListView
End Class
End Namespace
