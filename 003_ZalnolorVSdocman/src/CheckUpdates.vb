''' <summary>
''' Tells of a newer release: its version and date, what is new, and a link to its download
''' page.
''' </summary>
Friend Class CheckUpdates

    ''' <summary>
    ''' Kept so the link handler can open its DownloadUrl. It stays Nothing until UpdateInfo is set.
    ''' </summary>
    Private _updateInfo As ReleaseInfo

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)
    End Sub

    Friend Property UpdateInfo() As ReleaseInfo
        Get
            Return _updateInfo
        End Get
        Set(ByVal value As ReleaseInfo)
            ' The value must not be Nothing, because its members are read right away to fill every
            ' label.
            _updateInfo = value
            If value.IsUpdateAvailable() Then
                LabelStatus.Text = "A newer version is available."
            Else
                LabelStatus.Text = "You have the latest version."
            End If
            LabelVersions.Text = "Installed version: " & value.CurrentVersion.ToString() & ControlChars.NewLine & _
                "Latest version: " & value.LatestVersion.ToString() & " (" & value.ReleaseDate.ToShortDateString() & ")"
            WhatsNewBox.Text = value.WhatsNew
            ' The link is shown only when a newer release exists, which is the only state in which
            ' a visible link can be clicked.
            DownloadLink.Visible = value.IsUpdateAvailable()
        End Set
    End Property

    Private Sub DownloadLink_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles DownloadLink.LinkClicked
        Try
            ' Process.Start given a URL opens it with the shell's default handler. Any failure is
            ' swallowed.
            DownloadLink.LinkVisited = True
            'Navigate to the download page.
            Process.Start(_updateInfo.DownloadUrl)
        Catch
        End Try
    End Sub

End Class
