' Hooks console control signals through kernel32's SetConsoleCtrlHandler and raises them as a
' managed Closing event. GetEvents creates one shared instance on first call, and that instance
' registers its handler. Callers then subscribe to Closing on that instance.
Imports System
Imports System.Runtime.InteropServices

Friend Class ConsoleEvents

    Private Declare Auto Function SetConsoleCtrlHandler Lib "kernel32.dll" _
 (ByVal Handler As HandlerRoutine, _
   ByVal Add As Boolean) _
   As Boolean

    Private Sub New()
        ' The delegate is kept in a field so it is not garbage collected while native code still
        ' holds it.
        Me.consoleCtrlHandler = New HandlerRoutine(AddressOf Me.ControlHandler)
        Try
            SetConsoleCtrlHandler(Me.consoleCtrlHandler, True)
        Catch ex As Exception
            ' kernel32 is missing under Mono: no handler then, and the run goes on.
        End Try
    End Sub

    Private Shared instance As ConsoleEvents
    Public Shared Function GetEvents() As ConsoleEvents
        If instance Is Nothing Then
            instance = New ConsoleEvents()
        End If
        Return instance
    End Function

    Private consoleCtrlHandler As HandlerRoutine

    Private Delegate Function HandlerRoutine(ByVal CtrlType As CtrlTypes) As Boolean

    ''' <summary>
    ''' The handler never sets a return value, so it returns False and Windows passes the signal on
    ''' to the next handler.
    ''' </summary>
    Private Function ControlHandler(ByVal ctrlType As CtrlTypes) As Boolean
        OnClosing(New ConsoleClosingEventArgs(ctrlType))
    End Function

    Public Event Closing As EventHandler(Of ConsoleClosingEventArgs)
    Protected Overridable Sub OnClosing(ByVal args As ConsoleClosingEventArgs)
        RaiseEvent Closing(Me, args)
    End Sub

End Class
