' Stand-in for Visual Studio: its windows. The main window and the Output window are there from
' the start and neither is shown: the main window has no handle, and what is written to an Output
' pane goes to the console. An opened document gets a window, which shows nothing either: its text
' view is a hidden control that takes the focus when the window is activated, as a code editor
' does. A tool window hosts its user control in a plain form of its own, shown while the window is
' visible.
' Only the members that the project calls do work; every other member throws
' NotImplementedException.
Imports System.Windows.Forms

''' <summary>
''' The IDE's windows, 1-based, or found by their kind.
''' </summary>
Public Class Windows
    Implements EnvDTE.Windows
    Implements EnvDTE80.Windows2

    Private ReadOnly m_dte As DTEBase
    Private ReadOnly m_windows As New List(Of Window)

    Friend Sub New(ByVal dte As DTEBase)
        m_dte = dte
        ' Only the main window and the Output window exist from the start, so Item with the kind
        ' of any other standard IDE window, such as Solution Explorer, throws ArgumentException
        ' here, where Visual Studio returns that window.
        m_windows.Add(New Window(Me, EnvDTE.Constants.vsWindowKindMainWindow, "Microsoft Visual Studio", Nothing))
        m_windows.Add(New Window(Me, EnvDTE.Constants.vsWindowKindOutput, "Output", New OutputWindow()))
    End Sub

    ''' <summary>
    ''' Some of the IDE's windows, such as those of one document.
    ''' </summary>
    Friend Sub New(ByVal dte As DTEBase, ByVal windows As IEnumerable(Of Window))
        m_dte = dte
        m_windows.AddRange(windows)
    End Sub

    Friend Function AddWindow(ByVal window As Window) As Window
        m_windows.Add(window)
        m_dte.EventsSource.WindowEventsSource.OnWindowCreated(window)
        Return window
    End Function

    Friend Sub RemoveWindow(ByVal window As Window)
        m_windows.Remove(window)
    End Sub

    Friend ReadOnly Property MainWindow As Window
        Get
            Return m_windows(0)
        End Get
    End Property

    Public Function Item(ByVal index As Object) As EnvDTE.Window Implements EnvDTE.Windows.Item, EnvDTE80.Windows2.Item
        If TypeOf index Is String Then
            Dim found As Window = m_windows.Find(Function(w) String.Equals(w.ObjectKind, CStr(index), StringComparison.OrdinalIgnoreCase))
            If found Is Nothing Then
                Throw New ArgumentException("There is no window of the kind " & CStr(index) & ".")
            End If
            Return found
        End If
        Return m_windows(CInt(index) - 1)
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.Windows.GetEnumerator, EnvDTE80.Windows2.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return m_windows.GetEnumerator()
    End Function

    Public Function CreateToolWindow(ByVal AddInInst As EnvDTE.AddIn, ByVal ProgID As String, ByVal Caption As String, ByVal GuidPosition As String, ByRef DocObj As Object) As EnvDTE.Window Implements EnvDTE.Windows.CreateToolWindow, EnvDTE80.Windows2.CreateToolWindow
        Throw New NotImplementedException()
    End Function

    Public Function CreateLinkedWindowFrame(ByVal Window1 As EnvDTE.Window, ByVal Window2 As EnvDTE.Window, ByVal Link As EnvDTE.vsLinkedWindowType) As EnvDTE.Window Implements EnvDTE.Windows.CreateLinkedWindowFrame, EnvDTE80.Windows2.CreateLinkedWindowFrame
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property Count As Integer Implements EnvDTE.Windows.Count, EnvDTE80.Windows2.Count
        Get
            Return m_windows.Count
        End Get
    End Property

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.Windows.DTE, EnvDTE80.Windows2.DTE
        Get
            Return m_dte
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.DTE Implements EnvDTE.Windows.Parent, EnvDTE80.Windows2.Parent
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    ''' <summary>
    ''' Creates the user control of the class named, from the assembly file named, in a form that
    ''' is shown when the window is made visible; closing the form hides the window.
    ''' </summary>
    Public Function CreateToolWindow2(ByVal Addin As EnvDTE.AddIn, ByVal Assembly As String, ByVal [Class] As String, ByVal Caption As String, ByVal GuidPosition As String, ByRef ControlObject As Object) As EnvDTE.Window Implements EnvDTE80.Windows2.CreateToolWindow2
        Dim control As Control = DirectCast(System.Reflection.Assembly.LoadFrom(Assembly).CreateInstance([Class], False), Control)
        Dim form As New Form()
        form.Text = Caption
        form.ClientSize = control.Size
        control.Dock = DockStyle.Fill
        form.Controls.Add(control)
        ControlObject = control
        Dim window As New Window(Me, GuidPosition, Caption, control, Nothing, form)
        ' Closing a tool window hides it, as in Visual Studio.
        AddHandler form.FormClosing, Sub() m_dte.EventsSource.WindowVisibilityEventsSource.OnWindowHiding(window)
        Return AddWindow(window)
    End Function

End Class

Public Class Window
    Implements EnvDTE.Window

    Private ReadOnly m_collection As Windows
    Private ReadOnly m_objectKind As String
    Private ReadOnly m_caption As String
    Private ReadOnly m_object As Object
    Private ReadOnly m_document As Document
    Private ReadOnly m_form As Form
    Private ReadOnly m_view As Control

    ''' <summary>
    ''' A window; a document's window has the document, a text window over it and its text view, a
    ''' tool window the form that shows it.
    ''' </summary>
    Friend Sub New(ByVal collection As Windows, ByVal objectKind As String, ByVal caption As String, ByVal obj As Object, Optional ByVal document As Document = Nothing, Optional ByVal form As Form = Nothing)
        m_collection = collection
        m_objectKind = objectKind
        m_caption = caption
        m_object = obj
        m_document = document
        m_form = form
        If document IsNot Nothing Then
            m_object = New TextWindow(Me)
            m_view = New Control()
            m_view.CreateControl()
        End If
    End Sub

    ''' <summary>
    ''' For a tool window that is shown: runs the form until the user closes it.
    ''' </summary>
    Friend Sub RunWhileShown()
        If m_form IsNot Nothing AndAlso Not m_form.IsDisposed AndAlso m_form.Visible Then
            Application.Run(m_form)
        End If
    End Sub

    Private ReadOnly Property Owner As DTEBase
        Get
            Return DirectCast(m_collection.DTE, DTEBase)
        End Get
    End Property

    Public Sub SetFocus() Implements EnvDTE.Window.SetFocus
        Throw New NotImplementedException()
    End Sub

    Public Sub SetKind(ByVal eKind As EnvDTE.vsWindowType) Implements EnvDTE.Window.SetKind
        Throw New NotImplementedException()
    End Sub

    Public Sub Detach() Implements EnvDTE.Window.Detach
        Throw New NotImplementedException()
    End Sub

    Public Sub Attach(ByVal lWindowHandle As IntPtr) Implements EnvDTE.Window.Attach
        Throw New NotImplementedException()
    End Sub

    Public Sub Activate() Implements EnvDTE.Window.Activate
        If m_form IsNot Nothing AndAlso m_form.Visible Then
            m_form.Activate()
        End If
        Owner.ActivateWindow(Me)
        If m_view IsNot Nothing Then
            m_view.Focus()
        End If
    End Sub

    Public Sub Close(Optional ByVal SaveChanges As EnvDTE.vsSaveChanges = CType(2, EnvDTE.vsSaveChanges)) Implements EnvDTE.Window.Close
        ' vsSaveChangesPrompt asks nothing here and leaves changes unsaved, as vsSaveChangesNo
        ' does, where Visual Studio asks the user whether to save.
        If m_document IsNot Nothing AndAlso SaveChanges = EnvDTE.vsSaveChanges.vsSaveChangesYes Then
            m_document.Save()
        End If
        Owner.CloseWindow(Me)
        If m_document IsNot Nothing Then
            m_document.Closed()
        End If
        If m_form IsNot Nothing Then
            m_form.Dispose()
        End If
        If m_view IsNot Nothing Then
            m_view.Dispose()
        End If
    End Sub

    Public Sub SetSelectionContainer(ByRef Objects As Object()) Implements EnvDTE.Window.SetSelectionContainer
        Throw New NotImplementedException()
    End Sub

    Public Sub SetTabPicture(ByVal Picture As Object) Implements EnvDTE.Window.SetTabPicture
        ' A window shows no tab here.
    End Sub

    Public ReadOnly Property Collection As EnvDTE.Windows Implements EnvDTE.Window.Collection
        Get
            Return m_collection
        End Get
    End Property

    ''' <summary>
    ''' Only a tool window is ever shown; a document's window counts as visible while it is open.
    ''' </summary>
    Public Property Visible As Boolean Implements EnvDTE.Window.Visible
        Get
            If m_form IsNot Nothing Then
                Return m_form.Visible
            End If
            Return m_document IsNot Nothing
        End Get
        Set(value As Boolean)
            If m_form Is Nothing Then
                Throw New NotImplementedException()
            End If
            If value <> m_form.Visible Then
                m_form.Visible = value
                If value Then
                    Owner.EventsSource.WindowVisibilityEventsSource.OnWindowShowing(Me)
                Else
                    Owner.EventsSource.WindowVisibilityEventsSource.OnWindowHiding(Me)
                End If
            End If
        End Set
    End Property

    Public Property Left As Integer Implements EnvDTE.Window.Left
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Integer)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Top As Integer Implements EnvDTE.Window.Top
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Integer)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Width As Integer Implements EnvDTE.Window.Width
        Get
            If m_form Is Nothing Then
                Throw New NotImplementedException()
            End If
            Return m_form.Width
        End Get
        Set(value As Integer)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Height As Integer Implements EnvDTE.Window.Height
        Get
            If m_form Is Nothing Then
                Throw New NotImplementedException()
            End If
            Return m_form.Height
        End Get
        Set(value As Integer)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property WindowState As EnvDTE.vsWindowState Implements EnvDTE.Window.WindowState
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As EnvDTE.vsWindowState)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property [Type] As EnvDTE.vsWindowType Implements EnvDTE.Window.Type
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property LinkedWindows As EnvDTE.LinkedWindows Implements EnvDTE.Window.LinkedWindows
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property LinkedWindowFrame As EnvDTE.Window Implements EnvDTE.Window.LinkedWindowFrame
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property HWnd As IntPtr Implements EnvDTE.Window.HWnd
        Get
            If m_view IsNot Nothing Then
                Return m_view.Handle
            End If
            Return IntPtr.Zero
        End Get
    End Property

    Public ReadOnly Property Kind As String Implements EnvDTE.Window.Kind
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ObjectKind As String Implements EnvDTE.Window.ObjectKind
        Get
            Return m_objectKind
        End Get
    End Property

    Public ReadOnly Property [Object] As Object Implements EnvDTE.Window.Object
        Get
            Return m_object
        End Get
    End Property

    Public ReadOnly Property DocumentData(Optional ByVal bstrWhichData As String = "") As Object Implements EnvDTE.Window.DocumentData
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ProjectItem As EnvDTE.ProjectItem Implements EnvDTE.Window.ProjectItem
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Project As EnvDTE.Project Implements EnvDTE.Window.Project
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.Window.DTE
        Get
            Return m_collection.DTE
        End Get
    End Property

    Public ReadOnly Property Document As EnvDTE.Document Implements EnvDTE.Window.Document
        Get
            Return m_document
        End Get
    End Property

    Public ReadOnly Property Selection As Object Implements EnvDTE.Window.Selection
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property Linkable As Boolean Implements EnvDTE.Window.Linkable
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Caption As String Implements EnvDTE.Window.Caption
        Get
            Return m_caption
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property IsFloating As Boolean Implements EnvDTE.Window.IsFloating
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property AutoHides As Boolean Implements EnvDTE.Window.AutoHides
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property ContextAttributes As EnvDTE.ContextAttributes Implements EnvDTE.Window.ContextAttributes
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

''' <summary>
''' The text window of a document's window: the document's selection.
''' </summary>
Public Class TextWindow
    Implements EnvDTE.TextWindow

    Private ReadOnly m_window As Window

    Friend Sub New(ByVal window As Window)
        m_window = window
    End Sub

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.TextWindow.DTE
        Get
            Return m_window.DTE
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.Window Implements EnvDTE.TextWindow.Parent
        Get
            Return m_window
        End Get
    End Property

    Public ReadOnly Property Selection As EnvDTE.TextSelection Implements EnvDTE.TextWindow.Selection
        Get
            Return DirectCast(m_window.Document.Selection, EnvDTE.TextSelection)
        End Get
    End Property

    Public ReadOnly Property ActivePane As EnvDTE.TextPane Implements EnvDTE.TextWindow.ActivePane
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Panes As EnvDTE.TextPanes Implements EnvDTE.TextWindow.Panes
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class OutputWindow
    Implements EnvDTE.OutputWindow

    Private ReadOnly m_panes As New OutputWindowPanes()

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.OutputWindow.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.Window Implements EnvDTE.OutputWindow.Parent
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property OutputWindowPanes As EnvDTE.OutputWindowPanes Implements EnvDTE.OutputWindow.OutputWindowPanes
        Get
            Return m_panes
        End Get
    End Property

    Public ReadOnly Property ActivePane As EnvDTE.OutputWindowPane Implements EnvDTE.OutputWindow.ActivePane
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class OutputWindowPanes
    Implements EnvDTE.OutputWindowPanes

    Private ReadOnly m_panes As New List(Of OutputWindowPane)

    Public Function Add(ByVal Name As String) As EnvDTE.OutputWindowPane Implements EnvDTE.OutputWindowPanes.Add
        Dim pane As New OutputWindowPane(Me, Name)
        m_panes.Add(pane)
        Return pane
    End Function

    Public Function Item(ByVal index As Object) As EnvDTE.OutputWindowPane Implements EnvDTE.OutputWindowPanes.Item
        If TypeOf index Is String Then
            Dim found As OutputWindowPane = m_panes.Find(Function(p) String.Equals(p.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
            If found Is Nothing Then
                Throw New ArgumentException("There is no Output pane named " & CStr(index) & ".")
            End If
            Return found
        End If
        Return m_panes(CInt(index) - 1)
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.OutputWindowPanes.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return m_panes.GetEnumerator()
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.OutputWindowPanes.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.OutputWindow Implements EnvDTE.OutputWindowPanes.Parent
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Count As Integer Implements EnvDTE.OutputWindowPanes.Count
        Get
            Return m_panes.Count
        End Get
    End Property

End Class

''' <summary>
''' A pane of the Output window: its text goes to the console.
''' </summary>
Public Class OutputWindowPane
    Implements EnvDTE.OutputWindowPane

    Private ReadOnly m_collection As OutputWindowPanes
    Private ReadOnly m_name As String

    Friend Sub New(ByVal collection As OutputWindowPanes, ByVal name As String)
        m_collection = collection
        m_name = name
    End Sub

    Public Sub OutputString(ByVal Text As String) Implements EnvDTE.OutputWindowPane.OutputString
        Console.Write(Text)
    End Sub

    Public Sub ForceItemsToTaskList() Implements EnvDTE.OutputWindowPane.ForceItemsToTaskList
        Throw New NotImplementedException()
    End Sub

    Public Sub Activate() Implements EnvDTE.OutputWindowPane.Activate
        Throw New NotImplementedException()
    End Sub

    Public Sub Clear() Implements EnvDTE.OutputWindowPane.Clear
        Throw New NotImplementedException()
    End Sub

    Public Sub OutputTaskItemString(ByVal Text As String, ByVal Priority As EnvDTE.vsTaskPriority, ByVal SubCategory As String, ByVal Icon As EnvDTE.vsTaskIcon, ByVal FileName As String, ByVal Line As Integer, ByVal Description As String, Optional ByVal Force As Boolean = True) Implements EnvDTE.OutputWindowPane.OutputTaskItemString
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property Name As String Implements EnvDTE.OutputWindowPane.Name
        Get
            Return m_name
        End Get
    End Property

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.OutputWindowPane.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Collection As EnvDTE.OutputWindowPanes Implements EnvDTE.OutputWindowPane.Collection
        Get
            Return m_collection
        End Get
    End Property

    Public ReadOnly Property Guid As String Implements EnvDTE.OutputWindowPane.Guid
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property TextDocument As EnvDTE.TextDocument Implements EnvDTE.OutputWindowPane.TextDocument
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class
