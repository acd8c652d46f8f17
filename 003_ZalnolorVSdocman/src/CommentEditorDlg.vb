Imports EnvDTE

''' <summary>
''' The modal comment editor: the editor control with OK and Cancel. OK applies the edits
''' and closes, Cancel closes without them; either way the layout is saved on closing.
''' </summary>
Friend Class CommentEditorDlg

    Private _dte As DTE

    Public Sub New(ByVal dte As DTE)
        MyBase.New()
        InitializeComponent()
        _dte = dte
        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)
        ' Centered on the primary screen until a saved layout moves it.
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        Me.Location = New Point(area.Left + (area.Width - Me.Width) \ 2, area.Top + (area.Height - Me.Height) \ 2)
    End Sub

    ''' <summary>The editor control under the name the layout settings use.</summary>
    Friend ReadOnly Property CommentEditorCtl_0() As Zalnolor.CommentEditor.CommentEditorCtl
        Get
            Return CommentEditorCtl
        End Get
    End Property

    Private Sub OKBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBtn.Click
        Try
            CommentEditorCtl.Apply(False)
        Catch
        End Try
    End Sub

    Private Sub CommentEditorDlg_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Settings.ProfileSettings.SaveCommentEditorDlgLayout(_dte, Me)
        Catch
        End Try
    End Sub

End Class
