Namespace Settings.Gui
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProfilePropertiesSelector
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Me.TreeViewProperties = New Zalnolor.Controls.TreeView3State
        Me.SuspendLayout()
        '
        'TreeViewProperties
        '
        Me.TreeViewProperties.CheckBoxes = True
        Me.TreeViewProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewProperties.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.TreeViewProperties.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewProperties.Name = "TreeViewProperties"
        Me.TreeViewProperties.ShowLines = False
        Me.TreeViewProperties.Size = New System.Drawing.Size(501, 494)
        Me.TreeViewProperties.TabIndex = 0
        '
        'ProfilePropertiesSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TreeViewProperties)
        Me.Name = "ProfilePropertiesSelector"
        Me.Size = New System.Drawing.Size(501, 494)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TreeViewProperties As Zalnolor.Controls.TreeView3State

End Class
End Namespace
