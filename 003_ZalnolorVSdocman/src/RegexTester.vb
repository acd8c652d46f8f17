' Dialog that lets the user edit a regular expression and see at once whether it matches the whole
' of a sample text. The caller sets AppliedRegex before showing it. Every edit to either box
' reruns the test, shows MATCH or NO MATCH, and turns an invalid pattern red. Apply stores the
' edited pattern and clears Cancelled, while Close keeps the old pattern. Both buttons save the
' sample text in the shared LastInput.
Imports System.Text.RegularExpressions

Friend Class RegexTester

    Inherits Form

    Private _regex As String
    Friend Property AppliedRegex() As String
        Get
            Return _regex
        End Get
        Set(ByVal value As String)
            _regex = value
        End Set
    End Property

    ''' <summary>
    ''' Shared by all instances, so sample text typed in one dialog reappears when the next one
    ''' opens.
    ''' </summary>
    Private Shared testInput As String
    Friend Shared Property LastInput() As String
        Get
            Return testInput
        End Get
        Set(ByVal value As String)
            testInput = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as True, so closing the window in any way other than Apply reports a cancel.
    ''' </summary>
    Private _cancelled As Boolean = True
    Public ReadOnly Property Cancelled() As Boolean
        Get
            Return _cancelled
        End Get
    End Property

    ''' <summary>
    ''' Thrown only for a pattern that cannot be parsed, so TestTheString can tell it apart from
    ''' other failures.
    ''' </summary>
    Private Class RegexCompileException : Inherits ApplicationException : End Class

    Sub New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call

        ' fix the font and also scaling for high-DPI settings
        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)
    End Sub

    Private Sub RegexTester_Load(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Setting both text boxes raises their TextChanged handlers, which run the first test.
            ' Since the regex box then equals the stored regex, Apply stays disabled.
            UpdateForm()
        Catch
        End Try
    End Sub

    Private Sub UpdateForm()
        ' displays the current regular expression and testing input string
        TextBoxRegex.Text = Me._regex
        TextBoxInput.Text = testInput
    End Sub

#Region "Regex testing"

    Private Sub TextBoxInput_TextChanged(ByVal sender As System.Object, _
                                         ByVal e As System.EventArgs) _
                                         Handles TextBoxInput.TextChanged
        Try
            TestTheString()
        Catch
        End Try
    End Sub

    Private Sub TextBoxRegex_TextChanged(ByVal sender As System.Object, _
                                         ByVal e As System.EventArgs) _
                                         Handles TextBoxRegex.TextChanged
        Try
            TestTheString()
            ' Apply is enabled only while the edited pattern differs from the one the dialog was
            ' opened with.
            ButtonApply.Enabled = (TextBoxRegex.Text <> Me._regex)
        Catch
        End Try
    End Sub

    Private Sub TestTheString()
        Try
            If TestRegex() Then
                LabelResult.Text = "MATCH"
                LabelResult.ForeColor = Color.Green
            Else
                LabelResult.Text = "NO MATCH"
                LabelResult.ForeColor = Color.Red
            End If
            ' Exceptions other than RegexCompileException pass up to the TextChanged handlers,
            ' which discard them.
            TextBoxRegex.ForeColor = SystemColors.WindowText
        Catch ex As RegexCompileException
            ' invalid regex
            TextBoxRegex.ForeColor = Color.Red
            LabelResult.Text = "NO MATCH"
            LabelResult.ForeColor = Color.Red
        End Try
    End Sub

    Private Function TestRegex() As Boolean
        Dim regexText As String = TextBoxRegex.Text
        ' An empty pattern, or exactly .*, counts as no filter and matches any input without
        ' building a Regex.
        If regexText IsNot Nothing AndAlso regexText.Length > 0 AndAlso _
           regexText.Equals(".*") = False Then

            ' it is more than ".*" so we have to test it
            regexText = "\A(?:" & regexText & ")\Z"
            ' The pattern is wrapped so that it must span the whole input. For ab|cd the test
            ' pattern is \A(?:ab|cd)\Z, so abc does not match, while \Z still allows one trailing
            ' newline.
            Dim compiledRegex As Regex
            Try
                compiledRegex = New Regex(regexText, RegexOptions.Multiline _
                                             Or RegexOptions.Compiled)
            Catch
                ' exception from new Regex is thrown only if regexText
                ' has invalid structure
                Throw New RegexCompileException
            End Try
            Return compiledRegex.IsMatch(TextBoxInput.Text)
        Else
            ' no filter -> everything matches
            Return True
        End If

    End Function

#End Region

    Private Sub ButtonClose_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles ButtonClose.Click
        Try
            ' keep the original regex, but save the test string
            _cancelled = True
            LastInput = TextBoxInput.Text
            Close()
        Catch
        End Try
    End Sub

    Private Sub ButtonApply_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles ButtonApply.Click
        Try
            ' save the modified regex and the test string
            _cancelled = False
            LastInput = TextBoxInput.Text
            AppliedRegex = TextBoxRegex.Text
            Close()
        Catch
        End Try
    End Sub

End Class
