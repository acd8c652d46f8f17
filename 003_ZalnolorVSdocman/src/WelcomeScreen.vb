Imports EnvDTE

''' <summary>
''' Shown the first time the add-in is used: where its commands are and how long the
''' evaluation lasts. Showing it starts the evaluation, so it is not shown again.
''' </summary>
Friend Class WelcomeScreen

    Public Sub New(ByVal dte As DTE)
        MyBase.New()
        InitializeComponent()
        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)
    End Sub

    Private Sub WelcomeScreen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The first read stores the evaluation record.
            EditorBusyState.Refresh()
            LabelEvaluation.Text = String.Format(LabelEvaluation.Text, EditorBusyState.StartDate.ToShortDateString(), EditorBusyState.EvaluationDays)
        Catch
        End Try
    End Sub

End Class
