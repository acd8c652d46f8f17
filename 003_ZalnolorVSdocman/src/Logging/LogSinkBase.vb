' Base for log sinks: subclasses supply Write, WriteEntry and Flush, and profile and warning calls
' are turned into WriteEntry calls here. An empty or Nothing source, or Integer.MinValue as line
' or column, means that part of the location is absent. WriteWarning uses this to report a message
' with no location.
Imports System.Text

Namespace Logging

Friend MustInherit Class LogSinkBase
    Implements ILogger

    Public MustOverride Sub Write(ByVal message As String) Implements ILogger.Write

    Public MustOverride Sub WriteEntry(ByVal message As String, ByVal source As String, ByVal line As Integer, ByVal column As Integer) Implements ILogger.WriteEntry

    Public Overridable Sub WriteProfile(ByVal message As String, ByVal vsco As CodeMember2) Implements ILogger.WriteProfile
        WriteEntry(message, vsco.FileNames, vsco.StartPoint.Line, vsco.StartPoint.LineCharOffset)
    End Sub

    Public Overridable Sub WriteWarning(ByVal message As String) Implements ILogger.WriteWarning
        WriteEntry(message, Nothing, Integer.MinValue, Integer.MinValue)
    End Sub

    Protected Overridable Function FormatWarningForVsOutput(ByVal message As String, ByVal source As String, ByVal line As Integer, ByVal column As Integer) As String
        Dim sb As New StringBuilder()
        If Not String.IsNullOrEmpty(source) Then
            sb.Append(source)
            If line <> Integer.MinValue Then
                sb.Append("("c)
                sb.Append(line.ToString())
                If column <> Integer.MinValue Then
                    sb.Append(","c)
                    sb.Append(column.ToString())
                End If
                sb.Append(")"c)
            End If
            sb.Append(": warning VSdocman: ")
        End If
        sb.Append(message)
        Return sb.ToString()
    End Function

    Public MustOverride Sub Flush() Implements ILogger.Flush

End Class
End Namespace
