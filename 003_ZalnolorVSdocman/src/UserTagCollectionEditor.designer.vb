<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserTagCollectionEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ButtonDelete As System.Windows.Forms.Button
    Friend WithEvents ButtonMoveDown As System.Windows.Forms.Button
    Friend WithEvents ButtonMoveUp As System.Windows.Forms.Button
    Friend WithEvents ButtonEdit As System.Windows.Forms.Button
    Friend WithEvents ButtonAdd As System.Windows.Forms.Button
    Friend WithEvents Tooltips As System.Windows.Forms.ToolTip
    Friend WithEvents ListViewTags As System.Windows.Forms.ListView
    Friend WithEvents ColumnTagName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeading As System.Windows.Forms.ColumnHeader

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserTagCollectionEditor))
        Me.ListViewTags = New System.Windows.Forms.ListView
        Me.ColumnTagName = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeading = New System.Windows.Forms.ColumnHeader
        Me.ButtonDelete = New System.Windows.Forms.Button
        Me.ButtonMoveDown = New System.Windows.Forms.Button
        Me.ButtonMoveUp = New System.Windows.Forms.Button
        Me.ButtonEdit = New System.Windows.Forms.Button
        Me.ButtonAdd = New System.Windows.Forms.Button
        Me.Tooltips = New System.Windows.Forms.ToolTip(Me.components)
        Me.ColumnEmptyValueText = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'ListViewTags
        '
        Me.ListViewTags.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewTags.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnTagName, Me.ColumnHeading, Me.ColumnEmptyValueText})
        Me.ListViewTags.FullRowSelect = True
        Me.ListViewTags.GridLines = True
        Me.ListViewTags.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListViewTags.HideSelection = False
        Me.ListViewTags.Location = New System.Drawing.Point(8, 8)
        Me.ListViewTags.MultiSelect = False
        Me.ListViewTags.Name = "ListViewTags"
        Me.ListViewTags.Size = New System.Drawing.Size(256, 240)
        Me.ListViewTags.TabIndex = 0
        Me.ListViewTags.UseCompatibleStateImageBehavior = False
        Me.ListViewTags.View = System.Windows.Forms.View.Details
        '
        'ColumnTagName
        '
        Me.ColumnTagName.Text = "XML tag name"
        Me.ColumnTagName.Width = 100
        '
        'ColumnHeading
        '
        Me.ColumnHeading.Text = "Heading"
        '
        'ButtonDelete
        '
        Me.ButtonDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonDelete.Image = CType(resources.GetObject("ButtonDelete.Image"), System.Drawing.Image)
        Me.ButtonDelete.Location = New System.Drawing.Point(272, 88)
        Me.ButtonDelete.Name = "ButtonDelete"
        Me.ButtonDelete.Size = New System.Drawing.Size(24, 24)
        Me.ButtonDelete.TabIndex = 8
        Me.Tooltips.SetToolTip(Me.ButtonDelete, "Delete selected tag")
        '
        'ButtonMoveDown
        '
        Me.ButtonMoveDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonMoveDown.Image = CType(resources.GetObject("ButtonMoveDown.Image"), System.Drawing.Image)
        Me.ButtonMoveDown.Location = New System.Drawing.Point(272, 40)
        Me.ButtonMoveDown.Name = "ButtonMoveDown"
        Me.ButtonMoveDown.Size = New System.Drawing.Size(24, 24)
        Me.ButtonMoveDown.TabIndex = 7
        Me.Tooltips.SetToolTip(Me.ButtonMoveDown, "Move down")
        '
        'ButtonMoveUp
        '
        Me.ButtonMoveUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonMoveUp.Image = CType(resources.GetObject("ButtonMoveUp.Image"), System.Drawing.Image)
        Me.ButtonMoveUp.Location = New System.Drawing.Point(272, 8)
        Me.ButtonMoveUp.Name = "ButtonMoveUp"
        Me.ButtonMoveUp.Size = New System.Drawing.Size(24, 24)
        Me.ButtonMoveUp.TabIndex = 6
        Me.Tooltips.SetToolTip(Me.ButtonMoveUp, "Move up")
        '
        'ButtonEdit
        '
        Me.ButtonEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonEdit.Location = New System.Drawing.Point(112, 256)
        Me.ButtonEdit.Name = "ButtonEdit"
        Me.ButtonEdit.Size = New System.Drawing.Size(88, 22)
        Me.ButtonEdit.TabIndex = 10
        Me.ButtonEdit.Text = "Edit..."
        Me.Tooltips.SetToolTip(Me.ButtonEdit, "Edit selected tag")
        '
        'ButtonAdd
        '
        Me.ButtonAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonAdd.Location = New System.Drawing.Point(8, 256)
        Me.ButtonAdd.Name = "ButtonAdd"
        Me.ButtonAdd.Size = New System.Drawing.Size(88, 22)
        Me.ButtonAdd.TabIndex = 9
        Me.ButtonAdd.Text = "Add..."
        Me.Tooltips.SetToolTip(Me.ButtonAdd, "Add new top level XML tag")
        '
        'ColumnEmptyValueText
        '
        Me.ColumnEmptyValueText.Text = "Text for empty tag"
        '
        'UserTagCollectionEditor
        '
        Me.Controls.Add(Me.ButtonEdit)
        Me.Controls.Add(Me.ButtonAdd)
        Me.Controls.Add(Me.ButtonDelete)
        Me.Controls.Add(Me.ButtonMoveDown)
        Me.Controls.Add(Me.ButtonMoveUp)
        Me.Controls.Add(Me.ListViewTags)
        Me.Name = "UserTagCollectionEditor"
        Me.Size = New System.Drawing.Size(304, 288)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ColumnEmptyValueText As System.Windows.Forms.ColumnHeader

End Class
