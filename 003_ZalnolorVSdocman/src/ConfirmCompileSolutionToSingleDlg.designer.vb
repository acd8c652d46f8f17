<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfirmCompileSolutionToSingleDlg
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConfirmCompileSolutionToSingleDlg))
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.ProfilePropertiesSelector1 = New Zalnolor.VSdocman.Settings.Gui.ProfilePropertiesSelector()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonCompile = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ButtonCopyToCommon = New System.Windows.Forms.Button()
        Me.ButtonEditCommon = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CompileToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(272, 509)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 34)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'ProfilePropertiesSelector1
        '
        Me.ProfilePropertiesSelector1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProfilePropertiesSelector1.Location = New System.Drawing.Point(12, 108)
        Me.ProfilePropertiesSelector1.Name = "ProfilePropertiesSelector1"
        Me.ProfilePropertiesSelector1.Size = New System.Drawing.Size(449, 201)
        Me.ProfilePropertiesSelector1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(12, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(444, 50)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Select which settings from the solution-wide common properties will be applied to" & _
            " the documentation for the entire solution:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ButtonCompile
        '
        Me.ButtonCompile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCompile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ButtonCompile.Image = CType(resources.GetObject("ButtonCompile.Image"), System.Drawing.Image)
        Me.ButtonCompile.Location = New System.Drawing.Point(345, 509)
        Me.ButtonCompile.Name = "ButtonCompile"
        Me.ButtonCompile.Size = New System.Drawing.Size(116, 34)
        Me.ButtonCompile.TabIndex = 0
        Me.ButtonCompile.Text = "Compile"
        Me.ButtonCompile.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CompileToolTip.SetToolTip(Me.ButtonCompile, "Compile the solution to a single documentation")
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.ButtonCopyToCommon)
        Me.GroupBox1.Controls.Add(Me.ButtonEditCommon)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 333)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(450, 146)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Solution-wide common properties"
        '
        'ButtonCopyToCommon
        '
        Me.ButtonCopyToCommon.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonCopyToCommon.ForeColor = System.Drawing.Color.DarkGreen
        Me.ButtonCopyToCommon.Location = New System.Drawing.Point(113, 112)
        Me.ButtonCopyToCommon.Name = "ButtonCopyToCommon"
        Me.ButtonCopyToCommon.Size = New System.Drawing.Size(244, 26)
        Me.ButtonCopyToCommon.TabIndex = 2
        Me.ButtonCopyToCommon.Text = "Copy from the current project..."
        Me.CompileToolTip.SetToolTip(Me.ButtonCopyToCommon, "Copy the settings from the {0} project to the solution-wide common properties. Yo" & _
                "u will be able to select which properties will be copied.")
        Me.ButtonCopyToCommon.UseVisualStyleBackColor = True
        '
        'ButtonEditCommon
        '
        Me.ButtonEditCommon.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonEditCommon.ForeColor = System.Drawing.Color.DarkGreen
        Me.ButtonEditCommon.Location = New System.Drawing.Point(14, 112)
        Me.ButtonEditCommon.Name = "ButtonEditCommon"
        Me.ButtonEditCommon.Size = New System.Drawing.Size(75, 26)
        Me.ButtonEditCommon.TabIndex = 1
        Me.ButtonEditCommon.Text = "Edit"
        Me.CompileToolTip.SetToolTip(Me.ButtonEditCommon, "Cancel the compilation and start editing the solution-wide common properties")
        Me.ButtonEditCommon.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(11, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(433, 72)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(446, 46)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "The selected solution-wide common properties will be used when you compile to a s" & _
            "ingle documentation. They will override the settings from individual projects."
        '
        'ConfirmCompileSolutionToSingleDlg
        '
        Me.AcceptButton = Me.ButtonCompile
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(473, 562)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.ButtonCompile)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ProfilePropertiesSelector1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ConfirmCompileSolutionToSingleDlg"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Compiling the solution to a single documentation"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonCompile As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ProfilePropertiesSelector1 As Zalnolor.VSdocman.Settings.Gui.ProfilePropertiesSelector
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ButtonCopyToCommon As System.Windows.Forms.Button
    Friend WithEvents ButtonEditCommon As System.Windows.Forms.Button
    Friend WithEvents CompileToolTip As System.Windows.Forms.ToolTip
End Class
