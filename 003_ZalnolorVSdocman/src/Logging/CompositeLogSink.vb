' Forwards every log call to each logger in Sinks, in list order, so one logging object can feed
' several outputs. Sinks is the live list itself, and callers add or remove loggers through it.
' With an empty list every call does nothing, and a logger that throws stops delivery to the
' loggers after it.
Namespace Logging
Friend Class CompositeLogSink
    Inherits LogSinkBase

    Private _sinks As New List(Of ILogger)

    Public ReadOnly Property Sinks() As List(Of ILogger)
        Get
            Return _sinks
        End Get
    End Property

    Public Overrides Sub Write(ByVal message As String)
        For Each logger As ILogger In Sinks
            logger.Write(message)
        Next
    End Sub

    Public Overrides Sub WriteEntry(ByVal message As String, ByVal source As String, ByVal line As Integer, ByVal column As Integer)
        For Each logger As ILogger In Sinks
            logger.WriteEntry(message, source, line, column)
        Next
    End Sub

    ''' <summary>
    ''' Writes a line of dashes between the parts of a compile log.
    ''' </summary>
    Public Sub WriteSeparator()
        Write(New String("-"c, 60))
    End Sub

    Public Overrides Sub Flush()
        For Each logger As ILogger In Sinks
            logger.Flush()
        Next
    End Sub
End Class
End Namespace
