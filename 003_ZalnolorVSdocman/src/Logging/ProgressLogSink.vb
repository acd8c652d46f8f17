' Passes plain messages and warnings to the progress dialog's log, prefixing warnings with
' "Warning: " and skipping warning text already shown since the last Flush. Source, line and
' column are ignored, and a null dialog makes the sink do nothing.
Namespace Logging

    ''' <summary>
    ''' Writes log messages and warnings to the progress dialog.
    ''' </summary>
    Friend Class ProgressLogSink
        Inherits LogSinkBase

        Private _progressDialog As ProgressDlg
        Private _reportedWarnings As New LineList

        Public Sub New(ByVal progressDlg As ProgressDlg)
            _progressDialog = progressDlg
        End Sub

        Public Overrides Sub Write(ByVal message As String)
            If (Not _progressDialog Is Nothing) Then
                _progressDialog.AppendLogLine(message)
            End If
        End Sub

        Public Overrides Sub WriteEntry(ByVal message As String, ByVal source As String, ByVal line As Integer, ByVal column As Integer)
            If (_progressDialog Is Nothing) Then
                Return
            End If
            ' The duplicate check comes after the null check, so nothing is recorded when there is
            ' no dialog.
            If (_reportedWarnings.Contains(message)) Then
                Return
            End If
            _reportedWarnings.Add(message)
            _progressDialog.AppendLogLine("Warning: " & message)
        End Sub

        Public Overrides Sub Flush()
            _reportedWarnings = New LineList
        End Sub

    End Class
End Namespace
