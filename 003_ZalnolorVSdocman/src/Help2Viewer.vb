' A dialog that explains how to see freshly generated Help 2 documentation and can open it in
' dexplore.exe. The constructor keeps the generated help file path. Load fills the explanation
' text and sets the help namespace that the help button later uses. The show button finds
' dexplore.exe through the registry and launches it on the help collection derived from the file
' name.
Imports Microsoft.Win32

Friend Class Help2Viewer

    Private _generatedHelpFile As String

    Public Sub New(ByVal generatedHelpFile As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Fix the font if it is necessary
        FormFontAndScaleFixer.FixFont(Me)
        ' Runs after InitializeComponent because both fixers work on controls that must already
        ' exist.
        FormFontAndScaleFixer.FixDpiScale(Me)

        _generatedHelpFile = generatedHelpFile
    End Sub

    Private Sub Help2Viewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim text As String
            text = "To view the documentation with all features you need to restart" _
                & " Visual Studio .NET (in case of VS .NET 2002/2003) or Help Viewer (in case of VS 2005/2008)." _
                & " The first time it may take several minutes" _
                & " to update changes. After that you should see your documentation" _
                & " in Visual Studio .NET or Help Viewer in Filters, Contents, Index and Search. Context sensitive" _
                & " help should work as well. If you don't see your documentation in Contents," _
                & " make sure you use correct filter. Sometimes help system doesn't" _
                & " reflect changes in existing documentation. You need to manually" _
                & " unregister documentation (using generated BAT file), start and close Visual Studio or Help Viewer, manually" _
                & " register documentation (using generated BAT file) and start Visual Studio or Help Viewer." _
                & " See help for more details."
            Label1.Text = text
            ' Button1_Click reads this namespace, so it must be set before that button can show
            ' help.
            ContextHelp.HelpNamespace = HelpSettings.HelpFileName
        Catch : End Try
    End Sub

    '--------------------------------------------------------------------------
    ' Close
    '--------------------------------------------------------------------------
    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Try
            Me.Close()
        Catch : End Try
    End Sub

    Private Sub ButtonShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonShow.Click
        Try
            Dim dexplorePath, name As String
            Dim key As RegistryKey
            ' If the key is absent, key is Nothing and the next line throws; the Catch then shows
            ' the message and closes the dialog.
            key = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\App Paths\dexplore.exe")
            ' Prefers the "Path" value; otherwise the default value holds the full, possibly
            ' quoted exe path, e.g. """C:\X\dexplore.exe""" becomes "C:\X".
            dexplorePath = CStr(key.GetValue("Path", ""))
            If dexplorePath.Length = 0 Then
                dexplorePath = CStr(key.GetValue("", ""))
                dexplorePath = dexplorePath.Trim(""""c)
                dexplorePath = IO.Path.GetDirectoryName(dexplorePath)
            End If
            key.Close()
            ' Ensures the directory ends with a separator before "DExplore.exe" is appended.
            If Not dexplorePath.EndsWith("\") Then
                dexplorePath &= "\"
            End If
            name = _generatedHelpFile
            name = IO.Path.GetFileNameWithoutExtension(name)
            Shell("""" & dexplorePath & "DExplore.exe"" /helpcol ms-help://vbdm." & name, AppWinStyle.NormalFocus)
            Me.Close()
        Catch ex As Exception
            ' Any failure, including a missing registry key, is reported and the dialog still
            ' closes.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error while showing documentation")
            Me.Close()
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' Opens the topic on deploying the generated documentation; failures are ignored.
            System.Windows.Forms.Help.ShowHelp(Me, ContextHelp.HelpNamespace, "deploy_hx.htm")
        Catch : End Try
    End Sub

End Class
