''' <summary>
''' Takes a user name and a registration key. No key is made or accepted: every key is
''' refused, and the copy stays unregistered.
''' </summary>
Friend Class RegisterDlg

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)
    End Sub

    Private Sub RegisterBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterBtn.Click
        MessageBox.Show("The registration key is not valid.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

End Class
