Option Strict On
Option Explicit On
Imports System
Imports System.Threading
Imports System.IO
Imports System.Timers

Public Class LogWriter

    Private timer As System.Timers.Timer
    Private fs As FileStream
    Private sr As StreamReader
    Private m_tmpLogFile As String

    Public ReadOnly Property tmpLogFile() As String
        Get
            Return m_tmpLogFile
        End Get
    End Property

    Private processingTick As Boolean = False

    Public Sub New()
        ' create stored log from temp file
        Me.m_tmpLogFile = System.IO.Path.GetTempFileName

        ' FileShare.ReadWrite lets the build write to the file while it is held open here. The
        ' reader keeps its position, so each ReadToEnd returns only text added since the last
        ' read.
        Me.fs = New FileStream(Me.tmpLogFile, FileMode.OpenOrCreate, FileAccess.Read, FileShare.ReadWrite)
        Me.sr = New StreamReader(Me.fs)

    End Sub

    Friend Sub startLogging()
        ' after logging has started, create and setup timer that reads logfile content and flushes it
        ' back to console (we need it, because RunCommand redirects console output to volatile memory
        ' instead of standard output and error streams)

        Me.timer = New System.Timers.Timer()
        ' use 1 sec interval while the log is printed
        Me.timer.Interval = 1000
        ' event handler is able to access local variables and methods
        AddHandler Me.timer.Elapsed, AddressOf timerTick
        Me.timer.Start()
    End Sub

    Friend Sub stopLogging()
        ' check file to the end and delete it
        Try
            Me.timer.Stop()
            ' A final read after the timer stops prints any text written since the last tick,
            ' before the file is closed and deleted.
            checkLogFile()
            Me.sr.Close()
            Me.fs.Close()
            System.IO.File.Delete(Me.tmpLogFile)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub timerTick(ByVal source As Object, ByVal e As ElapsedEventArgs)
        Try
            ' Timer ticks run on pool threads and can overlap. This flag skips a tick while the
            ' previous one is still reading.
            If Me.processingTick Then Exit Sub
            Me.processingTick = True

            checkLogFile()
        Catch ex As Exception
        End Try
        ' Left out of the Try so the flag is cleared even after an error. The early Exit Sub skips
        ' it, so a running tick keeps its flag.
        Me.processingTick = False

    End Sub

    Private Sub checkLogFile()

        Try
            Console.Write(Me.sr.ReadToEnd)
        Catch ex As Exception
        End Try

    End Sub

End Class
