' Stand-in for Visual Studio: the IDE's event sources. Of these only the solution events are
' raised, when a solution opens and closes. Only the members that the project calls do work; every
' other member throws NotImplementedException.

Public Class Events
    Implements EnvDTE.Events
    Implements EnvDTE80.Events2

    Private ReadOnly m_solutionEvents As SolutionEvents

    Friend Sub New(ByVal source As SolutionEvents)
        m_solutionEvents = source
    End Sub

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
            Throw New NotImplementedException()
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
            Throw New NotImplementedException()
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
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property CodeModelEvents(Optional ByVal Reserved As EnvDTE.CodeElement = Nothing) As EnvDTE80.CodeModelEvents Implements EnvDTE80.Events2.CodeModelEvents
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property WindowVisibilityEvents(Optional ByVal WindowFilter As EnvDTE.Window = Nothing) As EnvDTE80.WindowVisibilityEvents Implements EnvDTE80.Events2.WindowVisibilityEvents
        Get
            Throw New NotImplementedException()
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

    Public Event QueryCloseSolution As EnvDTE._dispSolutionEvents_QueryCloseSolutionEventHandler Implements EnvDTE._dispSolutionEvents_Event.QueryCloseSolution

    Public Event Renamed As EnvDTE._dispSolutionEvents_RenamedEventHandler Implements EnvDTE._dispSolutionEvents_Event.Renamed

    Public Event ProjectAdded As EnvDTE._dispSolutionEvents_ProjectAddedEventHandler Implements EnvDTE._dispSolutionEvents_Event.ProjectAdded

    Public Event ProjectRemoved As EnvDTE._dispSolutionEvents_ProjectRemovedEventHandler Implements EnvDTE._dispSolutionEvents_Event.ProjectRemoved

    Public Event ProjectRenamed As EnvDTE._dispSolutionEvents_ProjectRenamedEventHandler Implements EnvDTE._dispSolutionEvents_Event.ProjectRenamed

End Class
