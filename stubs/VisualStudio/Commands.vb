' Stand-in for Visual Studio: its named commands and the add-in that owns them. As in Visual
' Studio, the commands that an add-in creates stay from one start of the IDE to the next: here in a
' small file in the user's profile, one command name a line, that every IDE instance reads when it
' starts and writes when its commands change. Only the members that the project calls do work;
' every other member throws NotImplementedException.
Imports System.IO

''' <summary>
''' The IDE's named commands, 1-based or found by name. An add-in's command is named after the
''' add-in's ProgID: "ProgID.CommandName".
''' </summary>
Public Class Commands
    Implements EnvDTE.Commands
    Implements EnvDTE80.Commands2

    Private ReadOnly m_commands As New List(Of Command)

    Friend Sub New()
        If File.Exists(StoreFile) Then
            For Each name As String In File.ReadAllLines(StoreFile)
                m_commands.Add(New Command(Me, name))
            Next
        End If
    End Sub

    Private Shared ReadOnly Property StoreFile As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "VisualStudioStandIn", "Commands.txt")
        End Get
    End Property

    Private Sub Save()
        Directory.CreateDirectory(Path.GetDirectoryName(StoreFile))
        File.WriteAllLines(StoreFile, m_commands.Select(Function(c) c.Name))
    End Sub

    ''' <summary>
    ''' Creates the add-in's command and keeps it. A name already taken fails, as in Visual Studio.
    ''' </summary>
    Private Function AddCommand(ByVal addIn As EnvDTE.AddIn, ByVal name As String) As Command
        Dim fullName As String = addIn.ProgID & "." & name
        If m_commands.Exists(Function(c) String.Equals(c.Name, fullName, StringComparison.OrdinalIgnoreCase)) Then
            Throw New ArgumentException("A command named """ & fullName & """ already exists.")
        End If
        Dim command As New Command(Me, fullName)
        m_commands.Add(command)
        Save()
        Return command
    End Function

    Friend Sub Remove(ByVal command As Command)
        m_commands.Remove(command)
        Save()
    End Sub

    Public Sub Add(ByVal Guid As String, ByVal ID As Integer, ByRef Control As Object) Implements EnvDTE.Commands.Add, EnvDTE80.Commands2.Add
        Throw New NotImplementedException()
    End Sub

    Public Sub Raise(ByVal Guid As String, ByVal ID As Integer, ByRef CustomIn As Object, ByRef CustomOut As Object) Implements EnvDTE.Commands.Raise, EnvDTE80.Commands2.Raise
        Throw New NotImplementedException()
    End Sub

    Public Sub CommandInfo(ByVal CommandBarControl As Object, ByRef Guid As String, ByRef ID As Integer) Implements EnvDTE.Commands.CommandInfo, EnvDTE80.Commands2.CommandInfo
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' In this stub, any string is matched only against full command names, and ID is ignored.
    ''' Visual Studio also accepts a command-set GUID string together with ID.
    ''' </summary>
    Public Function Item(ByVal index As Object, Optional ByVal ID As Integer = -1) As EnvDTE.Command Implements EnvDTE.Commands.Item, EnvDTE80.Commands2.Item
        If TypeOf index Is String Then
            Dim found As Command = m_commands.Find(Function(c) String.Equals(c.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
            If found Is Nothing Then
                Throw New ArgumentException("Command """ & CStr(index) & """ is not valid.")
            End If
            Return found
        End If
        Return m_commands(CInt(index) - 1)
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.Commands.GetEnumerator, EnvDTE80.Commands2.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return m_commands.GetEnumerator()
    End Function

    ''' <summary>
    ''' Only the add-in's ProgID and Name are used here; ButtonText, Tooltip, MSOButton, Bitmap,
    ''' ContextUIGUIDs and the disabled flags are ignored, whereas Visual Studio keeps them as the
    ''' new command's button text, tooltip, icon, UI contexts and initial state.
    ''' </summary>
    Public Function AddNamedCommand(ByVal AddInInstance As EnvDTE.AddIn, ByVal Name As String, ByVal ButtonText As String, ByVal Tooltip As String, ByVal MSOButton As Boolean, ByVal Bitmap As Integer, ByRef ContextUIGUIDs As Object(), Optional ByVal vsCommandDisabledFlagsValue As Integer = 16) As EnvDTE.Command Implements EnvDTE.Commands.AddNamedCommand
        Return AddCommand(AddInInstance, Name)
    End Function

    Public Function AddCommandBar(ByVal Name As String, ByVal [Type] As EnvDTE.vsCommandBarType, Optional ByVal CommandBarParent As Object = Nothing, Optional ByVal Position As Integer = 1) As Object Implements EnvDTE.Commands.AddCommandBar, EnvDTE80.Commands2.AddCommandBar
        Throw New NotImplementedException()
    End Function

    Public Sub RemoveCommandBar(ByVal CommandBar As Object) Implements EnvDTE.Commands.RemoveCommandBar, EnvDTE80.Commands2.RemoveCommandBar
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.Commands.DTE, EnvDTE80.Commands2.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.DTE Implements EnvDTE.Commands.Parent, EnvDTE80.Commands2.Parent
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Count As Integer Implements EnvDTE.Commands.Count, EnvDTE80.Commands2.Count
        Get
            Return m_commands.Count
        End Get
    End Property

    ''' <summary>
    ''' This is the Commands2 form of AddNamedCommand, and it ignores the same arguments in the same
    ''' way.
    ''' </summary>
    Private Function AddNamedCommand_Commands2(ByVal AddInInstance As EnvDTE.AddIn, ByVal Name As String, ByVal ButtonText As String, ByVal Tooltip As String, ByVal MSOButton As Boolean, ByVal Bitmap As Integer, Optional ByRef ContextUIGUIDs As Object() = Nothing, Optional ByVal vsCommandDisabledFlagsValue As Integer = 16) As EnvDTE.Command Implements EnvDTE80.Commands2.AddNamedCommand
        Return AddCommand(AddInInstance, Name)
    End Function

    ''' <summary>
    ''' As with AddNamedCommand, every argument after Name is ignored in this stub, while Visual
    ''' Studio applies the bitmap, status, style flags and control type to the command it creates.
    ''' </summary>
    Public Function AddNamedCommand2(ByVal AddInInstance As EnvDTE.AddIn, ByVal Name As String, ByVal ButtonText As String, ByVal Tooltip As String, ByVal MSOButton As Boolean, Optional ByVal Bitmap As Object = Nothing, Optional ByRef ContextUIGUIDs As Object() = Nothing, Optional ByVal vsCommandStatusValue As Integer = 3, Optional ByVal CommandStyleFlags As Integer = 3, Optional ByVal ControlType As EnvDTE80.vsCommandControlType = CType(2, EnvDTE80.vsCommandControlType)) As EnvDTE.Command Implements EnvDTE80.Commands2.AddNamedCommand2
        Return AddCommand(AddInInstance, Name)
    End Function

    Public Sub UpdateCommandUI(ByVal PerformImmediately As Boolean) Implements EnvDTE80.Commands2.UpdateCommandUI
        Throw New NotImplementedException()
    End Sub

End Class

Public Class Command
    Implements EnvDTE.Command

    Private ReadOnly m_collection As Commands
    Private ReadOnly m_name As String

    Friend Sub New(ByVal collection As Commands, ByVal name As String)
        m_collection = collection
        m_name = name
    End Sub

    Public Function AddControl(ByVal Owner As Object, Optional ByVal Position As Integer = 1) As Object Implements EnvDTE.Command.AddControl
        Throw New NotImplementedException()
    End Function

    Public Sub Delete() Implements EnvDTE.Command.Delete
        m_collection.Remove(Me)
    End Sub

    Public ReadOnly Property Name As String Implements EnvDTE.Command.Name
        Get
            Return m_name
        End Get
    End Property

    Public ReadOnly Property Collection As EnvDTE.Commands Implements EnvDTE.Command.Collection
        Get
            Return m_collection
        End Get
    End Property

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.Command.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Guid As String Implements EnvDTE.Command.Guid
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ID As Integer Implements EnvDTE.Command.ID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsAvailable As Boolean Implements EnvDTE.Command.IsAvailable
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property Bindings As Object Implements EnvDTE.Command.Bindings
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Object)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property LocalizedName As String Implements EnvDTE.Command.LocalizedName
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

''' <summary>
''' The loaded add-in: its ProgID and the object of its connect class.
''' </summary>
Public Class AddIn
    Implements EnvDTE.AddIn

    Private ReadOnly m_dte As DTEBase
    Private ReadOnly m_progID As String
    Private ReadOnly m_object As Object

    Friend Sub New(ByVal dte As DTEBase, ByVal progID As String, ByVal connect As Object)
        m_dte = dte
        m_progID = progID
        m_object = connect
    End Sub

    Public Sub Remove() Implements EnvDTE.AddIn.Remove
        Throw New NotImplementedException()
    End Sub

    Public Property Description As String Implements EnvDTE.AddIn.Description
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Collection As EnvDTE.AddIns Implements EnvDTE.AddIn.Collection
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ProgID As String Implements EnvDTE.AddIn.ProgID
        Get
            Return m_progID
        End Get
    End Property

    Public ReadOnly Property Guid As String Implements EnvDTE.AddIn.Guid
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property Connected As Boolean Implements EnvDTE.AddIn.Connected
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property [Object] As Object Implements EnvDTE.AddIn.Object
        Get
            Return m_object
        End Get
        Set(value As Object)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.AddIn.DTE
        Get
            Return m_dte
        End Get
    End Property

    Public ReadOnly Property Name As String Implements EnvDTE.AddIn.Name
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property SatelliteDllPath As String Implements EnvDTE.AddIn.SatelliteDllPath
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class
