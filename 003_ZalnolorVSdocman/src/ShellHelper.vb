Imports System.IO

Friend Class ShellHelper
    Public Declare Function ShellExecuteA Lib "shell32.dll" (ByVal hWnd As Integer, ByVal lpszOp As String, ByVal lpszFile As String, ByVal lpszParams As String, ByVal LpszDir As String, ByVal FsShowCmd As Integer) As Integer
    Public Declare Function GetDesktopWindow Lib "user32" () As Integer
    Public Const ShowNormal As Integer = &H1

    'Helper for the shell output storage
    Private Shared _lastOutput As String
    '''
    ''' <summary>
    ''' Runs the commands as a batch file in the given folder.
    ''' </summary>
    ''' 
    ''' <param name="commands">String of commands to execute.</param>
    ''' <param name="folder">Folder where the temporary batch file is created.</param>
    ''' 
    ''' <remarks>
    ''' The commands are written to a temporary batch file which is executed
    ''' and deleted after the process exits.
    ''' </remarks>
    ''' 
    Friend Shared Sub RunBatchFile(ByVal commands As String, ByVal folder As String)

        Dim batchFile As String
        Try
            batchFile = folder
            ' The file name is fixed, so a second run in the same folder overwrites the file and
            ' later deletes it.
            If Not batchFile.EndsWith("\") Then batchFile += "\execAfter.bat" Else batchFile += "execAfter.bat"
            Dim script As String = "@echo off" & vbCr
            ' This shared setting stays Oem after the call and affects later writes through
            ' FileSaver.
            FileSaver.CurrentEncodingMode = FileSaver.FileEncodingMode.Oem

            Dim line As String
            While commands <> String.Empty

                ' Commands are split on CR, and lines that are empty after trimming are skipped.
                Dim pos As Integer = InStr(1, commands, vbCr)
                If pos <> 0 Then
                    line = Left(commands, pos - 1)
                    commands = Mid(commands, pos + 1)
                Else
                    line = commands
                    commands = String.Empty
                End If
                line = Trim(line)
                If line.Length = 0 Then
                    Continue While
                End If

                ' A command not starting with "@" is echoed first so the log shows what ran.
                ' Commands starting with "@" run silently.
                If Not line.StartsWith("@") Then
                    script += "echo " + line
                    script += vbCr
                End If

                script += line
                script += vbCr
            End While

            ' A return value of 0 means the file was written. Any other value is logged, and the
            ' method returns without running anything.
            If FileSaver.WriteFile(batchFile, script, False) = 0 Then
                ExecuteProcess(batchFile)
            Else
                HelpSettings.Logger.Write("ERROR: Cannot create or execute batch file.")
                Return
            End If
        Catch
            HelpSettings.Logger.Write("ERROR: Cannot create and execute batch file.")
            Return
        End Try

        'The file may still be locked, so the deletion is retried for about a second.
        For i As Integer = 0 To 10
            Try
                File.Delete(batchFile)
            Catch ex As Exception
                ' Eleven attempts are made with 100 ms pauses between them, and only the last
                ' failure is logged.
                If i >= 10 Then
                    HelpSettings.Logger.Write("WARNING: Cannot delete temporary batch (" + batchFile + ") file. " + ex.Message)
                    Exit For
                Else
                    System.Threading.Thread.Sleep(100)
                    Continue For
                End If
            End Try
            ' A successful delete ends the retries.
            Exit For
        Next

    End Sub

    '''
    ''' <summary>
    ''' Start a process fileName. 
    ''' </summary>
    ''' 
    ''' <param name="fileName">Name of program to start.</param>
    ''' 
    ''' <remarks>
    ''' The output and errors of the process are written to the log. Waits for the process termination.
    ''' </remarks>
    ''' 
    Friend Shared Function ExecuteProcess(ByVal fileName As String) As Boolean

        Try
            ' Start the process.
            Using proc As New Process()
            With proc.StartInfo
                ' Shell execution must be off for the output and error redirection below to work.
                .UseShellExecute = False
                .FileName = fileName
                ' Where no command interpreter runs batch files (Mono on Unix), the shell runs its
                ' lines instead, without the "@" lines.
                If IO.Path.DirectorySeparatorChar = "/"c Then
                    .FileName = "/bin/sh"
                    .Arguments = "-c ""tr '\r' '\n' < '" & fileName.Replace("\", "/") & "' | grep -v '^@' | sh"""
                End If
            End With
            AddHandler proc.OutputDataReceived, AddressOf OnOutputReceived
            AddHandler proc.ErrorDataReceived, AddressOf OnOutputReceived
            proc.StartInfo.RedirectStandardOutput = True
            proc.StartInfo.RedirectStandardError = True
            proc.StartInfo.RedirectStandardInput = True
            proc.StartInfo.WindowStyle = ProcessWindowStyle.Minimized
            proc.StartInfo.CreateNoWindow = True
            proc.Start()
            ' Starting with "X" makes a blank first line of output be dropped, the same as a blank
            ' line after text.
            _lastOutput = "X"

            ' Asynchronous reading starts before WaitForExit, so full output pipes cannot stall
            ' the batch process.
            proc.BeginOutputReadLine()
            proc.BeginErrorReadLine()

            proc.WaitForExit()
            End Using

            Return True
        Catch ex As Exception
            HelpSettings.Logger.Write("ERROR: Cannot execute " + fileName + ".")
            HelpSettings.Logger.Write("Shell failed. Error: " + ex.Message)
            Return False
        End Try

    End Function

    '''
    ''' <summary>
    ''' Asynchronous shell output processing.
    ''' </summary>
    ''' 
    Private Shared Sub OnOutputReceived(ByVal sender As Object, ByVal e As DataReceivedEventArgs)

        ' Nothing marks the end of a stream and is ignored.
        If Not e.Data Is Nothing Then
            If e.Data.Length <> 0 Then
                HelpSettings.Logger.Write(e.Data)
                _lastOutput = e.Data
            ElseIf _lastOutput.Length = 0 Then
                HelpSettings.Logger.Write(e.Data)
                _lastOutput = "X"
            Else
                _lastOutput = e.Data
            End If
        End If

    End Sub

End Class
