' Base for settings classes, offering a file copy that checks the target out of source control
' first and shows SettingsWarning when access is denied. Shared helpers locate the Help 2 compiler
' HxComp.exe and the HTML Help compiler hhc.exe by probing folders and registry keys in a fixed
' order and returning the first path that exists. Each probe swallows its own exceptions, so a
' failing step just moves on, and callers get an empty string or Nothing instead of an error.
Imports Microsoft.Win32
Imports System.IO

Namespace Settings
Friend MustInherit Class SettingsBase

    ' Constant name of project profile.
    Friend Const DefaultProfileName As String = "default"

#Region " Methods - protected "

    Protected Sub CopyFileWithCheckout(ByVal sourceFile As String, ByVal targetFile As String, ByVal dte As EnvDTE.DTE, ByVal showWarning As Boolean)
        Try
            ' Checkout is requested only for an item under source control that is not already
            ' checked out; the copy then overwrites the target.
            Dim needsCheckout As Boolean = (dte.SourceControl.IsItemUnderSCC(targetFile) AndAlso Not dte.SourceControl.IsItemCheckedOut(targetFile))
            If needsCheckout Then
                dte.SourceControl.CheckOutItem(targetFile)
            End If
            File.Copy(sourceFile, targetFile, True)
        Catch ex As UnauthorizedAccessException
            ' Access-denied errors from either the checkout or the copy produce the dialog; all
            ' other exceptions are silently ignored.
            ShowSettingsWarning(targetFile, dte, showWarning)
            Exit Try
        Catch
        End Try
    End Sub

#Region " Methods - private "

    Private Sub ShowSettingsWarning(ByVal settingsFile As String, ByVal dte As EnvDTE.DTE, ByVal showWarning As Boolean)
        Try
            ' Both conditions must hold: no dialog during a forced rebuild, and none when the
            ' caller passed showWarning False; ShowDialog blocks until the user closes it.
            Dim warningAllowed As Boolean = Not HelpSettings.ForceRebuild
            If warningAllowed Then
                If showWarning Then
                    Dim warningDialog As New Gui.SettingsWarning(dte, settingsFile)
                    warningDialog.ShowDialog()
                End If
            End If
        Catch
        End Try
    End Sub

#End Region

#End Region

#Region " Methods - static "

    ' Get HxComp path.
    Friend Shared Function FindHxCompPath() As String
        ' Probes the Help 2 SDK, then the install folders of VS 7.0, 7.1 and 8.0, returning the
        ' first HxComp.exe found. When a lookup yields Nothing, Path.Combine throws
        ' ArgumentNullException, which that probe's own Catch absorbs before the next one runs.
        Dim compilerPath As String = Nothing
        Try
            ' Reset to empty so a caller gets "" rather than Nothing when no probe succeeds.
            compilerPath = String.Empty
            Dim file As String
            Try
                file = SettingsBase.FindHelp2SdkPath
                file = Path.Combine(file, "HxComp.exe")
                If System.IO.File.Exists(file) Then
                    compilerPath = file
                    Return compilerPath
                End If
            Catch
            End Try
            Try
                file = SettingsBase.GetVs70InstallDir
                file = Path.Combine(file, "HxComp.exe")
                If System.IO.File.Exists(file) Then
                    compilerPath = file
                    Return compilerPath
                End If
            Catch
            End Try
            Try
                file = SettingsBase.GetVs71InstallDir
                file = Path.Combine(file, "HxComp.exe")
                If System.IO.File.Exists(file) Then
                    compilerPath = file
                    Return compilerPath
                End If
            Catch
            End Try
            Try
                file = SettingsBase.GetVs80InstallDir
                file = Path.Combine(file, "HxComp.exe")
                If System.IO.File.Exists(file) Then
                    ' Last probe, so it does not return here but falls through to the shared
                    ' Return.
                    compilerPath = file
                End If
            Catch
            End Try
        Catch
        End Try
        Return compilerPath
    End Function

    ' Try to find HTML help compiler.
    Friend Shared Function FindHhcPath() As String
        ' Tries the HTML Help Workshop install value for the current user, then the App Paths
        ' entry for hhw.exe, then the Program Files folder, and returns "" if none exists.
        Try
            Dim key As RegistryKey
            Dim file As String
            Try
                key = Registry.CurrentUser.OpenSubKey("Software\Microsoft\HTML Help Workshop")
                If (Not key Is Nothing) Then
                    ' A missing value yields "", and Path.Combine("", "hhc.exe") is just
                    ' "hhc.exe", which File.Exists resolves against the current directory.
                    file = CType(key.GetValue("InstallDir", ""), String)
                    key.Close()
                    file = Path.Combine(file, "hhc.exe")
                    If System.IO.File.Exists(file) Then
                        Return file
                    End If
                End If
            Catch
            End Try
            Try
                key = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\hhw.exe")
                If (Not key Is Nothing) Then
                    file = CType(key.GetValue("Path", ""), String)
                    key.Close()
                    file = Path.Combine(file, "hhc.exe")
                    If System.IO.File.Exists(file) Then
                        Return file
                    End If
                End If
            Catch
            End Try
            Try
                file = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                file = Path.Combine(file, "HTML Help Workshop\hhc.exe")
                If System.IO.File.Exists(file) Then
                    Return file
                End If
            Catch
            End Try
            Return ""
        Catch
            Return ""
        End Try
    End Function

    ' Get Microsoft Help 2.0 compiler path (*.HxC files).
    Private Shared Function FindHelp2SdkPath() As String
        ' Returns a folder, not the compiler; the last two candidates end with a backslash, which
        ' Path.Combine in the caller accepts. Nothing means no candidate exists.
        Try
            Dim file As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
            file = Path.Combine(file, "Microsoft Help 2.0 SDK")
            If System.IO.Directory.Exists(file) Then
                Return file
            End If
        Catch
        End Try
        Try
            Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\VisualStudio\VSIP\8.0")
            ' If the key is absent, key is Nothing and GetValue throws NullReferenceException,
            ' caught below, so the search moves on to the shared-files probe.
            Dim installDir As String = CType(key.GetValue("InstallDir", ""), String)
            key.Close()
            installDir = System.IO.Path.Combine(installDir, "VisualStudioIntegration\Archive\HelpIntegration\")
            If System.IO.Directory.Exists(installDir) Then
                Return installDir
            End If
        Catch
        End Try
        Try
            Dim sharedDir As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles)
            sharedDir = Path.Combine(sharedDir, "Microsoft Shared\Help 2.0 Compiler\")
            If System.IO.Directory.Exists(sharedDir) Then
                Return sharedDir
            End If
        Catch
        End Try
        Return Nothing
    End Function

    ' Get Visual Studio .NET 2002 installation path.
    Private Shared Function GetVs70InstallDir() As String
        ' A missing key or value leaves installDir as Nothing, which the caller's Path.Combine
        ' turns into a caught exception.
        Dim installDir As String = Nothing
        Try
            Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\7.0")
            installDir = CType(key.GetValue("InstallDir", Nothing), String)
            key.Close()
        Catch
        End Try
        Return installDir
    End Function

    ' Get Visual Studio 2003 installation path (should pointed to Common7\IDE directory).
    Private Shared Function GetVs71InstallDir() As String
        Dim installDir As String = Nothing
        Try
            ' Same pattern as GetVs70InstallDir, for the 7.1 key.
            Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\7.1")
            installDir = CType(key.GetValue("InstallDir", Nothing), String)
            key.Close()
        Catch
        End Try
        Return installDir
    End Function

    ' Get Visual Studio 2005 installation path.
    Private Shared Function GetVs80InstallDir() As String
        Dim installDir As String = Nothing
        Try
            ' Same pattern, for the 8.0 key.
            Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\8.0")
            installDir = CType(key.GetValue("InstallDir", Nothing), String)
            key.Close()
        Catch
        End Try
        Return installDir
    End Function

#End Region

End Class
End Namespace
