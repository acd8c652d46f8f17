Namespace Settings.Gui

    Partial Class ProfileListView
        Inherits System.Windows.Forms.ListView

        'required by the Windows Form Designer
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer
        Friend WithEvents ProjectColumn As ColumnHeader
        Friend WithEvents ProfileColumn As ColumnHeader
        Friend WithEvents ProfilesComboBox As ComboBox
        Friend WithEvents ItemImages As ImageList
        Private WithEvents ComboPanel As Panel

        'required by the Windows Form Designer
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Me.ProjectColumn = New System.Windows.Forms.ColumnHeader
            Me.ProfileColumn = New System.Windows.Forms.ColumnHeader
            Me.ProfilesComboBox = New System.Windows.Forms.ComboBox
            Me.ItemImages = New System.Windows.Forms.ImageList(Me.components)
            Me.ComboPanel = New System.Windows.Forms.Panel
            '
            'ProjectColumn
            '
            Me.ProjectColumn.Text = "Project"
            Me.ProjectColumn.Width = 216
            '
            'ProfileColumn
            '
            Me.ProfileColumn.Text = "Profile"
            Me.ProfileColumn.Width = 191
            '
            'ProfilesComboBox
            '
            Me.ProfilesComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.ProfilesComboBox.Location = New System.Drawing.Point(17, 17)
            Me.ProfilesComboBox.Name = "ProfilesComboBox"
            Me.ProfilesComboBox.TabIndex = 0
            '
            'ItemImages
            '
            Me.ItemImages.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
            Me.ItemImages.ImageSize = New System.Drawing.Size(20, 20)
            Me.ItemImages.TransparentColor = System.Drawing.Color.Transparent
            '
            'ComboPanel
            '
            Me.ComboPanel.BackColor = System.Drawing.Color.Transparent
            Me.ComboPanel.Location = New System.Drawing.Point(17, 54)
            Me.ComboPanel.Name = "ComboPanel"
            Me.ComboPanel.TabIndex = 0
            '
            'ProfileListView
            '
            Me.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ProjectColumn, Me.ProfileColumn})
            Me.GridLines = True
            Me.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
            Me.CheckBoxes = True
            Me.MultiSelect = False
            Me.SmallImageList = Me.ItemImages
            Me.Sorting = System.Windows.Forms.SortOrder.Ascending
            Me.View = System.Windows.Forms.View.Details

        End Sub

    End Class

End Namespace
