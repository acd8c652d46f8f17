' Stand-in for Visual Studio: the IDE's event sources. The solution events are raised when a
' solution opens and closes, the window events when a window is created, activated, shown,
' hidden or closed. Only the members that the project calls do work; every other member throws
' NotImplementedException.

Public Class Events
    Implements EnvDTE.Events
    Implements EnvDTE80.Events2

    Private ReadOnly m_solutionEvents As SolutionEvents
    Private ReadOnly m_windowEvents As New Global.VisualStudio.WindowEvents()
    Private ReadOnly m_windowVisibilityEvents As New Global.VisualStudio.WindowVisibilityEvents()
    Private ReadOnly m_dteEvents As New Global.VisualStudio.DTEEvents()
    Private ReadOnly m_textDocumentKeyPressEvents As New Global.VisualStudio.TextDocumentKeyPressEvents()

    Friend Sub New(ByVal source As SolutionEvents)
        m_solutionEvents = source
    End Sub

    Friend ReadOnly Property WindowEventsSource As Global.VisualStudio.WindowEvents
        Get
            Return m_windowEvents
        End Get
    End Property

    Friend ReadOnly Property WindowVisibilityEventsSource As Global.VisualStudio.WindowVisibilityEvents
        Get
            Return m_windowVisibilityEvents
        End Get
    End Property

    Public Function GetObject(ByVal Name As String) As Object Implements EnvDTE.Events.GetObject, EnvDTE80.Events2.GetObject
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property CommandBarEvents(ByVal CommandBarControl As Object) As EnvDTE.CommandBarEvents Implements EnvDTE.Events.CommandBarEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property CommandEvents(Optional ByVal Guid As String = "{00000000-0000-0000-0000-000000000000}", Optional ByVal ID As Integer = 0) As EnvDTE.CommandEvents Implements EnvDTE.Events.CommandEvents, EnvDTE80.Events2.CommandEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property SelectionEvents As EnvDTE.SelectionEvents Implements EnvDTE.Events.SelectionEvents, EnvDTE80.Events2.SelectionEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property SolutionEvents As EnvDTE.SolutionEvents Implements EnvDTE.Events.SolutionEvents, EnvDTE80.Events2.SolutionEvents
        Get
            Return m_solutionEvents
        End Get
    End Property

    Public ReadOnly Property BuildEvents As EnvDTE.BuildEvents Implements EnvDTE.Events.BuildEvents, EnvDTE80.Events2.BuildEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property WindowEvents(Optional ByVal WindowFilter As EnvDTE.Window = Nothing) As EnvDTE.WindowEvents Implements EnvDTE.Events.WindowEvents, EnvDTE80.Events2.WindowEvents
        Get
            ' Only the events of all windows are served, not those of one window.
            If WindowFilter IsNot Nothing Then
                Throw New NotImplementedException()
            End If
            Return m_windowEvents
        End Get
    End Property

    Public ReadOnly Property OutputWindowEvents(Optional ByVal Pane As String = "") As EnvDTE.OutputWindowEvents Implements EnvDTE.Events.OutputWindowEvents, EnvDTE80.Events2.OutputWindowEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property FindEvents As EnvDTE.FindEvents Implements EnvDTE.Events.FindEvents, EnvDTE80.Events2.FindEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property TaskListEvents(Optional ByVal Filter As String = "") As EnvDTE.TaskListEvents Implements EnvDTE.Events.TaskListEvents, EnvDTE80.Events2.TaskListEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property DTEEvents As EnvDTE.DTEEvents Implements EnvDTE.Events.DTEEvents, EnvDTE80.Events2.DTEEvents
        Get
            Return m_dteEvents
        End Get
    End Property

    Public ReadOnly Property DocumentEvents(Optional ByVal Document As EnvDTE.Document = Nothing) As EnvDTE.DocumentEvents Implements EnvDTE.Events.DocumentEvents, EnvDTE80.Events2.DocumentEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property SolutionItemsEvents As EnvDTE.ProjectItemsEvents Implements EnvDTE.Events.SolutionItemsEvents, EnvDTE80.Events2.SolutionItemsEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property MiscFilesEvents As EnvDTE.ProjectItemsEvents Implements EnvDTE.Events.MiscFilesEvents, EnvDTE80.Events2.MiscFilesEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property DebuggerEvents As EnvDTE.DebuggerEvents Implements EnvDTE.Events.DebuggerEvents, EnvDTE80.Events2.DebuggerEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property TextEditorEvents(Optional ByVal TextDocumentFilter As EnvDTE.TextDocument = Nothing) As EnvDTE.TextEditorEvents Implements EnvDTE.Events.TextEditorEvents, EnvDTE80.Events2.TextEditorEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Private ReadOnly Property CommandBarEvents_Events2(ByVal CommandBarControl As Object) As Object Implements EnvDTE80.Events2.CommandBarEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ProjectItemsEvents As EnvDTE.ProjectItemsEvents Implements EnvDTE80.Events2.ProjectItemsEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ProjectsEvents As EnvDTE.ProjectsEvents Implements EnvDTE80.Events2.ProjectsEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property TextDocumentKeyPressEvents(Optional ByVal TextDocument As EnvDTE.TextDocument = Nothing) As EnvDTE80.TextDocumentKeyPressEvents Implements EnvDTE80.Events2.TextDocumentKeyPressEvents
        Get
            If TextDocument IsNot Nothing Then
                Throw New NotImplementedException()
            End If
            Return m_textDocumentKeyPressEvents
        End Get
    End Property

    Public ReadOnly Property CodeModelEvents(Optional ByVal Reserved As EnvDTE.CodeElement = Nothing) As EnvDTE80.CodeModelEvents Implements EnvDTE80.Events2.CodeModelEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property WindowVisibilityEvents(Optional ByVal WindowFilter As EnvDTE.Window = Nothing) As EnvDTE80.WindowVisibilityEvents Implements EnvDTE80.Events2.WindowVisibilityEvents
        Get
            If WindowFilter IsNot Nothing Then
                Throw New NotImplementedException()
            End If
            Return m_windowVisibilityEvents
        End Get
    End Property

    Public ReadOnly Property DebuggerProcessEvents As EnvDTE80.DebuggerProcessEvents Implements EnvDTE80.Events2.DebuggerProcessEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property DebuggerExpressionEvaluationEvents As EnvDTE80.DebuggerExpressionEvaluationEvents Implements EnvDTE80.Events2.DebuggerExpressionEvaluationEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property PublishEvents As EnvDTE80.PublishEvents Implements EnvDTE80.Events2.PublishEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

''' <summary>
''' Raised by the Solution when it opens and closes.
''' </summary>
Public Class SolutionEvents
    Implements EnvDTE.SolutionEvents

    Friend Sub OnOpened()
        RaiseEvent Opened()
    End Sub

    Friend Sub OnBeforeClosing()
        RaiseEvent BeforeClosing()
    End Sub

    Friend Sub OnAfterClosing()
        RaiseEvent AfterClosing()
    End Sub

    Public Event Opened As EnvDTE._dispSolutionEvents_OpenedEventHandler Implements EnvDTE._dispSolutionEvents_Event.Opened

    Public Event BeforeClosing As EnvDTE._dispSolutionEvents_BeforeClosingEventHandler Implements EnvDTE._dispSolutionEvents_Event.BeforeClosing

    Public Event AfterClosing As EnvDTE._dispSolutionEvents_AfterClosingEventHandler Implements EnvDTE._dispSolutionEvents_Event.AfterClosing

    ''' <summary>
    ''' This event is never raised here. Visual Studio raises it before a solution closes so that a
    ''' handler can cancel the close.
    ''' </summary>
    Public Event QueryCloseSolution As EnvDTE._dispSolutionEvents_QueryCloseSolutionEventHandler Implements EnvDTE._dispSolutionEvents_Event.QueryCloseSolution

    ''' <summary>
    ''' Renamed and the three project events below are never raised by this stub, whatever happens
    ''' to the solution. Visual Studio raises each one as the change occurs.
    ''' </summary>
    Public Event Renamed As EnvDTE._dispSolutionEvents_RenamedEventHandler Implements EnvDTE._dispSolutionEvents_Event.Renamed

    Public Event ProjectAdded As EnvDTE._dispSolutionEvents_ProjectAddedEventHandler Implements EnvDTE._dispSolutionEvents_Event.ProjectAdded

    Public Event ProjectRemoved As EnvDTE._dispSolutionEvents_ProjectRemovedEventHandler Implements EnvDTE._dispSolutionEvents_Event.ProjectRemoved

    Public Event ProjectRenamed As EnvDTE._dispSolutionEvents_ProjectRenamedEventHandler Implements EnvDTE._dispSolutionEvents_Event.ProjectRenamed

End Class

''' <summary>
''' Raised when a window is created, activated or closed; no window is ever moved here.
''' </summary>
Public Class WindowEvents
    Implements EnvDTE.WindowEvents

    Public Event WindowClosing As EnvDTE._dispWindowEvents_WindowClosingEventHandler Implements EnvDTE._dispWindowEvents_Event.WindowClosing

    Public Event WindowMoved As EnvDTE._dispWindowEvents_WindowMovedEventHandler Implements EnvDTE._dispWindowEvents_Event.WindowMoved

    Public Event WindowActivated As EnvDTE._dispWindowEvents_WindowActivatedEventHandler Implements EnvDTE._dispWindowEvents_Event.WindowActivated

    Public Event WindowCreated As EnvDTE._dispWindowEvents_WindowCreatedEventHandler Implements EnvDTE._dispWindowEvents_Event.WindowCreated

    Friend Sub OnWindowCreated(ByVal window As EnvDTE.Window)
        RaiseEvent WindowCreated(window)
    End Sub

    Friend Sub OnWindowActivated(ByVal gotFocus As EnvDTE.Window, ByVal lostFocus As EnvDTE.Window)
        RaiseEvent WindowActivated(gotFocus, lostFocus)
    End Sub

    Friend Sub OnWindowClosing(ByVal window As EnvDTE.Window)
        RaiseEvent WindowClosing(window)
    End Sub

End Class

''' <summary>
''' Raised when a tool window is shown or hidden.
''' </summary>
Public Class WindowVisibilityEvents
    Implements EnvDTE80.WindowVisibilityEvents

    Public Event WindowHiding As EnvDTE80._dispWindowVisibilityEvents_WindowHidingEventHandler Implements EnvDTE80._dispWindowVisibilityEvents_Event.WindowHiding

    Public Event WindowShowing As EnvDTE80._dispWindowVisibilityEvents_WindowShowingEventHandler Implements EnvDTE80._dispWindowVisibilityEvents_Event.WindowShowing

    Friend Sub OnWindowShowing(ByVal window As EnvDTE.Window)
        RaiseEvent WindowShowing(window)
    End Sub

    Friend Sub OnWindowHiding(ByVal window As EnvDTE.Window)
        RaiseEvent WindowHiding(window)
    End Sub

End Class

''' <summary>
''' The IDE's own events. None is raised: the IDE stays in design mode and runs no macros.
''' </summary>
Public Class DTEEvents
    Implements EnvDTE.DTEEvents

    ''' <summary>
    ''' This event is never raised here. Visual Studio raises it once its startup is complete, so an
    ''' add-in's handler for it gets no call.
    ''' </summary>
    Public Event OnStartupComplete As EnvDTE._dispDTEEvents_OnStartupCompleteEventHandler Implements EnvDTE._dispDTEEvents_Event.OnStartupComplete

    ''' <summary>
    ''' This event is never raised here, not even by Quit. Visual Studio raises it when the IDE
    ''' begins to shut down.
    ''' </summary>
    Public Event OnBeginShutdown As EnvDTE._dispDTEEvents_OnBeginShutdownEventHandler Implements EnvDTE._dispDTEEvents_Event.OnBeginShutdown

    Public Event ModeChanged As EnvDTE._dispDTEEvents_ModeChangedEventHandler Implements EnvDTE._dispDTEEvents_Event.ModeChanged

    Public Event OnMacrosRuntimeReset As EnvDTE._dispDTEEvents_OnMacrosRuntimeResetEventHandler Implements EnvDTE._dispDTEEvents_Event.OnMacrosRuntimeReset

End Class

''' <summary>
''' Key presses in the text editor. None is raised: no one types in a document here.
''' </summary>
Public Class TextDocumentKeyPressEvents
    Implements EnvDTE80.TextDocumentKeyPressEvents

    Public Event BeforeKeyPress As EnvDTE80._dispTextDocumentKeyPressEvents_BeforeKeyPressEventHandler Implements EnvDTE80._dispTextDocumentKeyPressEvents_Event.BeforeKeyPress

    Public Event AfterKeyPress As EnvDTE80._dispTextDocumentKeyPressEvents_AfterKeyPressEventHandler Implements EnvDTE80._dispTextDocumentKeyPressEvents_Event.AfterKeyPress

End Class
