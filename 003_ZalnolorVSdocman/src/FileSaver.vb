' Writes or appends text files in the encoding chosen by the shared CurrentEncodingMode. WriteFile
' and AppendToFile normalise line endings, open a writer, and on any exception ask HandleFileError
' whether to retry or give up. HandleFileError logs without prompting when
' HelpSettings.ForceRebuild is set. Otherwise it shows a Retry/Cancel message box, and it sets
' _errorReported whenever the answer means cancel.
Imports System.Text
Imports System.Globalization
Imports System.IO

Friend Class FileSaver

    ' Encoding used when saving files.
    Friend Enum FileEncodingMode
        Utf8 = 0
        Oem = 1
        Ansi = 2
    End Enum

    ''' <summary>
    ''' Read at each write attempt, so a change affects the next file written. Oem uses the current
    ''' culture's OEM code page, and Ansi uses Encoding.Default.
    ''' </summary>
    Public Shared CurrentEncodingMode As FileEncodingMode = FileEncodingMode.Utf8

    ''' <summary>
    ''' Set once a file error ends in a cancel answer.
    ''' </summary>
    Friend Shared _errorReported As Boolean

    ''' <summary>
    ''' Returns 0 to retry, 1 to ignore, 2 to cancel and 3 for any other box result; under
    ''' ForceRebuild it logs the message and returns 2.
    ''' </summary>
    Friend Shared Function HandleFileError(ByVal fileName As String, ByVal ex As Exception, Optional ByVal operation As String = "reading") As Integer
        If HelpSettings.ForceRebuild Then
            HelpSettings.Logger.Write("Error " + operation + " " + fileName + " file.")
            HelpSettings.Logger.Write("    " + ex.Message)
            HandleFileError = 2
            _errorReported = True
        Else
            Select Case MsgBox(ex.Message, MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, "Error " + operation + " " + fileName + " file")
                Case MsgBoxResult.Ignore
                    HandleFileError = 1
                Case MsgBoxResult.Ok, MsgBoxResult.Retry, MsgBoxResult.Yes
                    HandleFileError = 0
                Case MsgBoxResult.Cancel, MsgBoxResult.Abort, MsgBoxResult.No
                    HandleFileError = 2
                    _errorReported = True
                Case Else
                    HandleFileError = 3
            End Select
        End If
    End Function

    Friend Shared Function WriteFile(ByVal fileName As String, ByVal container As String, Optional ByVal isRetryAfterError As Boolean = False) As Integer
        Dim keepTrying As Boolean = True
        Dim result As Integer = 2
        ' Two replacements make line ends CRLF: "a\r\nb\rc" becomes "a\rb\rc" and then
        ' "a\r\nb\r\nc". A lone LF is left unchanged.
        container = container.Replace(vbCrLf, vbCr)
        container = container.Replace(vbCr, vbCrLf)
        ' Loops only while the handler answers 0. Result is 0 on success, 1 after an ignore or
        ' cancel, and 2 otherwise. When isRetryAfterError is set, every failure gives 2 without a
        ' prompt.
        While keepTrying
            keepTrying = False
            Try
                Dim writer As StreamWriter
                Dim mode As FileEncodingMode = CurrentEncodingMode
                If mode = FileEncodingMode.Utf8 Then
                    writer = File.CreateText(fileName)
                ElseIf mode = FileEncodingMode.Oem Then
                    writer = New StreamWriter(fileName, False, Encoding.GetEncoding(CultureInfo.CurrentCulture.TextInfo.OEMCodePage))
                Else
                    writer = New StreamWriter(fileName, False, Encoding.Default)
                End If
                ' Finally closes the file even when Write throws; the exception still reaches the
                ' outer handler.
                Try
                    writer.Write(container)
                Finally
                    writer.Close()
                End Try
                result = 0
            Catch e As Exception
                Dim answer As Integer
                If isRetryAfterError Then
                    answer = 3
                Else
                    answer = HandleFileError(fileName, e, "saving")
                End If
                Select Case answer
                    Case 0
                        keepTrying = True
                    Case 1
                        result = 1
                        Exit While
                    Case 2
                        result = 1
                        Exit While
                    Case Else
                        result = 2
                        Exit While
                End Select
            End Try
        End While
        Return result
    End Function

    Friend Shared Function AppendToFile(ByVal fileName As String, ByVal container As String, _
    Optional ByVal isRetryAfterError As Boolean = False) As Integer
        ' Same retry loop and result codes as WriteFile, but each writer opens the file for
        ' appending.
        Dim keepTrying As Boolean = True
        Dim result As Integer = 2
        container = container.Replace(vbCrLf, vbCr)
        container = container.Replace(vbCr, vbCrLf)
        While keepTrying
            keepTrying = False
            Try
                Dim writer As StreamWriter
                Dim mode As FileEncodingMode = CurrentEncodingMode
                If mode = FileEncodingMode.Utf8 Then
                    writer = File.AppendText(fileName)
                ElseIf mode = FileEncodingMode.Oem Then
                    writer = New StreamWriter(fileName, True, Encoding.GetEncoding(CultureInfo.CurrentCulture.TextInfo.OEMCodePage))
                Else
                    writer = New StreamWriter(fileName, True, Encoding.Default)
                End If
                Try
                    writer.Write(container)
                Finally
                    writer.Close()
                End Try
                result = 0
            Catch e As Exception
                Dim answer As Integer
                If isRetryAfterError Then
                    answer = 3
                Else
                    answer = HandleFileError(fileName, e, "saving")
                End If
                Select Case answer
                    Case 0
                        keepTrying = True
                    Case 1
                        result = 1
                        Exit While
                    Case 2
                        result = 1
                        Exit While
                    Case Else
                        result = 2
                        Exit While
                End Select
            End Try
        End While
        Return result
    End Function

End Class
