' Sends plain messages and warnings to a "VSdocman" pane of the IDE output window. The pane is
' found or created on the first write and then cached in _outputPane. A null DTE makes every write
' do nothing, and Flush only resets the record of reported warnings, leaving the pane text in
' place.
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualBasic

Namespace Logging

    ''' <summary>
    ''' Writes log messages and warnings to a pane of the Visual Studio output window.
    ''' </summary>
    Friend Class OutputWindowLogSink
        Inherits LogSinkBase

        Private _dte As EnvDTE.DTE
        Private _outputPane As OutputWindowPane = Nothing
        Private _reportedWarnings As New LineList

        Public Sub New(ByVal dte As EnvDTE.DTE)
            _dte = dte
        End Sub

        Public Overrides Sub Write(ByVal message As String)
            WriteToPane(message)
        End Sub

        Public Overrides Sub WriteEntry(ByVal message As String, ByVal source As String, ByVal line As Integer, ByVal column As Integer)
            ' Each warning text is written once until the next Flush.
            If (Not _reportedWarnings.Contains(message)) Then
                _reportedWarnings.Add(message)
                WriteToPane(FormatWarningForVsOutput(message, source, line, column))
            End If
        End Sub

        Public Overrides Sub Flush()
            _reportedWarnings = New LineList
        End Sub

        ' Outputs the text in the VSdocman output window pane
        Private Sub WriteToPane(ByVal text As String)
            If (Not _dte Is Nothing) Then
                If (_outputPane Is Nothing) Then
                    Dim window As Window = _dte.Windows.Item(EnvDTE.Constants.vsWindowKindOutput)
                    Dim outputWindow As OutputWindow = CType(window.Object, OutputWindow)
                    ' Item throws when no pane has this name, so the exception is caught and
                    ' leaves _outputPane as Nothing, which leads to the pane being created just
                    ' below.
                    Try
                        _outputPane = outputWindow.OutputWindowPanes.Item("VSdocman")
                    Catch
                    End Try
                    If (_outputPane Is Nothing) Then
                        _outputPane = outputWindow.OutputWindowPanes.Add("VSdocman")
                    End If
                End If
                ' OutputString adds no line break of its own, so vbCrLf keeps each message on its
                ' own line.
                _outputPane.OutputString(text & vbCrLf)
            End If
        End Sub
    End Class
End Namespace
