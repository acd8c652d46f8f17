Imports System.ComponentModel
Imports EnvDTE
Imports EnvDTE80
Imports System.Runtime.InteropServices
Imports Microsoft.VisualStudio.Shell

''' <summary>
''' Carries the caret position to CaretChanged subscribers. The point is read from the text
''' window's selection at the moment the event is raised.
''' </summary>
Friend Class CaretChangedEventArgs
    Inherits System.EventArgs

    Private virtualPointValue As EnvDTE.VirtualPoint

    Public Sub New(ByVal caretPoint As EnvDTE.VirtualPoint)
        Me.virtualPointValue = caretPoint
    End Sub

    Public ReadOnly Property VirtualPoint() As EnvDTE.VirtualPoint
        Get
            Return virtualPointValue
        End Get
    End Property

End Class

''' <summary>
''' Raises CaretChanged when the caret in the active code window moves to a new line or display
''' column, and forwards BeforeKeyPress from text documents. Monitoring runs only while at least
''' one handler is attached to either event, and only if IsEnabled is True.
''' </summary>
Friend Class CaretTracker
    Implements IDisposable

#Region "Private Fields"

    ''' <summary>
    ''' Each key is both the lookup key in eventHandlerList and the lock for its event's add,
    ''' remove and read.
    ''' </summary>
    Private Shared ReadOnly CaretChangedEventKey As New Object()
    Private Shared ReadOnly BeforeKeyPressEventKey As New Object()


    Private dte2 As EnvDTE80.DTE2
    ''' <summary>
    ''' Each window gets at most one watcher, keyed on its DTE window object. Stop releases
    ''' every handle and empties the dictionary.
    ''' </summary>
    Private wndMessageFilters As Dictionary(Of EnvDTE.Window, WindowMessageWatcher) = New Dictionary(Of EnvDTE.Window, WindowMessageWatcher)

    ''' <summary>
    ''' These are WithEvents fields, so assigning Nothing detaches the Handles methods from the
    ''' old event source.
    ''' </summary>
    Private WithEvents windowEvents As EnvDTE.WindowEvents
    Private WithEvents textDocumentKeyPressEvents As EnvDTE80.TextDocumentKeyPressEvents

    Private sinkCreated As Boolean = False
    Private monitoringEnabled As Boolean = True

    Private eventHandlerList As System.ComponentModel.EventHandlerList = New System.ComponentModel.EventHandlerList()

#End Region

#Region "Public Properties"

    Public ReadOnly Property IsStarted() As Boolean
        Get
            Return sinkCreated
        End Get
    End Property

    ' Gets or sets whether adding or removing event handlers
    ' automatically starts or stops the monitoring.
    Public Property IsEnabled() As Boolean
        Get
            Return monitoringEnabled
        End Get
        Set(ByVal Value As Boolean)
            monitoringEnabled = Value
        End Set
    End Property

#End Region

#Region "Protected Fields"

    Protected ReadOnly Property EventHandlers() As System.ComponentModel.EventHandlerList
        Get
            Return eventHandlerList
        End Get
    End Property

#End Region

#Region "CaretChanged Event"
    ' This event is raised when the caret in the active code window has moved.
    Public Custom Event CaretChanged As CaretChangedEventHandler

        AddHandler(ByVal value As CaretChangedEventHandler)
            ' Adding a handler recounts the subscribers of both events, so the first handler
            ' of either event starts monitoring. The recount takes each event's lock in turn,
            ' so it runs after this one is released.
            SyncLock CaretChangedEventKey
                EventHandlers.AddHandler(CaretChangedEventKey, value)
            End SyncLock
            OnHandlerAdded(value)
        End AddHandler

        RemoveHandler(ByVal value As CaretChangedEventHandler)
            SyncLock CaretChangedEventKey
                EventHandlers.RemoveHandler(CaretChangedEventKey, value)
            End SyncLock
            OnHandlerRemoved(value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As CaretChangedEventArgs)
            ' The delegate is read under the lock and invoked outside it. A handler can
            ' therefore add or remove handlers without deadlocking.
            Dim d As CaretChangedEventHandler = Nothing

            SyncLock CaretChangedEventKey
                d = DirectCast(EventHandlers(CaretChangedEventKey), CaretChangedEventHandler)
            End SyncLock

            If d Is Nothing Then
                Return
            End If

            ' Each subscriber is invoked separately, so one that throws does not stop the rest
            ' from being called.
            Dim execList As [Delegate]() = d.GetInvocationList()
            For Each handler As [Delegate] In execList
                Try

                    DirectCast(handler, CaretChangedEventHandler).Invoke(sender, e)

                Catch
                    ' In case the connection point has been released...
                End Try
            Next

        End RaiseEvent
    End Event
#End Region

#Region "BeforeKeyPress Event"
    Public Custom Event BeforeKeyPress As EnvDTE80._dispTextDocumentKeyPressEvents_BeforeKeyPressEventHandler

        AddHandler(ByVal value As EnvDTE80._dispTextDocumentKeyPressEvents_BeforeKeyPressEventHandler)
            SyncLock BeforeKeyPressEventKey
                EventHandlers.AddHandler(BeforeKeyPressEventKey, value)
            End SyncLock
            OnHandlerAdded(value)
        End AddHandler

        RemoveHandler(ByVal value As EnvDTE80._dispTextDocumentKeyPressEvents_BeforeKeyPressEventHandler)
            SyncLock BeforeKeyPressEventKey
                EventHandlers.RemoveHandler(BeforeKeyPressEventKey, value)
            End SyncLock
            OnHandlerRemoved(value)
        End RemoveHandler

        RaiseEvent(ByVal keypress As String, ByVal selection As EnvDTE.TextSelection, ByVal inStatementCompletion As Boolean, ByRef cancelKeypress As Boolean)
            ' Snapshot under the lock, then invoke outside it, as in CaretChanged.
            Dim d As EnvDTE80._dispTextDocumentKeyPressEvents_BeforeKeyPressEventHandler = Nothing

            SyncLock BeforeKeyPressEventKey
                d = DirectCast(EventHandlers(BeforeKeyPressEventKey), EnvDTE80._dispTextDocumentKeyPressEvents_BeforeKeyPressEventHandler)
            End SyncLock

            If d Is Nothing Then
                Return
            End If

            Dim execList As [Delegate]() = d.GetInvocationList()
            For Each handler As [Delegate] In execList
                Try

                    ' cancelKeypress is ByRef. Each handler sees the value left by the
                    ' previous one, and the final value is returned to the caller.
                    DirectCast(handler, EnvDTE80._dispTextDocumentKeyPressEvents_BeforeKeyPressEventHandler).Invoke(keypress, selection, inStatementCompletion, cancelKeypress)

                Catch
                    ' In case the connection point has been released...
                End Try
            Next

        End RaiseEvent
    End Event
#End Region

#Region "Protected Functions"

    Protected Sub OnHandlerAdded(ByVal eventHandler As [Delegate])
        ' One of the event handlers has been added.
        EventsHandlersCountChanged()
    End Sub

    Protected Sub OnHandlerRemoved(ByVal eventHandler As [Delegate])
        ' One of the event handlers has been removed.
        EventsHandlersCountChanged()
    End Sub

#End Region

#Region "Private functions"

    Private Sub EventsHandlersCountChanged()
        ' While disabled, attaching or detaching handlers neither starts nor stops monitoring.
        ' The current state is kept until Start or Stop is called directly.
        If Me.IsEnabled = False Then
            Return
        End If

        Dim handlersCount As Integer = 0

        ' Regardless what events we have subscribed for (at least one),
        ' we always monitor messages in the code windows.
        handlersCount += NumberOfHandlersAttachedToEventKey(CaretChangedEventKey)
        handlersCount += NumberOfHandlersAttachedToEventKey(BeforeKeyPressEventKey)

        ' Start and Stop both return early when already in the requested state, so repeated
        ' calls are harmless.
        If handlersCount > 0 Then
            Start()
        Else
            [Stop]()
        End If
    End Sub

    Private Function NumberOfHandlersAttachedToEventKey(ByVal eventKey As Object) As Integer
        Dim counter As Integer = 0

        ' If there are no handlers for particular event (EventKey) then
        ' eventHandlerList doesn't contain any record on given EventKey.
        ' So we have to acquire the lock on EventKey to prevent concurrent
        ' manipulation with the list (EventHandlerList object is not thread-safe)

        Dim deleg As [Delegate]
        ' Uses the same lock object as the event accessors for this key.
        SyncLock eventKey
            deleg = EventHandlers(eventKey)
        End SyncLock
        If deleg IsNot Nothing Then

            ' The event has at least one subscriber; we get just the subscribers count
            counter = deleg.GetInvocationList().Length()

        End If

        Return counter
    End Function


#End Region

#Region "Constructor & Dispose"

    Public Sub New(ByVal dteObj As EnvDTE80.DTE2)
        Me.dte2 = dteObj
        Me.sinkCreated = False
    End Sub


#End Region

#Region "Public Functions"

    ''' <summary>
    ''' A failure to subscribe to either DTE event source is swallowed. The tracker is still
    ''' marked started and relies on window messages alone.
    ''' </summary>
    Public Sub Start()
        If Me.IsStarted Then
            Return
        End If

        Try
            ' Passing Nothing subscribes to window events for all windows, not just one.
            windowEvents = dte2.Events.WindowEvents(Nothing)
        Catch
            ' If we can't subscribe to the window events, go on without them
        End Try

        Try
            textDocumentKeyPressEvents = CType(dte2.Events, EnvDTE80.Events2).TextDocumentKeyPressEvents(Nothing)
        Catch
            ' If we can't subscribe to the key press events, go on without them
        End Try

        ' Start our own message interception on the main window:
        MonitorWindow(dte2.MainWindow)
        ' IsCodeWindow returns False when ActiveWindow is Nothing.
        If VsWindowUtil.IsCodeWindow(dte2.ActiveWindow) Then
            ' The "dte2.ActiveWindow" may be a code window
            ' even if dte2.MainWindow is another window, so monitor it too:
            MonitorWindow(dte2.ActiveWindow)
        End If

        Me.sinkCreated = True
    End Sub

    Public Sub [Stop]()

        If (Not Me.IsStarted) Then
            Return
        End If

        ' Assigning Nothing to the WithEvents fields detaches the Handles methods from the DTE
        ' event sources.
        Try
            ' Release the dte2.Events.WindowEvents connection point
            windowEvents = Nothing
        Catch
            ' If we can't unsubscribe, do nothing
        End Try

        Try
            ' Release the key press events connection point
            textDocumentKeyPressEvents = Nothing
        Catch
            ' If we can't unsubscribe, do nothing
        End Try

        ' Also stop our own message interception
        For Each window As WindowMessageWatcher In wndMessageFilters.Values
            ' Detaches each watcher from its native window, so WndProc no longer receives that
            ' window's messages.
            window.ReleaseHandle()
        Next


        wndMessageFilters.Clear()

        Me.sinkCreated = False
    End Sub

#End Region

#Region "Windows and messages monitoring"

    ' Start message monitoring for given window.
    Private Sub MonitorWindow(ByVal window As EnvDTE.Window)
        ' Windows are reported again on every activation, so duplicates are ignored here.
        If (wndMessageFilters.ContainsKey(window)) Then
            Return
        End If

        Dim wndMessageFilter As WindowMessageWatcher = New WindowMessageWatcher(window)
        AddHandler wndMessageFilter.UserInteracted, AddressOf wndMessageFilter_UserInteracted
        AddHandler wndMessageFilter.FocusGained, AddressOf wndMessageFilter_FocusGained
        wndMessageFilters.Add(window, wndMessageFilter)
    End Sub

    ' Stop message monitoring for given window.
    Private Sub StopMonitoringWindow(ByVal window As EnvDTE.Window)
        ' A window that was never monitored, or was already removed, is ignored.
        If (window Is Nothing) Then
            Exit Sub
        End If

        Dim wndMessageFilter As WindowMessageWatcher = Nothing
        If (wndMessageFilters.TryGetValue(window, wndMessageFilter) = True) Then
            wndMessageFilters.Remove(window)
            RemoveHandler wndMessageFilter.UserInteracted, AddressOf wndMessageFilter_UserInteracted
            RemoveHandler wndMessageFilter.FocusGained, AddressOf wndMessageFilter_FocusGained
            ' The entry is removed and unhooked before the handle is released, so no event
            ' from this watcher reaches the tracker afterwards.
            wndMessageFilter.ReleaseHandle()
        End If
    End Sub

#End Region

#Region "Window and DTE Event Handlers"

    Private Sub windowEvents_WindowCreated(ByVal window As EnvDTE.Window) Handles windowEvents.WindowCreated
        Try
            If VsWindowUtil.IsCodeWindow(window) Then
                MonitorWindow(window)
            End If
        Catch
            ' If an error occurred (which should not normally happen), do at least nothing
        End Try
    End Sub

    Private Sub windowEvents_WindowClosing(ByVal window As EnvDTE.Window) Handles windowEvents.WindowClosing
        Try
            StopMonitoringWindow(window)
        Catch
            ' If an error occurred (which should not normally happen), do at least nothing
        End Try
    End Sub

    Private Sub windowEvents_WindowActivated(ByVal gotFocus As EnvDTE.Window, ByVal lostFocus As EnvDTE.Window) Handles windowEvents.WindowActivated
        Try
            ' This also picks up code windows that were already open before Start, since
            ' WindowCreated never fired for them.
            If VsWindowUtil.IsCodeWindow(gotFocus) Then
                MonitorWindow(gotFocus)
            End If
        Catch
            ' If an error occurred (which should not normally happen), do at least nothing
        End Try
    End Sub

    Private Sub wndMessageFilter_UserInteracted(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            ' This event handler gets called whenever the user clicks or types in a monitored window.
            RaiseCaretChangedIfChanged()

        Catch
            ' If an error occured which should not normally happen, do at least nothing:
        End Try
    End Sub

    Private Sub wndMessageFilter_FocusGained(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            ' This event handler gets called whenever a monitored window gains focus.
            RaiseCaretChangedIfChanged()

        Catch
            ' If an error occured which should not normally happen, do at least nothing:
        End Try
    End Sub

    Private Sub textDocumentKeyPressEvents_BeforeKeyPress(ByVal keypress As String, ByVal selection As EnvDTE.TextSelection, ByVal inStatementCompletion As Boolean, ByRef cancelKeypress As Boolean) Handles textDocumentKeyPressEvents.BeforeKeyPress
        Try

            RaiseEvent BeforeKeyPress(keypress, selection, inStatementCompletion, cancelKeypress)

        Catch
            ' If an error occured which should not normally happen, do at least nothing:
        End Try
    End Sub

#End Region

#Region "Helper Functions"

    ' Changed value is private to this class!
    Private lastChangedTextWindow As EnvDTE.TextWindow
    Private lastChangedLine As Integer
    Private lastChangedColumn As Integer


    Private Function RaiseCaretChangedIfChanged() As Boolean
        Dim hasChanged As Boolean = False
        Try
            ' Do not raise CaretChanged event if current active window is not a code window:
            If Not VsWindowUtil.IsCodeWindow(dte2.ActiveWindow) Then
                Return False
            End If

            ' A code window whose Object is not a TextWindow clears lastChangedTextWindow
            ' below. The next visit to any text window then counts as a change.
            Dim textWnd As EnvDTE.TextWindow = TryCast(dte2.ActiveWindow.Object, EnvDTE.TextWindow)
            If textWnd IsNot Nothing Then

                ' Check if caret has changed, either its line or its column.
                If lastChangedTextWindow Is textWnd Then
                    ' We are on the same window than last time. Check if the caret has changed:
                    If (textWnd.Selection.ActivePoint.Line = lastChangedLine) AndAlso (textWnd.Selection.ActivePoint.VirtualDisplayColumn = lastChangedColumn) Then
                        ' Both line and column are unchanged.
                    Else
                        ' Point is moved.
                        hasChanged = True
                    End If
                Else
                    ' We are on a new window.
                    hasChanged = True
                End If
                ' The column is the display column including virtual space, so a caret placed
                ' past the end of a line is tracked too.
                lastChangedLine = textWnd.Selection.ActivePoint.Line
                lastChangedColumn = textWnd.Selection.ActivePoint.VirtualDisplayColumn

            End If

            ' When the active window is not a code window, the method returns before this
            ' point. Leaving and returning to the same window at the same position therefore
            ' raises nothing.
            lastChangedTextWindow = textWnd

            If hasChanged Then
                ' Notify the subscribers that the caret has changed:
                RaiseEvent CaretChanged(Me, New CaretChangedEventArgs(textWnd.Selection.ActivePoint))
            End If
            ' Any exception while reading the caret returns False and leaves the stored
            ' position as it was.
            Return hasChanged
        Catch
            ' If an error occured which should not normally happen, do at least nothing:
            Return False
        End Try
    End Function

#End Region

#Region "IDisposable Members"

    Public Sub Dispose() Implements System.IDisposable.Dispose
        [Stop]()
    End Sub

#End Region

    Public Delegate Sub CaretChangedEventHandler(ByVal sender As Object, ByVal e As CaretChangedEventArgs)

End Class
