<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WelcomeScreen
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
        Me.LabelWelcome = New System.Windows.Forms.Label()
        Me.LabelCommands = New System.Windows.Forms.Label()
        Me.LabelEvaluation = New System.Windows.Forms.Label()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelWelcome
        '
        Me.LabelWelcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LabelWelcome.Location = New System.Drawing.Point(12, 12)
        Me.LabelWelcome.Name = "LabelWelcome"
        Me.LabelWelcome.Size = New System.Drawing.Size(400, 20)
        Me.LabelWelcome.TabIndex = 0
        Me.LabelWelcome.Text = "Welcome"
        '
        'LabelCommands
        '
        Me.LabelCommands.Location = New System.Drawing.Point(12, 40)
        Me.LabelCommands.Name = "LabelCommands"
        Me.LabelCommands.Size = New System.Drawing.Size(400, 72)
        Me.LabelCommands.TabIndex = 1
        Me.LabelCommands.Text = "The commands are on the Tools menu: open the main window to set up and compile the" & _
            " documentation of a project or solution, add an XML comment or a Description attr" & _
            "ibute to the member at the caret, or edit its comment in the Comment Editor."
        '
        'LabelEvaluation
        '
        Me.LabelEvaluation.Location = New System.Drawing.Point(12, 116)
        Me.LabelEvaluation.Name = "LabelEvaluation"
        Me.LabelEvaluation.Size = New System.Drawing.Size(400, 44)
        Me.LabelEvaluation.TabIndex = 2
        Me.LabelEvaluation.Text = "This unregistered copy is an evaluation that started on {0} and lasts {1} days."
        '
        'OKBtn
        '
        Me.OKBtn.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKBtn.Location = New System.Drawing.Point(332, 168)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(80, 24)
        Me.OKBtn.TabIndex = 3
        Me.OKBtn.Text = "OK"
        '
        'WelcomeScreen
        '
        Me.AcceptButton = Me.OKBtn
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.OKBtn
        Me.ClientSize = New System.Drawing.Size(424, 202)
        Me.Controls.Add(Me.LabelWelcome)
        Me.Controls.Add(Me.LabelCommands)
        Me.Controls.Add(Me.LabelEvaluation)
        Me.Controls.Add(Me.OKBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WelcomeScreen"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Welcome"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelWelcome As System.Windows.Forms.Label
    Friend WithEvents LabelCommands As System.Windows.Forms.Label
    Friend WithEvents LabelEvaluation As System.Windows.Forms.Label
    Friend WithEvents OKBtn As System.Windows.Forms.Button
End Class
