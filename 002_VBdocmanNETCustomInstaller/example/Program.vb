' Does the installer's part for the custom action, which an MSI runs and Mono's installutil can't
' host: gives the Installer the install folder as its custom-action data (VbdocmanPath) and calls
' its Install or Uninstall.
'
'   mono CustomActionExample.exe install INSTALL_FOLDER
'   mono CustomActionExample.exe uninstall INSTALL_FOLDER
Imports System.Configuration.Install

Module Program

    Function Main(ByVal args() As String) As Integer
        If args.Length <> 2 OrElse (args(0) <> "install" AndAlso args(0) <> "uninstall") Then
            Console.WriteLine("Usage: CustomActionExample.exe install|uninstall INSTALL_FOLDER")
            Return 1
        End If

        Dim installer As New VBdocmanNET.CustomInstaller.Installer()
        ' The MSI passes /VbdocmanPath="[TARGETDIR]\". Mono's InstallContext would keep the slash in
        ' the name and lower-case the folder, so the parameter is set as parsed.
        installer.Context = New InstallContext()
        installer.Context.Parameters("VbdocmanPath") = args(1)
        Dim state As New Hashtable()
        If args(0) = "install" Then
            installer.Install(state)
        Else
            installer.Uninstall(state)
        End If
        Return 0
    End Function

End Module
