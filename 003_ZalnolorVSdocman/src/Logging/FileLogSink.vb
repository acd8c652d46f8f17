' Appends plain messages and warnings to a log file, and does nothing when the path is null.
' Warnings are passed through FormatWarningForVsOutput before writing and are kept to one copy
' each, and Flush clears that record so the same text can be written again.
Namespace Logging

    ''' <summary>
    ''' Writes log messages and warnings to a log file.
    ''' </summary>
    Friend Class FileLogSink
        Inherits LogSinkBase

        Private _logFile As String
        Private _reportedWarnings As New LineList

        Public Sub New(ByVal logFile As String)
            _logFile = logFile
        End Sub

        Public Overrides Sub Write(ByVal message As String)
            If (Not _logFile Is Nothing) Then
                AppendLine(message, _logFile)
            End If
        End Sub

        Public Overrides Sub WriteEntry(ByVal message As String, ByVal source As String, ByVal line As Integer, ByVal column As Integer)
            If (_logFile Is Nothing) Then
                Return
            End If
            ' A warning text already written since the last Flush is dropped, so repeats reach the
            ' file only once.
            If (_reportedWarnings.Contains(message)) Then
                Return
            End If
            _reportedWarnings.Add(message)
            AppendLine(FormatWarningForVsOutput(message, source, line, column), _logFile)
        End Sub

        Public Overrides Sub Flush()
            _reportedWarnings = New LineList
        End Sub

        Private Sub AppendLine(ByVal text As String, ByVal filePath As String)
            ' Any exception from the append is swallowed here, so a failed write does not reach
            ' the caller.
            Try
                FileSaver.AppendToFile(filePath, text & vbCrLf, True)
            Catch
            End Try
        End Sub

    End Class

End Namespace
