Imports EnvDTE

Friend Class TopicSourceEditor
    Inherits System.Windows.Forms.Form

    Private mTopic As Topic2    ' The topic being edited.
    Private mDTE As DTE

    '-----------------------------------------------------------------------
    Friend Property Topic() As Topic2
        '-----------------------------------------------------------------------
        ' Get the topic.
        ' Set the topic.
        '-----------------------------------------------------------------------

        Get
            Return mTopic
        End Get
        Set(ByVal Value As Topic2)
            mTopic = Value
        End Set
    End Property

    '-----------------------------------------------------------------------
    Public Sub New(ByVal dte As DTE)
        '-----------------------------------------------------------------------
        ' Construct an instance.
        '-----------------------------------------------------------------------

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        mDTE = dte

        ' Runs after InitializeComponent because the font and scale fixes work on the controls it
        ' creates.
        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)

    End Sub

    '-----------------------------------------------------------------------
    Private Sub TopicSourceEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '-----------------------------------------------------------------------
        ' Handle loading the form.
        '-----------------------------------------------------------------------

        Try

            ' Center me on the screen that contains me.
            Dim currentScreen As Screen
            currentScreen = Screen.FromControl(Me)
            ' Centers on the full bounds of the screen holding the form, not the primary screen.
            ' For example, a 1920-wide screen at Left 1920 and a 600-wide form give Left = 660 +
            ' 1920 = 2580.
            Left = CInt((currentScreen.Bounds.Width - Width) / 2) + currentScreen.Bounds.Left
            Top = CInt((currentScreen.Bounds.Height - Height) / 2) + currentScreen.Bounds.Top

            ' Show the topic in the command box.
            Text = Topic.Title
            ' Lines are joined with CRLF because a multiline TextBox only breaks lines on CRLF. An
            ' empty comment gives an empty box.
            TextBox1.Text = Topic.Comment.Join(vbCrLf)

            ' Put the cursor at the start and focus the editing box.
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 0
            TextBox1.Focus()

        Catch
            ' Any failure here, such as Topic being Nothing, closes the dialog instead of showing
            ' a half-filled editor.
            Me.Close()
        End Try

    End Sub

    '-----------------------------------------------------------------------
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        '-----------------------------------------------------------------------
        ' Handle the OK button.
        '-----------------------------------------------------------------------

        Try

            ' Accept whatever is in the command editor and put it in the topic.
            Topic.Comment = LineList.FromText(TextBox1.Text)
            ' The topic is replaced before closing. If FromText throws, the dialog stays open and
            ' the topic keeps its old comment.
            Me.Close()

        Catch
        End Try

    End Sub

    '-----------------------------------------------------------------------
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        '-----------------------------------------------------------------------
        ' Handle the cancel button.
        '-----------------------------------------------------------------------

        Try

            ' Do nothing, just close.
            Me.Close()

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Set by KeyDown and cleared by the next KeyPress, so only the key press that follows Ctrl+A
    ''' is swallowed.
    ''' </summary>
    Private mSuppressKeyPress As Boolean = False
    '-----------------------------------------------------------------------
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        '-----------------------------------------------------------------------
        ' Ctrl-A is handled here and NOT in the KeyPress event (below)
        ' because for some reason, when this is executed from the KeyPress
        ' event the control STILL runs the default Ctrl-A event causing
        ' the input cursor to jump to the beginning of the text box.
        '-----------------------------------------------------------------------

        Try

            If e.Control AndAlso (e.KeyCode = Keys.A) Then

                ' Perform a select-all.
                TextBox1.SelectAll()

                ' Tell the KeyPress event to swallow this key.
                mSuppressKeyPress = True
            End If
        Catch
        End Try

    End Sub

    '-----------------------------------------------------------------------
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        '-----------------------------------------------------------------------
        ' Handle control characters that would normally cause a beep.
        '-----------------------------------------------------------------------

        Try

            ' If Handled is False after the KeyPress event, a beep sounds
            ' To prevent this, set Handled to true by the keys
            ' that are being used as Ctrl-x accelerators.
            If mSuppressKeyPress Then
                e.Handled = True
                ' Cleared at once so that later keys are not swallowed and beep as usual.
                mSuppressKeyPress = False
            End If

        Catch
        End Try

    End Sub

End Class
