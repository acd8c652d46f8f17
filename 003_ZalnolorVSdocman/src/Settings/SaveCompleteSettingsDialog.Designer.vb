Namespace Settings

  <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
  Partial Public Class SaveCompleteSettingsDialog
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
      Me.Label1 = New System.Windows.Forms.Label
      Me.ListBox1 = New System.Windows.Forms.ListBox
      Me.ButtonCancel = New System.Windows.Forms.Button
      Me.ButtonYes = New System.Windows.Forms.Button
      Me.ButtonNo = New System.Windows.Forms.Button
      Me.SuspendLayout()
      '
      'Label1
      '
      Me.Label1.AutoSize = True
      Me.Label1.Location = New System.Drawing.Point(12, 17)
      Me.Label1.Name = "Label1"
      Me.Label1.Size = New System.Drawing.Size(183, 13)
      Me.Label1.TabIndex = 0
      Me.Label1.Text = "Save changes to the following items?"
      '
      'ListBox1
      '
      Me.ListBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                  Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.ListBox1.HorizontalScrollbar = True
      Me.ListBox1.IntegralHeight = False
      Me.ListBox1.Location = New System.Drawing.Point(15, 35)
      Me.ListBox1.Name = "ListBox1"
      Me.ListBox1.SelectionMode = System.Windows.Forms.SelectionMode.None
      Me.ListBox1.Size = New System.Drawing.Size(346, 147)
      Me.ListBox1.TabIndex = 2
      Me.ListBox1.TabStop = False
      '
      'ButtonCancel
      '
      Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.ButtonCancel.Location = New System.Drawing.Point(288, 204)
      Me.ButtonCancel.Name = "ButtonCancel"
      Me.ButtonCancel.Size = New System.Drawing.Size(73, 24)
      Me.ButtonCancel.TabIndex = 3
      Me.ButtonCancel.Text = "Cancel"
      Me.ButtonCancel.UseVisualStyleBackColor = True
      '
      'ButtonYes
      '
      Me.ButtonYes.DialogResult = System.Windows.Forms.DialogResult.Yes
      Me.ButtonYes.Location = New System.Drawing.Point(130, 204)
      Me.ButtonYes.Name = "ButtonYes"
      Me.ButtonYes.Size = New System.Drawing.Size(73, 24)
      Me.ButtonYes.TabIndex = 1
      Me.ButtonYes.Text = "Yes"
      Me.ButtonYes.UseVisualStyleBackColor = True
      '
      'ButtonNo
      '
      Me.ButtonNo.DialogResult = System.Windows.Forms.DialogResult.No
      Me.ButtonNo.Location = New System.Drawing.Point(209, 204)
      Me.ButtonNo.Name = "ButtonNo"
      Me.ButtonNo.Size = New System.Drawing.Size(73, 24)
      Me.ButtonNo.TabIndex = 2
      Me.ButtonNo.Text = "No"
      Me.ButtonNo.UseVisualStyleBackColor = True
      '
      'SaveCompleteSettingsDialog
      '
      Me.AcceptButton = Me.ButtonYes
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.CancelButton = Me.ButtonCancel
      Me.ClientSize = New System.Drawing.Size(373, 240)
      Me.Controls.Add(Me.ButtonNo)
      Me.Controls.Add(Me.ButtonYes)
      Me.Controls.Add(Me.ButtonCancel)
      Me.Controls.Add(Me.ListBox1)
      Me.Controls.Add(Me.Label1)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "SaveCompleteSettingsDialog"
      Me.ShowIcon = False
      Me.ShowInTaskbar = False
      Me.Text = "Save VSdocman Settings?"
      Me.ResumeLayout(False)
      Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonYes As System.Windows.Forms.Button
    Friend WithEvents ButtonNo As System.Windows.Forms.Button
  End Class

End Namespace
