Imports System.Configuration.Install
Imports System.IO

''' <summary>
''' The installer's part as the MSI runs it, with the install folder as custom-action data. Each
''' test gets a fresh user profile (Mono puts the ApplicationData folder in XDG_CONFIG_HOME), where
''' the add-in files and the IDE's commands lie.
''' </summary>
Public Class InstallerTests
    Implements IDisposable

    ''' <summary>
    ''' A new random folder under the temp path for each instance; xUnit builds a new instance for
    ''' every test, so no two tests share a profile or an install folder.
    ''' </summary>
    Private ReadOnly m_root As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Read in the field initializer, before the constructor changes the variable, so Dispose can
    ''' put back the caller's value; if it was unset, setting Nothing removes it again.
    ''' </summary>
    Private ReadOnly m_configHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")

    Public Sub New()
        ' From here on the ApplicationData folder lies inside m_root, so every add-in file and
        ' command list the tests write is removed with m_root.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(m_root, "profile"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", m_configHome)
        ' Both tests write files under m_root, so the folder exists by now; the recursive delete
        ' takes the profile and the install folder with it.
        Directory.Delete(m_root, True)
    End Sub

    ''' <summary>
    ''' The setup's only input in these tests is the VbdocmanPath parameter of a fresh
    ''' InstallContext; an empty string stands for no folder.
    ''' </summary>
    Private Shared Function CreateInstaller(ByVal installFolder As String) As VBdocmanNET.CustomInstaller.Installer
        Dim installer As New VBdocmanNET.CustomInstaller.Installer()
        installer.Context = New InstallContext()
        installer.Context.Parameters("VbdocmanPath") = installFolder
        Return installer
    End Function

    ''' <summary>
    ''' Creates the missing parent folders first, since the paths lie deep in a profile that is new
    ''' for each test; returns the path so the caller can read the file back.
    ''' </summary>
    Private Shared Function WriteFile(ByVal fileName As String, ByVal text As String) As String
        Directory.CreateDirectory(Path.GetDirectoryName(fileName))
        File.WriteAllText(fileName, text)
        Return fileName
    End Function

    <Fact>
    Public Sub InstallPutsTheInstallFolderInTheAddinFileAndTheHelpShortcut()
        Dim installFolder As String = Path.Combine(m_root, "Program Files", "VSdocman")
        Dim appData As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        ' Both files hold the %INSTALL_PATH% placeholder, which the test expects Install to
        ' replace with the folder.
        Dim addinFile As String = WriteFile(Path.Combine(appData, "Microsoft", "MSEnvShared", "Addins", "vsdocman2008.addin"), "<Assembly>%INSTALL_PATH%\ZalnolorVSdocman.dll</Assembly>")
        Dim helpFile As String = WriteFile(Path.Combine(installFolder, "VSdocman Help.url"), "URL=file:///%INSTALL_PATH%/vsdocman.chm")

        ' The MSI passes the folder with a trailing backslash.
        CreateInstaller(installFolder & "\").Install(New Hashtable())

        ' The folder was passed with a trailing backslash, yet exactly one backslash is expected
        ' before the DLL name, so the trailing one must be dropped.
        Assert.Equal("<Assembly>" & installFolder & "\ZalnolorVSdocman.dll</Assembly>", File.ReadAllText(addinFile))
        Assert.Equal("URL=file:///" & installFolder & "/vsdocman.chm", File.ReadAllText(helpFile))

        ' Without a folder the setup is stopped.
        Assert.Throws(Of InstallException)(Sub() CreateInstaller("").Install(New Hashtable()))
    End Sub

    <Fact>
    Public Sub UninstallDeletesTheAddinsCommandsOnly()
        Dim appData As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        ' Three commands joined by LF; the two whose names start with the add-in's prefix are
        ' expected to go, while Other.Connect.Run stays.
        WriteFile(Path.Combine(appData, "VisualStudioStandIn", "Commands.txt"), String.Join(vbLf, {"Zalnolor.VSdocman.Connect.OpenVSdocman", "Other.Connect.Run", "Zalnolor.VSdocman.Connect.AddXmlComment"}))

        CreateInstaller(m_root).Uninstall(New Hashtable())

        Dim names As New List(Of String)
        ' Late-bound through the IDE's automation object, so the check reads the commands as the
        ' IDE reports them after Uninstall.
        For Each command As Object In CreateObject("VisualStudio.DTE.8.0").Commands
            names.Add(command.Name)
        Next
        Assert.Equal({"Other.Connect.Run"}, names)
    End Sub

End Class
