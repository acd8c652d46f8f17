' Modal dialog shown when copying onto a settings file is denied: on load it puts the file path
' into Label1 in place of the %FILE% marker and beeps, its checkbox lets the user stop future
' warnings, and Button1 closes it.
Imports Zalnolor.VSdocman.Engine.Helpers

Namespace Settings.Gui
Friend Class SettingsWarning

#Region " Fields "

    Dim _dte As EnvDTE.DTE
    Dim _settingsFile As String

#End Region

#Region " Methods - constructor "

    Sub New(ByVal VSInstance As EnvDTE.DTE, ByVal settingsFile As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Store visual studio & settings file for later use
        _dte = VSInstance
        _settingsFile = settingsFile

        ' Add any initialization after the InitializeComponent() call.
        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)
        ' Hides the title-bar buttons so the dialog is dismissed through Button1.
        Me.ControlBox = False
    End Sub

#End Region

#Region " Methods - private "

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Try
            ' The stored flag means warnings are enabled, so ticking the box saves False; errors
            ' from saving are ignored.
            ProfileSettings.SaveSettingsWarningFlag(_dte, Not CheckBox1.Checked)
        Catch
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Me.Close()
        Catch
        End Try
    End Sub

    Private Sub SettingsWarning_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Label1.Text = Label1.Text.Replace("%FILE%", _settingsFile)
            Beep()
        Catch
        End Try
    End Sub

#End Region

End Class
End Namespace
