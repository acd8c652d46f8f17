Imports System.Runtime.InteropServices
Imports EnvDTE
Imports EnvDTE80
Imports Extensibility

''' <summary>
''' The add-in class that Visual Studio loads. It joins the host to the VSdocmanDispatcher: the
''' dispatcher's GUI mode and command-line connector, one command per dispatcher action, and the
''' solution events the dispatcher handles.
''' </summary>
<ComVisible(True), ProgId("Zalnolor.VSdocman.Connect")> _
Public Class Connect
    Implements IDTExtensibility2
    Implements IDTCommandTarget

    ' Visual Studio names an add-in's commands after its ProgID.
    Private Const CommandPrefix As String = "Zalnolor.VSdocman.Connect."

    Private _dte As DTE2
    Private _dispatcher As VSdocmanDispatcher
    ''' <summary>
    ''' Assigning this WithEvents field binds the Handles clauses below. Holding the reference in a
    ''' field keeps the EnvDTE event source alive, and setting it to Nothing detaches them.
    ''' </summary>
    Private WithEvents _solutionEvents As SolutionEvents

    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As ext_ConnectMode, ByVal addInInst As Object, ByRef custom As Array) Implements IDTExtensibility2.OnConnection
        _dte = CType(application, DTE2)
        Dim addIn As AddIn = CType(addInInst, AddIn)
        ' The dispatcher's GUI mode is set up before the welcome screen, so that screen can rely
        ' on it.
        _dispatcher = VSdocmanDispatcher.GetDispatcher(_dte)
        _dispatcher.InitializeGuiMode(New ToolWindowProvider(addIn))
        ' The welcome screen is modal, so it is shown only to a user, never in an unattended run.
        If _dte.UserControl Then _dispatcher.FirstTimeUseAction()
        ' The host's Globals publishes the dispatcher's connector under the name
        ' "VSdocmanConnector", so code outside the add-in can look it up.
        _dte.Globals.VariableValue("VSdocmanConnector") = _dispatcher.CmdLineConnector

        AddCommand(addIn, "OpenVSdocman", "VSdocman...", "Opens VSdocman for the active project", "OpenVSdocman")
        AddCommand(addIn, "AddXmlComment", "Add XML comment", "Adds an XML comment to the member at the caret", "AddXmlComment")
        AddCommand(addIn, "AddDescriptionAttribute", "Add Description attribute", "Adds a Description attribute made from the member's summary", "AddDescriptionAttribute")
        AddCommand(addIn, "ShowCommentEditor", "Comment Editor", "Edits the XML comment of the member at the caret", "ShowCommentEditor")

        ' Events are hooked last, after the dispatcher and commands are ready for the handlers to
        ' call.
        _solutionEvents = _dte.Events.SolutionEvents
    End Sub

    ''' <summary>
    ''' Registers the command once; the host keeps it between sessions. Its button face comes from
    ''' the add-in's resources where the host has a command bar for it.
    ''' </summary>
    Private Sub AddCommand(ByVal addIn As AddIn, ByVal name As String, ByVal text As String, ByVal tooltip As String, ByVal imageName As String)
        ' Commands.Item throws for an unknown name. The lookup is therefore wrapped, and a Nothing
        ' result means the command must be created.
        Dim command As Command = Nothing
        Try
            command = _dte.Commands.Item(CommandPrefix & name)
        Catch
        End Try
        If command Is Nothing Then
            Dim contextGuids As Object() = New Object() {}
            ' Status Supported (1) plus Enabled (2) gives 3, the same state QueryStatus reports.
            command = CType(_dte.Commands, Commands2).AddNamedCommand2(addIn, name, text, tooltip, True, Nothing, contextGuids, _
                CInt(vsCommandStatus.vsCommandStatusSupported) + CInt(vsCommandStatus.vsCommandStatusEnabled), _
                CInt(vsCommandStyle.vsCommandStylePictAndText), vsCommandControlType.vsCommandControlTypeButton)
        End If
        ' This part runs on every connection, whether the command was found or created. If it
        ' fails, for example because there is no Tools command bar, the command stays registered
        ' without a menu button.
        Try
            Dim menu As Microsoft.VisualStudio.CommandBars.CommandBar = CType(_dte.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars).Item("Tools")
            Dim button As Microsoft.VisualStudio.CommandBars.CommandBarButton = CType(command.AddControl(menu, 1), Microsoft.VisualStudio.CommandBars.CommandBarButton)
            ' The face comes from the "Zalnolor.VSdocman.vsdocman" resources, with a picture and
            ' its mask, e.g. "AddXmlComment" and "AddXmlCommentMask".
            ButtonFaceHelper.SetButtonImageFromResources("Zalnolor.VSdocman.vsdocman", imageName, imageName & "Mask", button)
        Catch
        End Try
    End Sub

    Public Sub OnDisconnection(ByVal disconnectMode As ext_DisconnectMode, ByRef custom As Array) Implements IDTExtensibility2.OnDisconnection
        ' Events are released before Terminate, so no solution handler reaches the dispatcher
        ' after it ends.
        _solutionEvents = Nothing
        _dispatcher.Terminate()
    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As Array) Implements IDTExtensibility2.OnAddInsUpdate
    End Sub

    Public Sub OnStartupComplete(ByRef custom As Array) Implements IDTExtensibility2.OnStartupComplete
    End Sub

    Public Sub OnBeginShutdown(ByRef custom As Array) Implements IDTExtensibility2.OnBeginShutdown
    End Sub

    Public Sub QueryStatus(ByVal cmdName As String, ByVal neededText As vsCommandStatusTextWanted, ByRef statusOption As vsCommandStatus, ByRef commandText As Object) Implements IDTCommandTarget.QueryStatus
        ' Every command under this add-in's prefix is reported as enabled. Other names leave
        ' statusOption untouched for the host to decide.
        If cmdName.StartsWith(CommandPrefix) Then
            statusOption = vsCommandStatus.vsCommandStatusSupported Or vsCommandStatus.vsCommandStatusEnabled
        End If
    End Sub

    Public Sub Exec(ByVal cmdName As String, ByVal executeOption As vsCommandExecOption, ByRef varIn As Object, ByRef varOut As Object, ByRef handled As Boolean) Implements IDTCommandTarget.Exec
        ' Handled is assumed, and it is reset only when the full name, such as
        ' "Zalnolor.VSdocman.Connect.ShowCommentEditor", matches none of the four commands.
        handled = True
        Select Case cmdName
            Case CommandPrefix & "OpenVSdocman"
                _dispatcher.OpenVsdocman()
            Case CommandPrefix & "AddXmlComment"
                _dispatcher.AddXmlComment()
            Case CommandPrefix & "AddDescriptionAttribute"
                _dispatcher.AddDescriptionAttribute()
            Case CommandPrefix & "ShowCommentEditor"
                _dispatcher.ShowCommentEditor()
            Case Else
                handled = False
        End Select
    End Sub

    Private Sub OnBeforeSolutionClosing() Handles _solutionEvents.BeforeClosing
        _dispatcher.OnBeforeSolutionClosing()
    End Sub

    Private Sub OnProjectRemoved(ByVal project As Project) Handles _solutionEvents.ProjectRemoved
        ' The removed project is not passed on. The dispatcher is only told that a removal
        ' happened.
        _dispatcher.OnProjectRemoved()
    End Sub

End Class
