' Rebuilds a composite logger's sinks for a run. A file sink is added when a path is given, and
' when IDE logging is on it adds a progress-dialog sink (only if a dialog exists), an
' output-window sink and an error-list sink.
Imports EnvDTE
Imports Zalnolor.VSdocman.Settings

Namespace Logging

    ''' <summary>
    ''' Configures the sinks of a composite logger.
    ''' </summary>
    Friend Class LoggerSetup

        Public Shared Sub Configure(ByVal logger As CompositeLogSink, ByVal dte As EnvDTE.DTE, ByVal logFile As String, _
            ByVal progressDialog As ProgressDlg, ByVal logToIde As Boolean, ByVal preferences As Preferences)
            ' Clearing first means a repeated call replaces the earlier sinks instead of adding to
            ' them.
            logger.Sinks.Clear()
            If (Not logFile Is Nothing) Then
                logger.Sinks.Add(New FileLogSink(logFile))
            End If
            If (logToIde) Then
                If (Not progressDialog Is Nothing) Then
                    logger.Sinks.Add(New ProgressLogSink(progressDialog))
                End If
                logger.Sinks.Add(New OutputWindowLogSink(dte))
                logger.Sinks.Add(New ErrorListLogSink(dte))
            End If
            logger.Flush()
        End Sub
    End Class
End Namespace
