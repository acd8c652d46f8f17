' Runs VSdocman documentation builds from the command line. Main checks the parsed arguments,
' starts Visual Studio through COM, gets the VSdocman connector object from the IDE's globals,
' loads the project or solution, waits until it reports loaded, runs the matching compile method
' and quits the IDE. The message filter is registered before the IDE is created and revoked on
' every path out after that. CloseIde can be reached from Main and from the console closing
' handler, so it is guarded to run once. When the IDE cannot be quit, or creation is still in
' progress, the devenv process COM launched is found by comparing its start time with the recorded
' creation window, and it is killed.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports EnvDTE

Module MainModule

    ''' <summary>
    ''' Declared WithEvents so consoleEvents_Closing is wired to its Closing event as soon as Main
    ''' assigns it.
    ''' </summary>
    Private WithEvents consoleEvents As ConsoleEvents = Nothing
    ''' <summary>
    ''' Kept at module level so the closing handler can quit the same IDE instance that Main
    ''' created; it stays Nothing until getProperDTE succeeds.
    ''' </summary>
    Private objDTE As DTE = Nothing
    ''' <summary>
    ''' These are the start and end times of the CreateObject call, and the default Date value means
    ''' "not recorded". Together they bound which devenv process may be killed.
    ''' </summary>
    Private objDteCreationStartTime As Date = CDate(Nothing)
    Private objDteCreationEndTime As Date = CDate(Nothing)

    ''' <summary>
    ''' Main returns one of these as the process exit code: parameter errors give 2, failure to
    ''' create the IDE gives 1 and any other exception gives 3.
    ''' </summary>
    Public Enum exitCodes
        ok = 0
        vsNotFound = 1
        incorrectParameters = 2
        vsError = 3
    End Enum

    ''' <summary>
    ''' True only between getProperDTE recording its start time and its Finally recording the end
    ''' time, which is while CreateObject has not yet returned. If neither time is set it is False,
    ''' and it is also False once creation has finished, whether or not creation succeeded.
    ''' </summary>
    Private ReadOnly Property ObjDteCreationPending() As Boolean
        Get
            If objDteCreationStartTime = CDate(Nothing) Then
                Return False
            End If

            If objDteCreationEndTime <> CDate(Nothing) Then
                Return False
            End If

            Return True
        End Get
    End Property

    ''' <summary>
    ''' The COM message filter registered below only takes effect on a single-threaded apartment
    ''' thread, so the entry thread must be STA.
    ''' </summary>
    <STAThread()> _
    Public Function Main(args() As String) As Integer
        Try
            ' Assigned first so that a console close during any later step reaches the closing
            ' handler.
            consoleEvents = ConsoleEvents.GetEvents()

            Dim arguments As New CommandLineArguments(args)

            ' The checks run in order, and the first one that fails prints its error followed by
            ' the help text. A help request alone returns ok.
            If arguments.help Then
                showHelp()
                Return exitCodes.ok
            End If

            If arguments.noArguments Then
                Console.WriteLine("ERROR: No parameters specified")
                Console.WriteLine()
                showHelp()
                Return exitCodes.incorrectParameters
            End If

            If arguments.operation = vsdocmanOperations.unspecified Then
                Console.WriteLine("ERROR: Incorrect or no /operation specified")
                Console.WriteLine()
                showHelp()
                Return exitCodes.incorrectParameters
            End If

            ' compileProject needs a project path, and both solution operations need a solution
            ' path.
            If arguments.operation = vsdocmanOperations.compileProject Then
                If arguments.projectPath.Length = 0 Then
                    Console.WriteLine("ERROR: No project path specified")
                    Console.WriteLine()
                    showHelp()
                    Return exitCodes.incorrectParameters
                End If
            Else
                If arguments.solutionPath.Length = 0 Then
                    Console.WriteLine("ERROR: No solution path specified")
                    Console.WriteLine()
                    showHelp()
                    Return exitCodes.incorrectParameters
                End If
            End If

            If arguments.operation = vsdocmanOperations.compileSolutionToSingle AndAlso _
               arguments.baseProjectName.Length > 0 Then
                Console.WriteLine("ERROR: The deprecated /baseProject parameter was specified")
                Console.WriteLine("Starting with VSdocman 7.0 the /baseProject parameter is no longer supported.")
                Console.WriteLine("Remove the /baseProject parameter from your call.")
                Console.WriteLine("The common solution-wide properties are stored separately in the solution settings now.")
                Console.WriteLine("You can set them in VSdocman GUI from VS IDE. In VS, select the project that served as the base project. Open VSdocman window and select Project Properties. Click the 'Copy' button on the left side and copy desired properties from the project to SOLUTION-WIDE PROPERTIES. You can also edit the properties manually by clicking on the project name at the top of the window and select SOLUTION-WIDE PROPERTIES. Just make sure that your relative paths to the external files folder, images and class diagrams in custom topics are correct, because now they are relative to the solution path and not the base project path.")
                Console.WriteLine()
                showHelp()
                Return exitCodes.incorrectParameters
            End If

            ' This only prints a note; the profile name supplied by the arguments object is used
            ' either way.
            If arguments.argumentExists("/profile") = False Then
                Console.WriteLine("INFO: /profile was not specified. Using """ & arguments.profileName & """.")
            End If


            ' Registered before the IDE exists, so calls that a busy IDE rejects are retried
            ' through MessageFilter.RetryRejectedCall instead of failing. Revoke undoes this on
            ' every path out below.
            MessageFilter.Register()

            'Start Visual Studio
            objDTE = getProperDTE(arguments.vsVersion)

            'When user doesn't specify the VS version, just tell what is current version
            If arguments.vsVersion = vsVersions.latest Then
                Console.Write("INFO: /vs was not specified. Using the latest installed ")
                Console.Write("version which is " & getPrettyVsName(objDTE.Version))
                Console.WriteLine(" (" & objDTE.Name & " " & objDTE.Version & ").")
            End If

            ' Any failure of this command is ignored; whether VSdocman can be used is decided by
            ' the connector lookup that follows.
            Try
                objDTE.ExecuteCommand("VSdocman.OpenVSdocman", "")
            Catch ex As Exception
            End Try

            ' Call IDE procedures
            Dim vsdocmanConnectObj As Object = objDTE.Globals.VariableValue("VSdocmanConnector")
            Dim logWriter As New LogWriter()

            ' The connector is late-bound, so every call on it below is resolved at run time. A
            ' missing global ends the run through the general handler with vsError.
            If vsdocmanConnectObj Is Nothing Then
                Throw New ApplicationException("VSdocman couldn't be found in Visual Studio process.")
            End If
            ' Points the connector's command-line log at the LogWriter's temporary file before
            ' logging begins.
            vsdocmanConnectObj.CmdLineLogFile = logWriter.tmpLogFile
            logWriter.startLogging()

            ' Set only after the connector is found, so dialogs the IDE might raise while loading
            ' and compiling are suppressed for the unattended run.
            objDTE.SuppressUI = True

            ' Each branch follows the same order: load, poll until the IDE reports the solution
            ' loaded, then compile with the chosen profile.
            Select Case arguments.operation

                Case vsdocmanOperations.compileProject
                    vsdocmanConnectObj.LoadProject(arguments.projectPath)
                    WaitUntilSolutionLoaded(vsdocmanConnectObj)
                    ' For a project, the solution name is the project file name without its
                    ' extension, e.g. C:\src\App.vbproj gives App.
                    Dim solutionName As String = System.IO.Path.GetFileNameWithoutExtension( _
                            arguments.projectPath)
                    vsdocmanConnectObj.CompileProjectCommandLine(solutionName, arguments.profileName)

                Case vsdocmanOperations.compileSolution
                    vsdocmanConnectObj.LoadSolution(arguments.solutionPath)
                    WaitUntilSolutionLoaded(vsdocmanConnectObj)
                    vsdocmanConnectObj.CompileSolutionCommandLine(arguments.profileName)

                Case vsdocmanOperations.compileSolutionToSingle
                    vsdocmanConnectObj.LoadSolution(arguments.solutionPath)
                    WaitUntilSolutionLoaded(vsdocmanConnectObj)
                    vsdocmanConnectObj.CompileSolutionToSingleDocCommandLine(arguments.profileName)
            End Select

            ' Logging stops before the IDE is closed.
            logWriter.stopLogging()

            ' Halt VS as clean as possible
            CloseIde(objDTE)

            ' Reaching here without a Return gives Main's default Integer result of 0, which
            ' equals exitCodes.ok.
            MessageFilter.Revoke()

        Catch vsNotFound As VisualStudioNotFoundException
            ' getProperDTE threw before objDTE was assigned, so there is no IDE to close, only the
            ' filter to revoke.
            Console.WriteLine("ERROR: " & vsNotFound.Message)
            MessageFilter.Revoke()
            Return exitCodes.vsNotFound

        Catch ex As Exception
            ' Prints the full exception text including the stack, then closes the IDE if one
            ' exists. Any failure in that cleanup is swallowed so that vsError is still returned.
            Console.WriteLine("ERROR: " & ex.ToString)
            Try
                CloseIde(objDTE)
                MessageFilter.Revoke()
            Catch
                ' We gone far enough
            End Try
            Return exitCodes.vsError
        End Try
    End Function


    ''' <summary>
    ''' Quits the given IDE and falls back to killing the devenv process. bClosing is Static, so it
    ''' persists across calls and is set even when dteToClose is Nothing; after that, every later
    ''' call returns at once.
    ''' </summary>
    Private Sub CloseIde(ByVal dteToClose As DTE)
        Static bClosing As Boolean

        ' Make sure we close the devenv.exe env only once
        ' We can come here more than once,
        ' and we SHOULDN'T try to Quit twice the same IDE,
        ' otherwise we might hang forever...
        If bClosing Then Exit Sub
        bClosing = True

        If dteToClose IsNot Nothing Then
            Dim bQuitCalled As Boolean = False
            Try
                ' With UserControl set to False, the IDE is no longer treated as under user
                ' control, so Quit can shut it down.
                dteToClose.UserControl = False
                dteToClose.Quit()
                bQuitCalled = True
                ' A thread joining itself can never complete, so this simply blocks for 3 seconds
                ' to give the IDE time to exit.
                System.Threading.Thread.CurrentThread.Join(3000)
                Exit Sub
            Catch ex As Exception
                ' If setting UserControl or calling Quit throws, the devenv process started for
                ' this run is killed instead, if it can be found.
                KillDevenvProcessSpawnedByMe()
                Exit Sub
            Finally
                ' As we cannot check whether the DTE has already Quit, 
                ' we just keep bClosing true forever to prevent Quit'ing twice 
                ' because this crashes VS badly.
            End Try
        End If

        ' Reached only when there is no DTE. If CreateObject is still running, as when the console
        ' closes during startup, the half-started devenv is killed.
        If ObjDteCreationPending Then
            KillDevenvProcessSpawnedByMe()
        End If
    End Sub


    ''' <summary>
    ''' Reads IsSolutionFullyLoaded every 100 ms, and an error from the property counts as not
    ''' ready. After 600000 ms, which is 6000 polls or ten minutes, it returns anyway without
    ''' reporting a timeout, and the compile step runs on whatever has loaded.
    ''' </summary>
    Private Sub WaitUntilSolutionLoaded(ByVal vsdocmanConnectObj As Object)
        ' Just to be sure to wait enough for solution to be loaded.
        Dim timeElapsed As Integer = 0
        Dim bSolutionReady As Boolean = False
        Do
            Try
                bSolutionReady = vsdocmanConnectObj.IsSolutionFullyLoaded
            Catch ex As Exception
                ' Not critical. Will retry next time
            End Try

            ' The sleep comes after each check, so even an immediate True waits 100 ms.
            System.Threading.Thread.Sleep(100)
            timeElapsed += 100
            bSolutionReady = (bSolutionReady Or (timeElapsed >= 600000)) ' time = 10 minutes

        Loop While bSolutionReady = False
    End Sub

    ''' <summary>
    ''' Maps a DTE.Version string by its prefix, and the first matching case wins. For example,
    ''' "12.0" gives Visual Studio 2013, and an unlisted prefix such as "15.0" gives the generic
    ''' name.
    ''' </summary>
    Private Function getPrettyVsName(ByVal version As String) As String
        Select Case True
            Case version.StartsWith("7.0")
                Return "Visual Studio .NET 2002"
            Case version.StartsWith("7.1")
                Return "Visual Studio .NET 2003"
            Case version.StartsWith("8.0")
                Return "Visual Studio 2005"
            Case version.StartsWith("9.0")
                Return "Visual Studio 2008"
            Case version.StartsWith("10.0")
                Return "Visual Studio 2010"
            Case version.StartsWith("11.0")
                Return "Visual Studio 2012"
            Case version.StartsWith("12.0")
                Return "Visual Studio 2013"
            Case version.StartsWith("14.0")
                Return "Visual Studio 2015"
            Case Else
                Return "Visual Studio"
        End Select
    End Function

    Private Sub showHelp()
        ' Continuation lines are indented with as many spaces as the executable's file name has
        ' characters, so they line up after it; an 8-character name gives 8 spaces.
        Dim exeName As String = Environment.GetCommandLineArgs()(0)
        exeName = System.IO.Path.GetFileName(exeName)
        Dim emptyName As String = New String(" "c, exeName.Length)

        Console.WriteLine("VSdocman command line compiler - without any GUI")
        Console.WriteLine("")
        Console.WriteLine("Usage:")
        Console.WriteLine(exeName & " [/?] [/vs 2005 | 2008 | 2010 | 2012 | 2013 | 2015] [/operation  compileProject |")
        Console.WriteLine(emptyName & " compileSolution | compileSolutionToSingle]")
        Console.WriteLine(emptyName & " [/profile ""PROFILE_NAME""]")
        Console.WriteLine(emptyName & " ""PROJECT_OR_SOLUTION""")
        Console.WriteLine("")
        Console.WriteLine("  PROJECT_OR_SOLUTION  The full path to the project file (.csproj,")
        Console.WriteLine("                       .vbproj, ...) if the operation is compileProject.")
        Console.WriteLine("                       Otherwise it is full path to the solution file (.sln).")
        Console.WriteLine("  /vs                  Version of Visual Studio which was used for editing")
        Console.WriteLine("                       specified project or solution. This version of VS must")
        Console.WriteLine("                       be installed. If this parameter is omitted, the latest")
        Console.WriteLine("                       installed version of VS will be used.")
        Console.WriteLine("  /operation           Operation to perform. There are three choices:")
        Console.WriteLine("                        compileProject - compiles single project")
        Console.WriteLine("                        compileSolution - compiles each project in solution")
        Console.WriteLine("                                          into separate documentation.")
        Console.WriteLine("                        compileSolutionToSingle - compiles whole solution")
        Console.WriteLine("                                          into single documentation.")
        Console.WriteLine("  /profile             Profile name used. If the operation is compileProject,")
        Console.WriteLine("                       it must be project profile name. Otherwise it is")
        Console.WriteLine("                       solution profile name. The name must be enclosed in")
        Console.WriteLine("                       double quotes. If this parameter is omitted, ""default""")
        Console.WriteLine("                       profile will be used.")
        Console.WriteLine("  /?                   Show this help.")
    End Sub

    ''' <summary>
    ''' Starts a new IDE instance through its COM ProgID, with CreateObject, which also finds the
    ''' class by its ProgID where Type.GetTypeFromProgID isn't implemented (Mono). latest, or any
    ''' value not listed, uses the version-independent ProgID. Any failure becomes
    ''' VisualStudioNotFoundException.
    ''' </summary>
    Private Function getProperDTE(ByVal vsVersion As vsVersions) As DTE
        Dim programID As String, IDEname As String

        ' The ProgID chosen here decides which installed IDE COM starts; IDEname is used only in
        ' the exception message.
        Select Case vsVersion
            Case vsVersions.vs2002
                programID = "VisualStudio.DTE.7"
                IDEname = "Visual Studio .NET 2002"
            Case vsVersions.vs2003
                programID = "VisualStudio.DTE.7.1"
                IDEname = "Visual Studio .NET 2003"
            Case vsVersions.vs2005
                programID = "VisualStudio.DTE.8.0"
                IDEname = "Visual Studio 2005"
            Case vsVersions.vs2008
                programID = "VisualStudio.DTE.9.0"
                IDEname = "Visual Studio 2008"
            Case vsVersions.vs2010
                programID = "VisualStudio.DTE.10.0"
                IDEname = "Visual Studio 2010"
            Case vsVersions.vs2012
                programID = "VisualStudio.DTE.11.0"
                IDEname = "Visual Studio 2012"
            Case vsVersions.vs2013
                programID = "VisualStudio.DTE.12.0"
                IDEname = "Visual Studio 2013"
            Case vsVersions.vs2015
                programID = "VisualStudio.DTE.14.0"
                IDEname = "Visual Studio 2015"
            Case Else
                programID = "VisualStudio.DTE"
                IDEname = "Visual Studio"
        End Select

        Try
            objDteCreationEndTime = Nothing ' Set to nothing to prevent early TRUE
            objDteCreationStartTime = Date.Now()

            ' The creation window brackets this call: the start is set just before it, and the end
            ' is set in Finally whether the call succeeds or throws. ObjDteCreationPending and
            ' GetDevenvProcessSpawnedByMe both read this window.
            getProperDTE = CType(CreateObject(programID), DTE)

        Catch ex As Exception
            Throw New VisualStudioNotFoundException(IDEname)
        Finally
            objDteCreationEndTime = Date.Now()
        End Try
        ' Covers CreateObject returning Nothing without throwing.
        If getProperDTE Is Nothing Then
            Throw New VisualStudioNotFoundException(IDEname)
        End If
    End Function

    ''' <summary>
    ''' Kills the devenv process that GetDevenvProcessSpawnedByMe picks; if it finds none, nothing
    ''' happens.
    ''' </summary>
    Private Function KillDevenvProcessSpawnedByMe() As Integer
        Dim procDevenv As System.Diagnostics.Process = GetDevenvProcessSpawnedByMe()
        If procDevenv IsNot Nothing Then
            procDevenv.Kill()
        End If
    End Function

    ''' <summary>
    ''' Picks a running devenv whose command line contains both devenv.exe and -Embedding, as
    ''' COM-launched instances do, and whose start time falls inside the creation window. For
    ''' example, if creation started at tick 1000 and ended at 5000, a process started at 3000
    ''' matches and one started at 900 does not. If the end time is unset, any start at or after
    ''' 1000 matches.
    ''' </summary>
    Private Function GetDevenvProcessSpawnedByMe() As System.Diagnostics.Process
        Dim procsDevenv() As System.Diagnostics.Process = System.Diagnostics.Process.GetProcessesByName("devenv")
        Dim procExtra As ProcessEx
        For Each pDev As System.Diagnostics.Process In procsDevenv
            procExtra = New ProcessEx(pDev)
            ' Nothing is picked before creation has started, because the start time must already
            ' be recorded.
            If procExtra.CommandLine.Contains("devenv.exe") AndAlso _
            procExtra.CommandLine.Contains("-Embedding") AndAlso _
            objDteCreationStartTime <> CDate(Nothing) Then
                ' If we have already started to create the objDTE
                Dim dteStillNotCreated As Boolean = (pDev.StartTime.Ticks >= objDteCreationStartTime.Ticks)

                If dteStillNotCreated Then
                    If objDteCreationEndTime <> CDate(Nothing) Then
                        dteStillNotCreated = (pDev.StartTime.Ticks <= objDteCreationEndTime.Ticks)
                        ' Maybe we have just secured the objDTE
                    End If
                End If

                If dteStillNotCreated Then
                    ' The first matching process that is still running is returned; processes that
                    ' have exited are passed over.
                    If Not pDev.HasExited Then
                        Return pDev
                    End If
                End If
            End If
        Next

        Return Nothing ' No suitable procDevenv found: we missed it!
    End Function

    ''' <summary>
    ''' Closes the IDE when the console is closing, and any error is swallowed. CloseIde's guard
    ''' keeps this from quitting an IDE that Main has already quit.
    ''' </summary>
    Private Sub consoleEvents_Closing(ByVal sender As Object, ByVal e As ConsoleClosingEventArgs) Handles consoleEvents.Closing
        Try
            Dim title As String = Environment.GetCommandLineArgs()(0)
            title = System.IO.Path.GetFileName(title)
            CloseIde(objDTE)
        Catch ex As Exception
            ' Ok, we did our best
        End Try
    End Sub

    ''' <summary>
    ''' Returns "Nothing" for a null reference instead of throwing.
    ''' </summary>
    Private Function ToStr(ByVal obj As Object) As String
        If obj Is Nothing Then
            Return "Nothing"
        End If

        Return obj.ToString
    End Function


    ''' <summary>
    ''' Prints the interactive user, the account running this process and the SID of each group in
    ''' its Windows token.
    ''' </summary>
    Private Sub PrintSystemInfo()
        Console.WriteLine("Logged in user=" & System.Windows.Forms.SystemInformation.UserName)
        Console.WriteLine("Account used by this process=" & Environment.UserName)

        Dim grp As System.Security.Principal.IdentityReference
        For Each grp In System.Security.Principal.WindowsIdentity.GetCurrent().Groups
            Console.WriteLine(" Group=" & grp.Value)
        Next
    End Sub

End Module
