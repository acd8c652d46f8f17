' Checks a remote XML document that describes the latest release and shows the CheckUpdates dialog
' with the result. The startup path runs only when the preference interval is positive and enough
' days have passed since the stored last check. It reports progress on the IDE status bar and
' opens the dialog only when an update is available. The manual path always downloads and shows
' the dialog. Both go through DownloadUpdateInfo and then CreateReleaseInfo, which records the
' running assembly's version and fills the rest via ReadLatestRelease.
Imports Zalnolor.VSdocman.Settings.ProfileSettings

Friend Class UpdateChecker

#Region " Initializer "

  Public Sub New()
  End Sub

#End Region

#Region " Public methods "

  Friend Sub CheckForUpdatesOnStartup(ByVal dte As EnvDTE.DTE, ByVal preferences As Zalnolor.VSdocman.Settings.Preferences)

    Try

      ' An interval of zero or less turns off automatic checks entirely.
      Dim interval As Integer = preferences.checkForUpdatesInterval
      If (interval > 0) Then

        Dim lastCheck As DateTime = LoadLastUpdateCheck(dte)

        ' Example: a last check 10 days ago with an interval of 7 gives 10 >= 7, so a check runs;
        ' whole days are compared.
        If (Today.Subtract(lastCheck).Days >= interval) Then

          ' Today's date is stored before downloading, so a failed download is not retried until
          ' the interval has passed again.
          Call Zalnolor.VSdocman.Settings.ProfileSettings.SaveLastUpdateCheck(dte, Today)

          dte.StatusBar.Text = "VSdocman - checking for updates"
          Dim updatesProps As ReleaseInfo = CreateReleaseInfo(DownloadUpdateInfo(preferences.updateInfoUrl))
          If (Not updatesProps.IsUpdateAvailable()) Then
            dte.StatusBar.Text = "VSdocman - no updates available"
          Else
            dte.StatusBar.Text = "VSdocman - updates found"
            Dim dialog As New CheckUpdates
            dialog.UpdateInfo = updatesProps
            ' The dialog is owned by the IDE main window so that it stays in front of it.
            Dim owner As New MainWindowHandleSource(dte)
            dialog.ShowDialog(owner)
            dte.StatusBar.Text = ""
          End If
        End If

      End If

    Catch
      ' Every failure, including a malformed XML document, ends up only as this status bar
      ' message.
      dte.StatusBar.Text = "VSdocman - error when checking for updates"
    End Try

  End Sub

  Friend Sub CheckForUpdatesNow(ByVal preferences As Zalnolor.VSdocman.Settings.Preferences)

    Try

      ' Unlike the startup check, this ignores the interval and the stored last-check date and
      ' shows the dialog whether or not an update exists.
      Dim dialog As New CheckUpdates
      dialog.UpdateInfo = CreateReleaseInfo(DownloadUpdateInfo(preferences.updateInfoUrl))
      dialog.ShowDialog()

    Catch ex As Exception
      ShowError(ex)
    End Try

  End Sub

#End Region

#Region " Private methods "

  Private Sub ShowError(ByVal ex As System.Exception)

    Dim message As String = "Couldn't check for VSdocman updates. The following error occured:"

    message += vbNewLine & ex.Message

    MessageBox.Show(message, _
                    "Check for update error", MessageBoxButtons.OK, MessageBoxIcon.Error)

  End Sub

  Private Function DownloadUpdateInfo(ByVal url As String) As System.Xml.XmlDocument

    Dim xmlDoc As New System.Xml.XmlDocument
    ' Without a resolver, external resources referenced by the document are not fetched; only the
    ' document at the URL is loaded.
    xmlDoc.XmlResolver = Nothing
    xmlDoc.Load(url)
    Return xmlDoc

  End Function

  Private Function CreateReleaseInfo(ByVal xmlDocument As System.Xml.XmlDocument) As ReleaseInfo

    Dim info As New ReleaseInfo
    Dim version As Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
    info.CurrentVersion = New Version(version.Major, version.Minor, version.Build)

    ReadLatestRelease(xmlDocument, info)

    info.UpdateInfoXmlUrl = xmlDocument.SelectSingleNode("/vsdocman-update/update-info-xml-url").InnerText.Trim

    Return info

  End Function

  Private Sub ReadLatestRelease(ByVal xmlDocument As System.Xml.XmlDocument, _
                                ByVal info As ReleaseInfo)

    ' Selects the release marked latest="yes"; if none exists, the following lines throw, and the
    ' callers' Catch blocks handle it.
    Dim releaseNode As Xml.XmlNode = xmlDocument.SelectSingleNode("/vsdocman-update/release[@latest=""yes""]")
    info.DownloadUrl = releaseNode.SelectSingleNode("download-url").InnerText.Trim
    info.HomeUrl = releaseNode.SelectSingleNode("home-url").InnerText.Trim
    info.BuyUrl = releaseNode.SelectSingleNode("buy-url").InnerText.Trim
    info.ReleaseNotesUrl = releaseNode.SelectSingleNode("release-notes-url").InnerText.Trim
    info.WhatsNew = releaseNode.SelectSingleNode("whats-new").InnerText
    ' when XmlDocument.Load loads the XML with whats new item, the new line characters are replaced
    ' for just "\r" instances - it is probably a bug in XmlDocument.Load, becaase when reading 
    ' the same XML using reader, the new line characters are OK. So as a workaround we use the
    ' following replace sequence.
    info.WhatsNew = info.WhatsNew.Replace(vbTab, " ")
    ' The order matters: CRLF becomes LF first, so the next two steps cannot double it. For
    ' example, "a" CR "b" CRLF "c" ends up as "a" CRLF "b" CRLF "c".
    info.WhatsNew = info.WhatsNew.Replace(vbCrLf, vbLf)
    info.WhatsNew = info.WhatsNew.Replace(vbCr, vbLf)
    info.WhatsNew = info.WhatsNew.Replace(vbLf, vbCrLf)
    ' Only one leading line break is removed.
    If info.WhatsNew.StartsWith(vbCrLf) Then
      info.WhatsNew = info.WhatsNew.Substring(vbCrLf.Length)
    End If

    ' version
    Dim node As Xml.XmlNode = releaseNode.SelectSingleNode("version")
    Dim major As Integer = Integer.Parse(node.SelectSingleNode("major").InnerText)
    Dim minor As Integer = Integer.Parse(node.SelectSingleNode("minor").InnerText)
    Dim build As String = node.SelectSingleNode("build").InnerText.Trim
    ' An empty build element gives a two-part version such as 8.1 instead of 8.1.0.
    If (build.Length <= 0) Then
      info.LatestVersion = New Version(major, minor)
    Else
      info.LatestVersion = New Version(major, minor, Integer.Parse(build))
    End If

    ' date
    node = releaseNode.SelectSingleNode("date")
    Dim day As Integer = Integer.Parse(node.SelectSingleNode("day").InnerText)
    Dim month As Integer = Integer.Parse(node.SelectSingleNode("month").InnerText)
    Dim year As Integer = Integer.Parse(node.SelectSingleNode("year").InnerText)
    ' An impossible day or month makes the DateTime constructor throw, which fails the whole
    ' check.
    info.ReleaseDate = New DateTime(year, month, day)

  End Sub

#End Region

End Class
