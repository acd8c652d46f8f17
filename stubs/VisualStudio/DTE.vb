' Stand-in for Visual Studio: the automation model's root object (DTE) that the project's programs
' create through CreateObject with a ProgID (VisualStudio.DTE, VisualStudio.DTE.7 ... .14.0). It
' loads the add-in that lies beside it, runs the add-in's commands and disconnects it on Quit. It
' opens documents in windows that show nothing, keeps the active window and document, and serves
' the solution and type services (Services.vb) as a service provider.
' Only the members that the project calls do work; every other member throws
' NotImplementedException.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Extensibility

''' <summary>
''' One instance of the IDE, with no window of its own. The classes after it give it its ProgIDs,
''' one version each.
''' </summary>
Public MustInherit Class DTEBase
    Implements EnvDTE.DTE
    Implements EnvDTE80.DTE2
    Implements Microsoft.VisualStudio.OLE.Interop.IServiceProvider

    ' The add-in loaded at start: its assembly beside this program and its connect class, whose
    ' name is also its ProgID.
    Private Const AddInAssemblyFile As String = "ZalnolorVSdocman.dll"
    Private Const AddInProgID As String = "Zalnolor.VSdocman.Connect"

    Private ReadOnly m_version As String
    Private ReadOnly m_solution As Solution
    Private ReadOnly m_commands As New Commands()
    Private ReadOnly m_globals As New Globals()
    Private ReadOnly m_events As Events
    Private ReadOnly m_windows As Windows
    Private ReadOnly m_statusBar As New StatusBar()
    Private ReadOnly m_sourceControl As New SourceControl()
    Private ReadOnly m_undoContext As New UndoContext()
    Private ReadOnly m_documents As Documents
    Private m_activeWindow As Window = Nothing
    Private m_activeDocument As Document = Nothing
    Private m_addIn As AddIn = Nothing
    Private m_suppressUI As Boolean = False
    Private m_userControl As Boolean = False

    ''' <param name="userControl">True when a person started the IDE, as the add-in sees at once.</param>
    Protected Sub New(ByVal version As String, Optional ByVal userControl As Boolean = False)
        m_version = version
        m_userControl = userControl
        Dim solutionEvents As New SolutionEvents()
        m_events = New Events(solutionEvents)
        m_solution = New Solution(Me, solutionEvents)
        m_windows = New Windows(Me)
        m_documents = New Documents(Me)
        EnsureDisplay()
        LoadAddIn()
    End Sub

    ''' <summary>
    ''' Visual Studio always runs on a screen, and the add-in's forms need one. Where no display is
    ''' set, as in an unattended run on this machine, the stand-in starts a virtual one (Xvfb) for
    ''' its process and stops it when the process ends.
    ''' </summary>
    Private Shared Sub EnsureDisplay()
        If Environment.OSVersion.Platform <> PlatformID.Unix OrElse Not String.IsNullOrEmpty(Environment.GetEnvironmentVariable("DISPLAY")) Then Return
        Try
            Dim info As New ProcessStartInfo("Xvfb", "-displayfd 1 -nolisten tcp")
            info.UseShellExecute = False
            info.RedirectStandardOutput = True
            Dim server As Process = Process.Start(info)
            Environment.SetEnvironmentVariable("DISPLAY", ":" & server.StandardOutput.ReadLine().Trim())
            AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() server.Kill()
        Catch ex As Exception
            Console.WriteLine("No display for the add-in's windows: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the add-in as Visual Studio does at start: creates its connect class and calls
    ''' OnConnection. Without its assembly beside this program no add-in is loaded. One that fails
    ''' to load is reported, and the IDE goes on without it.
    ''' </summary>
    Private Sub LoadAddIn()
        Dim assemblyFile As String = Path.Combine(Path.GetDirectoryName(GetType(DTEBase).Assembly.Location), AddInAssemblyFile)
        If Not File.Exists(assemblyFile) Then Return

        Try
            ' Only this one add-in is loaded, found by its file name beside the stub's own
            ' assembly, and no registration is read. Visual Studio finds add-ins through their
            ' .AddIn files or registry entries and follows their load settings.
            Dim connect As Object = Activator.CreateInstance(Assembly.LoadFrom(assemblyFile).GetType(AddInProgID, True))
            m_addIn = New AddIn(Me, AddInProgID, connect)
            Dim custom As Array = New Object() {}
            ' Only OnConnection is called at start. For an add-in loaded at startup, Visual Studio
            ' then calls OnAddInsUpdate and OnStartupComplete. This stub calls neither, so setup
            ' that the add-in does there never runs here.
            CType(connect, IDTExtensibility2).OnConnection(Me, ext_ConnectMode.ext_cm_Startup, m_addIn, custom)
        Catch ex As Exception
            Console.WriteLine("The add-in " & AddInProgID & " failed to load: " & ex.Message)
            m_addIn = Nothing
        End Try
    End Sub

    Public Sub Quit() Implements EnvDTE.DTE.Quit, EnvDTE80.DTE2.Quit
        ' Closing the solution first lets the add-in see it close. A second Quit finds nothing left.
        m_solution.Close()
        If m_addIn IsNot Nothing Then
            Dim custom As Array = New Object() {}
            ' When Visual Studio shuts down, it calls the add-in's OnBeginShutdown before
            ' OnDisconnection. This stub skips OnBeginShutdown and raises no
            ' DTEEvents.OnBeginShutdown either.
            CType(m_addIn.Object, IDTExtensibility2).OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
            m_addIn = Nothing
        End If
    End Sub

    Friend ReadOnly Property EventsSource As Events
        Get
            Return m_events
        End Get
    End Property

    ''' <summary>
    ''' Makes a window the active one; a document's window makes its document the active one.
    ''' </summary>
    Friend Sub ActivateWindow(ByVal window As Window)
        Dim previous As EnvDTE.Window = ActiveWindow
        m_activeWindow = window
        If window.Document IsNot Nothing Then
            m_activeDocument = DirectCast(window.Document, Document)
        End If
        m_events.WindowEventsSource.OnWindowActivated(window, previous)
    End Sub

    ''' <summary>
    ''' Lets the user work in the tool windows that are shown, until each is closed.
    ''' </summary>
    Friend Sub ShowToolWindows()
        For Each window As Window In m_windows.Cast(Of Window)().ToList()
            window.RunWhileShown()
        Next
    End Sub

    Friend Sub CloseWindow(ByVal window As Window)
        m_events.WindowEventsSource.OnWindowClosing(window)
        m_windows.RemoveWindow(window)
        If window Is m_activeWindow Then
            m_activeWindow = Nothing
        End If
        If window.Document IsNot Nothing Then
            m_documents.Remove(DirectCast(window.Document, Document))
            If window.Document Is m_activeDocument Then
                m_activeDocument = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' The IDE's services by their GUID: the solution and the type service; no other is there.
    ''' </summary>
    Public Function QueryService(ByRef guidService As Guid, ByRef riid As Guid, ByRef ppvObject As IntPtr) As Integer Implements Microsoft.VisualStudio.OLE.Interop.IServiceProvider.QueryService
        Dim service As Object = Nothing
        If guidService = GetType(Microsoft.VisualStudio.Shell.Interop.SVsSolution).GUID Then
            service = New SolutionService(m_solution)
        ElseIf guidService = GetType(Microsoft.VisualStudio.Shell.Design.DynamicTypeService).GUID Then
            service = TypeService.Create()
        End If
        If service Is Nothing Then
            ppvObject = IntPtr.Zero
            Return &H80004002 ' E_NOINTERFACE
        End If
        ' The riid argument is ignored, and the pointer returned is always the service's IUnknown.
        ' A COM service provider such as Visual Studio returns the interface that riid asks for.
        ppvObject = Marshal.GetIUnknownForObject(service)
        Return 0
    End Function

    Public Function GetObject(ByVal Name As String) As Object Implements EnvDTE.DTE.GetObject, EnvDTE80.DTE2.GetObject
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Opens a file in a window and activates it, whatever the view asked for. A file of the
    ''' solution opens as the document of its project item.
    ''' </summary>
    Public Function OpenFile(ByVal ViewKind As String, ByVal FileName As String) As EnvDTE.Window Implements EnvDTE.DTE.OpenFile, EnvDTE80.DTE2.OpenFile
        Dim fullName As String = Path.GetFullPath(LocalPath(FileName))
        Dim item As ProjectItem = m_solution.FindItem(fullName)
        Dim document As Document = If(item IsNot Nothing, item.GetDocument(), New Document(Me, Nothing, fullName))
        Dim window As Window = document.Open(m_windows)
        m_documents.Add(document)
        window.Activate()
        Return window
    End Function

    Public Sub ExecuteCommand(ByVal CommandName As String, Optional ByVal CommandArgs As String = "") Implements EnvDTE.DTE.ExecuteCommand, EnvDTE80.DTE2.ExecuteCommand
        ' An unknown name fails in Commands.Item. A command whose add-in isn't loaded can't run.
        Dim command As EnvDTE.Command = m_commands.Item(CommandName)
        ' Only the loaded add-in's own commands run, matched by its ProgID followed by a dot.
        ' Built-in commands such as File.SaveAll, which Visual Studio runs itself, never run here.
        If m_addIn Is Nothing OrElse Not command.Name.StartsWith(m_addIn.ProgID & ".") Then
            Throw New ArgumentException("Command """ & CommandName & """ is not available.")
        End If
        Dim variantIn As Object = CommandArgs
        Dim variantOut As Object = Nothing
        Dim handled As Boolean = False
        ' Exec is called at once, with no QueryStatus call first, and the output value and handled
        ' flag it gives back are dropped. Visual Studio asks QueryStatus first and refuses a
        ' command that is not enabled.
        CType(m_addIn.Object, EnvDTE.IDTCommandTarget).Exec(command.Name, EnvDTE.vsCommandExecOption.vsCommandExecOptionDoDefault, variantIn, variantOut, handled)
    End Sub

    Public Function LaunchWizard(ByVal VSZFile As String, ByRef ContextParams As Object()) As EnvDTE.wizardResult Implements EnvDTE.DTE.LaunchWizard, EnvDTE80.DTE2.LaunchWizard
        Throw New NotImplementedException()
    End Function

    Public Function SatelliteDllPath(ByVal Path As String, ByVal Name As String) As String Implements EnvDTE.DTE.SatelliteDllPath, EnvDTE80.DTE2.SatelliteDllPath
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property Name As String Implements EnvDTE.DTE.Name, EnvDTE80.DTE2.Name
        Get
            Return "Microsoft Visual Studio"
        End Get
    End Property

    Public ReadOnly Property FileName As String Implements EnvDTE.DTE.FileName, EnvDTE80.DTE2.FileName
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Version As String Implements EnvDTE.DTE.Version, EnvDTE80.DTE2.Version
        Get
            Return m_version
        End Get
    End Property

    Public ReadOnly Property CommandBars As Object Implements EnvDTE.DTE.CommandBars, EnvDTE80.DTE2.CommandBars
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Windows As EnvDTE.Windows Implements EnvDTE.DTE.Windows, EnvDTE80.DTE2.Windows
        Get
            Return m_windows
        End Get
    End Property

    Public ReadOnly Property Events As EnvDTE.Events Implements EnvDTE.DTE.Events, EnvDTE80.DTE2.Events
        Get
            Return m_events
        End Get
    End Property

    Public ReadOnly Property AddIns As EnvDTE.AddIns Implements EnvDTE.DTE.AddIns, EnvDTE80.DTE2.AddIns
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property MainWindow As EnvDTE.Window Implements EnvDTE.DTE.MainWindow, EnvDTE80.DTE2.MainWindow
        Get
            Return m_windows.MainWindow
        End Get
    End Property

    Public ReadOnly Property ActiveWindow As EnvDTE.Window Implements EnvDTE.DTE.ActiveWindow, EnvDTE80.DTE2.ActiveWindow
        Get
            Return If(m_activeWindow, m_windows.MainWindow)
        End Get
    End Property

    Public Property DisplayMode As EnvDTE.vsDisplay Implements EnvDTE.DTE.DisplayMode, EnvDTE80.DTE2.DisplayMode
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As EnvDTE.vsDisplay)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Solution As EnvDTE.Solution Implements EnvDTE.DTE.Solution, EnvDTE80.DTE2.Solution
        Get
            Return m_solution
        End Get
    End Property

    Public ReadOnly Property Commands As EnvDTE.Commands Implements EnvDTE.DTE.Commands, EnvDTE80.DTE2.Commands
        Get
            Return m_commands
        End Get
    End Property

    Public ReadOnly Property Properties(ByVal Category As String, ByVal Page As String) As EnvDTE.Properties Implements EnvDTE.DTE.Properties, EnvDTE80.DTE2.Properties
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property SelectedItems As EnvDTE.SelectedItems Implements EnvDTE.DTE.SelectedItems, EnvDTE80.DTE2.SelectedItems
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property CommandLineArguments As String Implements EnvDTE.DTE.CommandLineArguments, EnvDTE80.DTE2.CommandLineArguments
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsOpenFile(ByVal ViewKind As String, ByVal FileName As String) As Boolean Implements EnvDTE.DTE.IsOpenFile, EnvDTE80.DTE2.IsOpenFile
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.DTE.DTE, EnvDTE80.DTE2.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property LocaleID As Integer Implements EnvDTE.DTE.LocaleID, EnvDTE80.DTE2.LocaleID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property WindowConfigurations As EnvDTE.WindowConfigurations Implements EnvDTE.DTE.WindowConfigurations, EnvDTE80.DTE2.WindowConfigurations
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Documents As EnvDTE.Documents Implements EnvDTE.DTE.Documents, EnvDTE80.DTE2.Documents
        Get
            Return m_documents
        End Get
    End Property

    Public ReadOnly Property ActiveDocument As EnvDTE.Document Implements EnvDTE.DTE.ActiveDocument, EnvDTE80.DTE2.ActiveDocument
        Get
            Return m_activeDocument
        End Get
    End Property

    Public ReadOnly Property Globals As EnvDTE.Globals Implements EnvDTE.DTE.Globals, EnvDTE80.DTE2.Globals
        Get
            Return m_globals
        End Get
    End Property

    Public ReadOnly Property StatusBar As EnvDTE.StatusBar Implements EnvDTE.DTE.StatusBar, EnvDTE80.DTE2.StatusBar
        Get
            Return m_statusBar
        End Get
    End Property

    Public ReadOnly Property FullName As String Implements EnvDTE.DTE.FullName, EnvDTE80.DTE2.FullName
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property UserControl As Boolean Implements EnvDTE.DTE.UserControl, EnvDTE80.DTE2.UserControl
        Get
            Return m_userControl
        End Get
        Set(value As Boolean)
            m_userControl = value
        End Set
    End Property

    Public ReadOnly Property ObjectExtenders As EnvDTE.ObjectExtenders Implements EnvDTE.DTE.ObjectExtenders, EnvDTE80.DTE2.ObjectExtenders
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Find As EnvDTE.Find Implements EnvDTE.DTE.Find, EnvDTE80.DTE2.Find
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Mode As EnvDTE.vsIDEMode Implements EnvDTE.DTE.Mode, EnvDTE80.DTE2.Mode
        Get
            ' This is a fixed value. Visual Studio reports vsIDEModeDebug while it is debugging,
            ' which this stub never does.
            Return EnvDTE.vsIDEMode.vsIDEModeDesign
        End Get
    End Property

    Public ReadOnly Property ItemOperations As EnvDTE.ItemOperations Implements EnvDTE.DTE.ItemOperations, EnvDTE80.DTE2.ItemOperations
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property UndoContext As EnvDTE.UndoContext Implements EnvDTE.DTE.UndoContext, EnvDTE80.DTE2.UndoContext
        Get
            Return m_undoContext
        End Get
    End Property

    Public ReadOnly Property Macros As EnvDTE.Macros Implements EnvDTE.DTE.Macros, EnvDTE80.DTE2.Macros
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ActiveSolutionProjects As Object Implements EnvDTE.DTE.ActiveSolutionProjects, EnvDTE80.DTE2.ActiveSolutionProjects
        Get
            ' Solution Explorer has the active document's project selected, or, once a solution
            ' opens, its first project (the startup project).
            If m_activeDocument IsNot Nothing Then Return New Object() {m_activeDocument.ProjectItem.ContainingProject}
            For Each project As EnvDTE.Project In m_solution.Projects
                If project.Kind <> EnvDTE80.ProjectKinds.vsProjectKindSolutionFolder Then Return New Object() {project}
            Next
            Return New Object() {}
        End Get
    End Property

    Public ReadOnly Property MacrosIDE As EnvDTE.DTE Implements EnvDTE.DTE.MacrosIDE, EnvDTE80.DTE2.MacrosIDE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property RegistryRoot As String Implements EnvDTE.DTE.RegistryRoot, EnvDTE80.DTE2.RegistryRoot
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Application As EnvDTE.DTE Implements EnvDTE.DTE.Application, EnvDTE80.DTE2.Application
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ContextAttributes As EnvDTE.ContextAttributes Implements EnvDTE.DTE.ContextAttributes, EnvDTE80.DTE2.ContextAttributes
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property SourceControl As EnvDTE.SourceControl Implements EnvDTE.DTE.SourceControl, EnvDTE80.DTE2.SourceControl
        Get
            Return m_sourceControl
        End Get
    End Property

    Public Property SuppressUI As Boolean Implements EnvDTE.DTE.SuppressUI, EnvDTE80.DTE2.SuppressUI
        Get
            Return m_suppressUI
        End Get
        Set(value As Boolean)
            m_suppressUI = value
        End Set
    End Property

    Public ReadOnly Property Debugger As EnvDTE.Debugger Implements EnvDTE.DTE.Debugger, EnvDTE80.DTE2.Debugger
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Edition As String Implements EnvDTE.DTE.Edition, EnvDTE80.DTE2.Edition
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Function GetThemeColor(ByVal Element As EnvDTE80.vsThemeColors) As UInteger Implements EnvDTE80.DTE2.GetThemeColor
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property ToolWindows As EnvDTE80.ToolWindows Implements EnvDTE80.DTE2.ToolWindows
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class
''' <summary>
''' The version-independent ProgID, which starts the latest version: here 2015.
''' </summary>
<ProgId("VisualStudio.DTE")> _
Public Class DTELatest
    Inherits DTEBase

    Public Sub New()
        MyBase.New("14.0")
    End Sub

    Friend Sub New(ByVal userControl As Boolean)
        MyBase.New("14.0", userControl)
    End Sub
End Class

<ProgId("VisualStudio.DTE.7")> _
Public Class DTE7
    Inherits DTEBase

    Public Sub New()
        MyBase.New("7.00")
    End Sub
End Class

<ProgId("VisualStudio.DTE.7.1")> _
Public Class DTE71
    Inherits DTEBase

    Public Sub New()
        MyBase.New("7.10")
    End Sub
End Class

<ProgId("VisualStudio.DTE.8.0")> _
Public Class DTE8
    Inherits DTEBase

    Public Sub New()
        MyBase.New("8.0")
    End Sub
End Class

<ProgId("VisualStudio.DTE.9.0")> _
Public Class DTE9
    Inherits DTEBase

    Public Sub New()
        MyBase.New("9.0")
    End Sub
End Class

<ProgId("VisualStudio.DTE.10.0")> _
Public Class DTE10
    Inherits DTEBase

    Public Sub New()
        MyBase.New("10.0")
    End Sub
End Class

<ProgId("VisualStudio.DTE.11.0")> _
Public Class DTE11
    Inherits DTEBase

    Public Sub New()
        MyBase.New("11.0")
    End Sub
End Class

<ProgId("VisualStudio.DTE.12.0")> _
Public Class DTE12
    Inherits DTEBase

    Public Sub New()
        MyBase.New("12.0")
    End Sub
End Class

<ProgId("VisualStudio.DTE.14.0")> _
Public Class DTE14
    Inherits DTEBase

    Public Sub New()
        MyBase.New("14.0")
    End Sub
End Class
