' Performs custom setup actions for an IDE add-in. On install, Install takes the target folder
' from the installer's parameters and writes it, through replaceInFile, into add-in registration
' files and a help shortcut. On uninstall, the user is first asked to close running IDE instances.
' Newer IDE versions are then started from the command line to reset the add-in, and older
' versions are driven through COM automation to delete the add-in's commands, with MessageFilter
' registered around each automation session so calls rejected by a busy IDE are retried.
' RegistryOperation finds IDE installs through the 64-bit registry view, and TopMostMessageBox
' keeps the close prompt above other windows.
#Region " Imports "
Imports System
Imports System.IO
Imports System.Collections
Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.Diagnostics
Imports System.Windows.Forms
#End Region

''' <summary>
''' The RunInstaller attribute lets installer tooling find this class and call Install and
''' Uninstall. Install lets InstallException through and drops every other exception, while
''' Uninstall swallows every error before it calls the base Uninstall.
''' </summary>
<RunInstaller(True)> _
Public Class Installer
    Inherits System.Configuration.Install.Installer

#Region "Component Designer"

    ' Required by the Component Designer.
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer.
    ' It can be modified using the Component Designer.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Designer-managed components are released only on explicit disposal, not from a
        ' finalizer.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
    End Sub

    Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
        Try
            MyBase.Install(stateSaver)

            ' The value comes from the installer context's parameters. When the parameter is
            ' absent, VB treats Nothing as equal to an empty string, so the check below throws in
            ' that case too.
            Dim installPath As String = Context.Parameters("VbdocmanPath")

            ' The catch at the end of this method rethrows InstallException and drops everything
            ' else, so this is how a bad path aborts setup.
            If installPath = "" Then
                Throw New InstallException("No arguments specified")
            End If
            ' One trailing forward slash and then one trailing backslash are trimmed, e.g.
            ' C:\Tools\ becomes C:\Tools before it replaces the placeholder.
            If (installPath.EndsWith("/")) Then
                installPath = installPath.Substring(0, installPath.Length - 1)
            End If
            If (installPath.EndsWith("\")) Then
                installPath = installPath.Substring(0, installPath.Length - 1)
            End If

            Dim appDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            Dim commonAppDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

            ' Both the per-user and the all-users add-in folders are patched for each IDE version.
            ' A file that does not exist is skipped, because replaceInFile ignores its own errors.
            replaceInFile(Path.Combine(appDataPath, "Microsoft\MSEnvShared\Addins\vsdocman2005.addin"), "%INSTALL_PATH%", installPath)
            replaceInFile(Path.Combine(commonAppDataPath, "Microsoft\VisualStudio\8.0\Addins\vsdocman2005.addin"), "%INSTALL_PATH%", installPath)
            replaceInFile(Path.Combine(appDataPath, "Microsoft\MSEnvShared\Addins\vsdocman2008.addin"), "%INSTALL_PATH%", installPath)
            replaceInFile(Path.Combine(commonAppDataPath, "Microsoft\VisualStudio\9.0\Addins\vsdocman2008.addin"), "%INSTALL_PATH%", installPath)
            replaceInFile(Path.Combine(appDataPath, "Microsoft\MSEnvShared\Addins\vsdocman2010.addin"), "%INSTALL_PATH%", installPath)
            replaceInFile(Path.Combine(commonAppDataPath, "Microsoft\VisualStudio\10.0\Addins\vsdocman2010.addin"), "%INSTALL_PATH%", installPath)
            ' The help shortcut gets forward slashes, e.g. C:\Tools becomes C:/Tools, because the
            ' file holds a URL.
            replaceInFile(Path.Combine(installPath, "VSdocman Help.url"), "%INSTALL_PATH%", installPath.Replace("\", "/"))
        Catch ex As InstallException
            ' Aborts the setup.
            Throw
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads the whole file, replaces every occurrence of oldStr and writes the result back. Any
    ''' error, including a missing file, is ignored.
    ''' </summary>
    Private Sub replaceInFile(ByVal path As String, ByVal oldStr As String, ByVal newStr As String)
        Try
            Dim sreader As StreamReader = New StreamReader(path)
            Dim content As String = sreader.ReadToEnd
            ' The reader is closed before the writer opens the same path, since an open reader
            ' would keep the file locked against rewriting.
            sreader.Close()
            content = content.Replace(oldStr, newStr)
            ' Passing False overwrites rather than appends, so the file ends up holding exactly
            ' the replaced text.
            Dim writer As StreamWriter = New StreamWriter(path, False)
            writer.Write(content)
            writer.Flush()
            writer.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The steps run in this order: prompt to close the IDE, reset the add-in through the newer
    ''' IDEs' command line, then remove its commands through automation in older IDEs. Failures in
    ''' any step are ignored, so the base Uninstall still runs.
    ''' </summary>
    Public Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)
        Try
            ' Try to silently remove VBdocman addins from all VS versions.
            ' Close VS before.
            PromptCloseVs()

            ' Try to unload add-ins first.
            ' There are some troubles with uninstalling addins without this step.
            ResetAddinInIde("10.0")
            ResetAddinInIde("9.0")

            ' Each block below repeats one pattern for one automation ProgID. The message filter
            ' is registered so busy rejections are retried, and SuppressUI keeps dialogs from
            ' appearing. UserControl is set to False before Quit so the instance is treated as
            ' automation-controlled.
            Dim dteObject As Object
            Try
                ' VS2005
                dteObject = CreateObject("VisualStudio.DTE.8.0")
                MessageFilter.Register()
                dteObject.SuppressUI = True
                removeVBdocmanCommands(dteObject)
                dteObject.UserControl = False
                dteObject.Quit()
                MessageFilter.Revoke()
            Catch
                Try
                    dteObject.Quit()
                    MessageFilter.Revoke()
                Catch
                End Try
            End Try

            ' Same sequence for the next automation ProgID. A failure here affects only this
            ' version.
            Try
                ' VS2003
                dteObject = CreateObject("VisualStudio.DTE.7.1")
                MessageFilter.Register()
                dteObject.SuppressUI = True
                removeVBdocmanCommands(dteObject)
                dteObject.UserControl = False
                dteObject.Quit()
                MessageFilter.Revoke()
            Catch
                Try
                    dteObject.Quit()
                    MessageFilter.Revoke()
                Catch
                End Try
            End Try

            ' Same sequence for the last automation ProgID.
            Try
                ' VS2002
                dteObject = CreateObject("VisualStudio.DTE.7")
                MessageFilter.Register()
                dteObject.SuppressUI = True
                removeVBdocmanCommands(dteObject)
                dteObject.UserControl = False
                dteObject.Quit()
                MessageFilter.Revoke()
            Catch
                Try
                    dteObject.Quit()
                    MessageFilter.Revoke()
                Catch
                End Try
            End Try

        Catch
        End Try

        ' Reached even when every cleanup step failed, because the outer Try swallows all
        ' exceptions.
        MyBase.Uninstall(savedState)
    End Sub

    ''' <summary>
    ''' Loops until no devenv process is running or the user chooses Cancel. Retry checks the
    ''' process list again, while Cancel lets the uninstall go on with the IDE still open.
    ''' </summary>
    Private Sub PromptCloseVs()
        Dim loop_ As Boolean = True
        Dim res As DialogResult
        While loop_
            If Process.GetProcessesByName("devenv").Length > 0 Then
                res = TopMostMessageBox.Show("Please close all running instances of Visual Studio before continuing.", "Uninstalling VSdocman", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
                If res <> DialogResult.Retry Then
                    loop_ = False
                End If
            Else
                loop_ = False
            End If
        End While
    End Sub

    ''' <summary>
    ''' Starts devenv hidden, with switches that reset the add-in in safe mode and then run
    ''' File.Exit so the IDE closes itself. A version whose devenv.exe is not found is skipped.
    ''' </summary>
    Private Sub ResetAddinInIde(ByVal ideVersion As String)
        Try
            Dim devenvPath As String = GetDevenvPath(ideVersion)
            If devenvPath IsNot Nothing Then
                Dim arguments As String = "/ResetAddIn Zalnolor.VSdocman.Connect /SafeMode /Command File.Exit"
                Dim pInfo As New ProcessStartInfo(devenvPath, arguments)
                pInfo.WindowStyle = ProcessWindowStyle.Hidden
                Dim p As Process = Process.Start(pInfo)
                ' If the IDE has not exited within 120 seconds it is killed, so the uninstall does
                ' not wait on it forever.
                p.WaitForExit(120000) ' Wait a maximum of 120 sec.
                If Not p.HasExited Then p.Kill()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the full path of devenv.exe for the given version key. It returns Nothing when no
    ''' InstallDir value is found or the file does not exist.
    ''' </summary>
    Private Function GetDevenvPath(ByVal version As String) As String
        ' Try to get path to devenv.exe
        Dim res As String = Nothing
        Try
            ' Reading with KEY_WOW64_64KEY bypasses the registry redirection that a 32-bit process
            ' would otherwise get.
            res = RegistryOperation.GetRegistryValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\VisualStudio\" & version, "InstallDir", RegistryOperation.RegWow64Options.KEY_WOW64_64KEY)
        Catch ex As Exception
        End Try
        If res Is Nothing Then
            Try
                ' The fallback reads the process's own registry view through the managed API. A
                ' missing key leaves regKey Nothing, so GetValue throws and res stays Nothing.
                Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\VisualStudio\" & version, False)
                res = CType(regKey.GetValue("InstallDir", Nothing), String)
            Catch ex As Exception
            End Try
        End If
        If res IsNot Nothing Then
            res = Path.Combine(res, "devenv.exe")
            If Not File.Exists(res) Then
                res = Nothing
            End If
        End If
        Return res
    End Function

    ''' <summary>
    ''' Command names are copied into a separate Collection first, so nothing is deleted while the
    ''' IDE's Commands collection is still being enumerated.
    ''' </summary>
    Private Sub removeVBdocmanCommands(ByVal dteObject As Object)
        Try
            ' Find VBdocman commands and remove them.
            Dim commandNames As New Collection
            For Each commandObj As Object In dteObject.Commands
                commandNames.Add(commandObj.Name)
            Next
            For Each cmdstr As String In commandNames
                Try
                    ' Only names that start with the add-in's Connect prefix are removed. A
                    ' failure on one command does not stop the rest.
                    If (cmdstr.StartsWith("Zalnolor.VSdocman.Connect.")) Then
                        removeCommand(cmdstr, dteObject)
                    End If
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Looks the command up by name. A lookup that throws leaves command Nothing, and then nothing
    ''' is deleted.
    ''' </summary>
    Private Sub removeCommand(ByVal name As String, ByVal dteObject As Object)
        Dim command As Object = Nothing
        Try
            command = dteObject.Commands.Item(name, -1)
        Catch ex As Exception
        End Try
        If Not command Is Nothing Then
            Try
                command.Delete()
            Catch ex As Exception
            End Try
        End If
    End Sub

End Class

''' <summary>
''' Implements the COM message filter so outgoing automation calls to a busy IDE are retried instead
''' of failing. Register and Revoke bracket those calls and apply to the calling thread.
''' </summary>
Friend Class MessageFilter
    Implements IOleMessageFilter

    <System.Runtime.InteropServices.DllImport("Ole32.dll")> _
    Private Shared Function CoRegisterMessageFilter(ByVal newFilter As IOleMessageFilter, ByRef oldFilter As IOleMessageFilter) As Integer
    End Function

    Public Shared Sub Register()
        ' The previous filter returned in oldFilter is not kept, so Revoke later leaves no filter
        ' instead of restoring the old one.
        Dim newFilter As MessageFilter = New MessageFilter
        Dim oldFilter As IOleMessageFilter = Nothing
        Try
            CoRegisterMessageFilter(newFilter, oldFilter)
        Catch ex As Exception
            ' Ole32 is missing under Mono: no filter then, and the uninstall goes on.
        End Try
    End Sub

    Public Shared Sub Revoke()
        Dim oldFilter As IOleMessageFilter = Nothing
        Try
            ' Passing Nothing removes the current filter.
            CoRegisterMessageFilter(Nothing, oldFilter)
        Catch ex As Exception
        End Try
    End Sub

    Private Function HandleInComingCall(ByVal dwCallType As Integer, _
                                        ByVal hTaskCaller As System.IntPtr, _
                                        ByVal dwTickCount As Integer, _
                                        ByVal lpInterfaceInfo As System.IntPtr) As Integer Implements _
        IOleMessageFilter.HandleInComingCall
        Return 0 ' return SERVERCALL_ISHANDLED
    End Function

    Private Function MessagePending(ByVal hTaskCallee As System.IntPtr, _
                                    ByVal dwTickCount As Integer, _
                                    ByVal dwPendingType As Integer) As Integer Implements _
        IOleMessageFilter.MessagePending
        Return 2 ' return PENDINGMSG_WAITDEFPROCESS
    End Function

    Private Function RetryRejectedCall(ByVal hTaskCallee As System.IntPtr, _
                                       ByVal dwTickCount As Integer, _
                                       ByVal dwRejectType As Integer) As Integer Implements _
        IOleMessageFilter.RetryRejectedCall

        ' Rejection type 2 is SERVERCALL_RETRYLATER, meaning the callee is busy. Returning 99,
        ' which is below 100, asks COM to retry at once, and -1 for any other rejection cancels
        ' the call.
        If (dwRejectType = 2) Then
            Return 99
        End If

        Return -1
    End Function
End Class

''' <summary>
''' Reads registry keys and values through advapi32 so that a RegWow64Options view flag can be
''' combined with the requested access rights.
''' </summary>
Friend Class RegistryOperation
    Private Enum RegistryRights
        ReadKey = &H20019
        WriteKey = &H20006
    End Enum

    Public Enum RegWow64Options
        None = &H0
        KEY_WOW64_64KEY = &H100
        KEY_WOW64_32KEY = &H200
    End Enum
    ' Declare API functions
    <System.Runtime.InteropServices.DllImport("advapi32.dll", EntryPoint:="RegOpenKeyEx", CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
    Private Shared Function RegOpenKeyEx(ByVal hKey As UIntPtr, ByVal subKey As String, ByVal ulOptions As Int32, ByVal samDesired As Int32, ByRef hkResult As UIntPtr) As Integer
    End Function

    <System.Runtime.InteropServices.DllImport("advapi32.dll", EntryPoint:="RegQueryValueEx")> _
    Private Shared Function RegQueryValueEx(ByVal hKey As UIntPtr, ByVal lpValueName As String, ByVal lpReserved As Int32, ByRef lpType As UInt32, ByVal lpData As System.Text.StringBuilder, ByRef lpcbData As Int32) As Integer
    End Function

    Public Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As UIntPtr) As Int32

    ''' <summary>
    ''' Shared by RegExist and GetRegistryValue; it holds the key opened by RegOpenKeyEx until
    ''' RegCloseKey.
    ''' </summary>
    Private Shared hkResult As UIntPtr

    Private Shared HKEY_CLASSES_ROOT As UIntPtr = New UIntPtr(&H80000000UI)
    Private Shared HKEY_CURRENT_USER As UIntPtr = New UIntPtr(&H80000001UI)
    Private Shared HKEY_LOCAL_MACHINE As UIntPtr = New UIntPtr(&H80000002UI)
    Private Shared HKEY_USERS As UIntPtr = New UIntPtr(&H80000003UI)
    Private Shared HKEY_PERFORMANCE_DATA As UIntPtr = New UIntPtr(&H80000004UI)
    Private Shared HKEY_CURRENT_CONFIG As UIntPtr = New UIntPtr(&H80000005UI)
    Private Shared HKEY_DYN_DATA As UIntPtr = New UIntPtr(&H80000006UI)

    ''' <summary>
    ''' Maps a hive name to its predefined handle. Any unrecognized name falls back to
    ''' HKEY_LOCAL_MACHINE.
    ''' </summary>
    Private Shared Function getRegHive(ByVal hive As String) As UIntPtr
        Select Case hive
            Case "HKEY_CLASSES_ROOT"
                Return HKEY_CLASSES_ROOT
            Case "HKEY_CURRENT_USER"
                Return HKEY_CURRENT_USER
            Case "HKEY_LOCAL_MACHINE"
                Return HKEY_LOCAL_MACHINE
            Case "HKEY_USERS"
                Return HKEY_USERS
            Case "HKEY_PERFORMANCE_DATA"
                Return HKEY_PERFORMANCE_DATA
            Case "HKEY_CURRENT_CONFIG"
                Return HKEY_CURRENT_CONFIG
            Case "HKEY_DYN_DATA"
                Return HKEY_DYN_DATA
            Case Else
                Return HKEY_LOCAL_MACHINE
        End Select
    End Function

    Public Shared Function RegExist(ByVal Key As String, ByVal osBit As RegWow64Options) As Boolean
        'Add support for OS > WinXP
        Dim mainKey() As String = Key.Split("\"c)
        ' The key is split at its first backslash, e.g. HKEY_LOCAL_MACHINE\SOFTWARE\X gives the
        ' hive HKEY_LOCAL_MACHINE and the subKey SOFTWARE\X.
        Dim subKey As String = Key.Remove(0, mainKey(0).Length + 1)
        Dim res As Int32 = RegOpenKeyEx(getRegHive(mainKey(0)), subKey, 0, RegistryRights.ReadKey Or osBit, hkResult)
        ' A result of 0 means the key opened with read access. It is closed at once, and the
        ' method reports True.
        If (res = 0) Then
            RegCloseKey(hkResult)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the value as text, or Nothing if the key cannot be opened or the value cannot be
    ''' read.
    ''' </summary>
    Public Shared Function GetRegistryValue(ByVal Key As String, ByVal ValueName As String, ByVal osBit As RegWow64Options) As String
        'Add support for OS > WinXP
        Dim mainKey() As String = Key.Split("\"c)
        Dim subKey As String = Key.Remove(0, mainKey(0).Length + 1)
        Dim res As Int32 = RegOpenKeyEx(getRegHive(mainKey(0)), subKey, 0, RegistryRights.ReadKey Or osBit, hkResult)
        If (res = 0) Then
            ' The buffer's capacity is passed as its size, so a value that does not fit makes the
            ' query return nonzero, and the method returns Nothing.
            Dim lpData As New System.Text.StringBuilder(1024)
            Dim length As Int32 = lpData.Capacity
            Dim valueType As UInt32
            Dim result As Int32
            result = RegQueryValueEx(hkResult, ValueName, 0, valueType, lpData, length)
            If (result = 0) Then
                Dim data As String = lpData.ToString
                RegCloseKey(hkResult)
                Return data
            End If
        End If
        Return Nothing
    End Function

End Class

''' <summary>
''' Shows message boxes on top of all other windows.
''' </summary>
Friend Class TopMostMessageBox

    ''' <summary>
    ''' The private constructor means the class is used only through its shared Show overloads.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' The shorter overloads fill in an empty title, the OK button and no icon, and all of them end
    ''' in the four-argument Show.
    ''' </summary>
    Public Overloads Shared Function Show(ByVal message As [String]) As DialogResult
        Return Show(message, [String].Empty, MessageBoxButtons.OK)
    End Function 'Show

    Public Overloads Shared Function Show(ByVal message As [String], ByVal title As [String]) As DialogResult
        Return Show(message, title, MessageBoxButtons.OK)
    End Function 'Show

    Public Overloads Shared Function Show(ByVal message As String, ByVal title As String, ByVal buttons As MessageBoxButtons) As DialogResult
        Return Show(message, title, buttons, MessageBoxIcon.None)
    End Function 'Show

    ''' <summary>
    ''' Creates a tiny owner form hidden from the taskbar and makes it topmost. It then shows the
    ''' message box owned by that form, so the box stays above other windows. The owner form is
    ''' disposed once the box closes.
    ''' </summary>
    Public Overloads Shared Function Show(ByVal message As String, ByVal title As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
        Dim topmostForm As New Form()

        ' Hide the owner form from the taskbar, set its size to 1x1, place it off screen and show it.
        topmostForm.ShowInTaskbar = False
        topmostForm.Size = New System.Drawing.Size(1, 1)
        topmostForm.StartPosition = FormStartPosition.Manual
        Dim rect As System.Drawing.Rectangle = SystemInformation.VirtualScreen
        ' Places the form outside the virtual screen. For a 1920x1080 screen at the origin, Bottom
        ' is 1080 and Right is 1920, so the point is (1090, 1930), below the visible area.
        topmostForm.Location = New System.Drawing.Point(rect.Bottom + 10, rect.Right + 10)
        topmostForm.Text = title
        topmostForm.Show()

        ' Make this form the active form and make it TopMost
        topmostForm.Focus()
        topmostForm.BringToFront()
        ' TopMost is set after the form is shown and brought forward, and the owned message box
        ' then stays above its owner.
        topmostForm.TopMost = True

        Dim result As DialogResult = MessageBox.Show(topmostForm, message, title, buttons, icon)

        topmostForm.Dispose()
        Return result
    End Function
End Class 'TopmostMessageBox
