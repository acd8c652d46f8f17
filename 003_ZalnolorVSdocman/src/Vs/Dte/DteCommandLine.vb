Option Explicit On 
Option Strict On

Namespace Vs.Dte

    '''<summary> Implements the ICommandLineConnector interface for the VS DTE programming model. </summary>
    Public Class DteCommandLine
        Implements ICommandLineConnector


#Region " Constructor variables "

        Private ReadOnly _dte As EnvDTE.DTE

#End Region


#Region " Constructor "

        ' Contains the settings for the build procedure
        Private _preferences As New Settings.Preferences

        ' Name of log file created during compilation
        Private _cmdLineLogFile As String = Nothing

        '''<summary> Validates and sets the Preferences parameter. </summary>
        Friend Property Preferences() As Settings.Preferences
            Get
                Return Me._preferences
            End Get
            Set(ByVal value As Settings.Preferences)
                ' Rejects Nothing; the constructor goes through this setter, so a null prefs also
                ' fails construction.
                If value Is Nothing Then
                    Throw New NullReferenceException("Preferences")
                End If
                Me._preferences = value
            End Set
        End Property

        Public Property CmdLineLogFile() As String Implements ICommandLineConnector.CmdLineLogFile
            Get
                Return Me._cmdLineLogFile
            End Get
            Set(ByVal value As String)
                Me._cmdLineLogFile = value
            End Set
        End Property

        Public ReadOnly Property IsSolutionFullyLoaded() As Boolean Implements ICommandLineConnector.IsSolutionFullyLoaded
            Get
                Return DteProjectHelper.IsSolutionReady(_dte)
            End Get
        End Property

        ''' <summary> Build the new command line class </summary>
        ''' <param name="dte">The IDE</param>
        ''' <param name="prefs">The instance of preferences to use in building documentation</param>
        ''' <param name="logFile">A log file name</param>
        Friend Sub New(ByVal dte As EnvDTE.DTE, ByVal prefs As Settings.Preferences, ByVal logFile As String)
            ' Every command uses _dte, so a missing IDE is rejected at construction.
            If dte Is Nothing Then
                Throw New NullReferenceException("dte")
            End If
            Me._dte = dte
            Me.Preferences = prefs
            Me.CmdLineLogFile = logFile
        End Sub

#End Region

#Region " Command line interface methods "

        ''' <summary>
        ''' Every exception is logged and swallowed; callers get no failure signal and must rely
        ''' on the log.
        ''' </summary>
        Public Sub CompileProjectCommandLine(ByVal projectName As String, ByVal projectProfileName As String) Implements ICommandLineConnector.CompileProjectCommandLine
            '---------------------------------------------------------------
            ' Compiles the project from the command line
            '---------------------------------------------------------------

            Try
                ' The logger is configured before the search so the not-found warning below
                ' reaches the log file.
                Logging.LoggerSetup.Configure(HelpSettings.Logger, _dte, Me.CmdLineLogFile, Nothing, VsWindowUtil.IsInteractive(_dte), Me.Preferences)

                '------------------------------
                'Find the project to compile
                '------------------------------

                Dim projectToCompile As EnvDTE.Project = Nothing

                ' Names match case-insensitively; with duplicate names the first project in
                ' GetAllProjects order wins.
                For Each p As EnvDTE.Project In DteProjectHelper.GetAllProjects(_dte)
                    If p.Name.ToLower = projectName.ToLower Then
                        projectToCompile = p
                        Exit For
                    End If
                Next

                If Not projectToCompile Is Nothing Then

                    ' Compiles and sets the project and project profile that have been set from command line
                    Dim projectProfileList As New List(Of Settings.ProjectProfile)
                    Dim projectProfile As New Settings.ProjectProfile
                    Settings.ProjectSettings2.LoadProfileForProject(projectToCompile, projectProfileName, projectProfile)
                    ' Only the matched project is compiled; the list holds just its profile.
                    projectProfileList.Add(projectProfile)

                    Me.CompileProject(projectProfileList)

                Else
                    HelpSettings.Logger.WriteWarning(String.Format("Documentation for the {0} project couldn't be compiled. The project was probably not found or supported.", projectName))
                End If

            Catch ex As Exception
                HelpSettings.Logger.Write("ERROR:" & vbCrLf & ex.ToString)
            End Try

        End Sub

        Public Sub CompileSolutionCommandLine(ByVal solutionProfileName As String) Implements ICommandLineConnector.CompileSolutionCommandLine
            '----------------------------------------------------------------
            ' Compiles all projects in the solution from the command line
            '----------------------------------------------------------------

            Try
                ' Profiles load before the logger is configured, so failures here are swallowed
                ' before logging is set up for this run.
                Dim solutionProfile As Settings.SolutionProfile = Settings.SolutionProfileStore.LoadNamedProfile(_dte, solutionProfileName)
                Dim projectList As ProjectCollection = solutionProfile.GetIncludedProjects(_dte.Solution)

                Dim projectProfileList As New List(Of Settings.ProjectProfile)
                For Each p As EnvDTE.Project In projectList
                    Dim projectProfile As New Settings.ProjectProfile
                    ' Each project uses the profile name its solution profile records for it.
                    Settings.ProjectSettings2.LoadProfileForProject(p, solutionProfile.GetProjectInfo(p).ProfileName, projectProfile)
                    projectProfileList.Add(projectProfile)
                Next

                Logging.LoggerSetup.Configure(HelpSettings.Logger, _dte, Me.CmdLineLogFile, Nothing, VsWindowUtil.IsInteractive(_dte), Me.Preferences)
                CompileProject(projectProfileList)
            Catch
                'Do nothing
            End Try
        End Sub

        ''' <summary>
        ''' Unlike CompileProject, all projects go to one HelpCompiler and one output, with the
        ''' shared common profile.
        ''' </summary>
        Public Sub CompileSolutionToSingleDocCommandLine(ByVal solutionProfileName As String) Implements ICommandLineConnector.CompileSolutionToSingleDocCommandLine
            '-----------------------------------------------------------------------
            ' Compiles all projects in the solution to a single doc from command line
            '-----------------------------------------------------------------------

            Try
                Dim solutionProfile As Settings.SolutionProfile = Settings.SolutionProfileStore.LoadNamedProfile(_dte, solutionProfileName)
                Logging.LoggerSetup.Configure(HelpSettings.Logger, _dte, Me.CmdLineLogFile, Nothing, VsWindowUtil.IsInteractive(_dte), Me.Preferences)
                Dim projectList As ProjectCollection = solutionProfile.GetIncludedProjects(_dte.Solution)
                Dim projectProfileList As New List(Of Settings.ProjectProfile)
                For Each p As EnvDTE.Project In projectList
                    Dim projectProfile As New Settings.ProjectProfile
                    Settings.ProjectSettings2.LoadProfileForProject(p, solutionProfile.GetProjectInfo(p).ProfileName, projectProfile)
                    projectProfileList.Add(projectProfile)
                Next

                Dim commonProfile As Settings.CommonProfile = solutionProfile.CommonProjectProfile

                Try
                    ' The doc path is the folder of the running assembly: C:\Tools\vsdocman.dll
                    ' becomes C:\Tools. With no separator the full location stays; if the lookup
                    ' throws, the earlier value is kept.
                    HelpSettings.CurrentDocPath = Reflection.Assembly.GetExecutingAssembly.Location
                    Dim pos As Integer = InStrRev(HelpSettings.CurrentDocPath, IO.Path.DirectorySeparatorChar)
                    If pos <> 0 Then
                        HelpSettings.CurrentDocPath = Left(HelpSettings.CurrentDocPath, pos - 1)
                    End If
                Catch
                    'Do nothing
                End Try

                ' The help file is expected beside the assembly.
                HelpSettings.HelpFileName = System.IO.Path.Combine(HelpSettings.CurrentDocPath, "vsdocman.chm")
                ' Add blank line
                HelpSettings.Logger.Write(String.Empty)
                HelpSettings.Logger.Write("*********************************************************")
                HelpSettings.Logger.Write("Compiling from command line")
                HelpSettings.Logger.Write(DateTime.Now.ToString("G", System.Globalization.DateTimeFormatInfo.InvariantInfo))
                HelpSettings.Logger.Write("*********************************************************")
                HelpSettings.Logger.Write("")
                ' Cleared before compiling so a flag set by an earlier run does not carry over.
                FileSaver._errorReported = False
                Dim singleDocCompiler As New HelpCompiler(Me.Preferences)
                singleDocCompiler.CompileSolution(_dte, projectProfileList, commonProfile)
            Catch ex As Exception
                HelpSettings.Logger.Write("ERROR:" & vbCrLf & ex.ToString)
            End Try


        End Sub

#End Region


#Region " Compile Project(s) from command line "

        ''' <summary>
        ''' One Try wraps the loop, so an exception in one project stops all later ones and is
        ''' logged.
        ''' </summary>
        Private Sub CompileProject(ByVal projectProfileList As List(Of Settings.ProjectProfile))
            '-------------------------------------------------
            ' This procedure is used to complile the project
            ' from the command line
            '-------------------------------------------------

            Try
                Dim compiler As New HelpCompiler(Me.Preferences)
                Try
                    HelpSettings.CurrentDocPath = Reflection.Assembly.GetExecutingAssembly.Location
                    Dim pos As Integer = InStrRev(HelpSettings.CurrentDocPath, IO.Path.DirectorySeparatorChar)
                    If pos <> 0 Then
                        HelpSettings.CurrentDocPath = Left(HelpSettings.CurrentDocPath, pos - 1)
                    End If
                Catch
                    'Do nothing
                End Try

                HelpSettings.HelpFileName = System.IO.Path.Combine(HelpSettings.CurrentDocPath, "vsdocman.chm")

                ' Add blank line
                HelpSettings.Logger.Write(String.Empty)

                HelpSettings.Logger.Write("*********************************************************")
                HelpSettings.Logger.Write("Compiling from command line")
                HelpSettings.Logger.Write(DateTime.Now.ToString("G", System.Globalization.DateTimeFormatInfo.InvariantInfo))
                HelpSettings.Logger.Write("*********************************************************")
                HelpSettings.Logger.Write("")

                ' Flushed so the header is written before the long compile begins.
                HelpSettings.Logger.Flush()

                For Each projectProfile As Settings.ProjectProfile In projectProfileList
                    ' A fresh compiler and a cleared error flag for each project; the full list is
                    ' passed so each compile sees every profile in the run.
                    compiler = New HelpCompiler(Me.Preferences)
                    FileSaver._errorReported = False
                    compiler.CompileProject(_dte, projectProfile, projectProfileList)
                Next
            Catch ex As Exception
                HelpSettings.Logger.Write("ERROR:" & vbCrLf & ex.ToString)
            End Try
        End Sub

#End Region

#Region " OpenProject command line "

        ''' <summary>
        ''' Searches from the first top-level Solution Explorer item, since DTE collections are
        ''' 1-based. If no project matches, Select on Nothing throws and is swallowed, so nothing
        ''' changes.
        ''' </summary>
        Public Sub ActivateProject(ByVal projectPath As String) Implements ICommandLineConnector.ActivateProject
            '-------------------------------------------------
            ' Activates a project from command line
            '-------------------------------------------------
            Try
                Dim uiHier As EnvDTE.UIHierarchy = CType(_dte.Windows.Item(EnvDTE.Constants.vsWindowKindSolutionExplorer).Object, EnvDTE.UIHierarchy)
                Dim projUIHierItem As EnvDTE.UIHierarchyItem = uiHier.UIHierarchyItems.Item(1)
                Dim projItem As EnvDTE.UIHierarchyItem = FindProject(projUIHierItem, projectPath)

                projItem.Select(EnvDTE.vsUISelectionType.vsUISelectionTypeSelect)
            Catch
                'Do Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Depth-first search comparing full project paths case-insensitively; returns the first
        ''' match or Nothing.
        ''' </summary>
        Private Function FindProject(ByVal uihierarchyItem As EnvDTE.UIHierarchyItem, ByVal projectPath As String) As EnvDTE.UIHierarchyItem
            '-------------------------------------------------
            ' Find the project UIHierarchyItem
            '-------------------------------------------------
            Dim objProj As EnvDTE.Project

            projectPath = projectPath.ToLower()

            If TypeOf uihierarchyItem.Object Is EnvDTE.Project Then

                'Get the project object
                objProj = CType(uihierarchyItem.Object, EnvDTE.Project)

                'return if this is the project that we are looking for
                If objProj.FullName.ToLower() = projectPath Then
                    Return uihierarchyItem
                End If
            ElseIf TypeOf uihierarchyItem.Object Is EnvDTE.ProjectItem Then
                ' Projects inside solution folders appear as ProjectItems whose SubProject is the
                ' project; for other items it is Nothing.
                objProj = CType(uihierarchyItem.Object, EnvDTE.ProjectItem).SubProject

                If Not objProj Is Nothing Then

                    'return if this is the project that we are looking for
                    If objProj.FullName.ToLower() = projectPath Then
                        Return uihierarchyItem
                    End If
                End If
            End If

            'Return if current not a valid uhierarchyItem
            If uihierarchyItem.UIHierarchyItems Is Nothing Then
                Return Nothing
            End If

            'Return if no chidren
            If uihierarchyItem.UIHierarchyItems.Count <= 0 Then
                Return Nothing
            End If

            Dim uiHi As EnvDTE.UIHierarchyItem
            Dim pUIHI As EnvDTE.UIHierarchyItem
            'Search recursively
            For Each uiHi In uihierarchyItem.UIHierarchyItems
                pUIHI = FindProject(uiHi, projectPath)
                If Not pUIHI Is Nothing Then
                    Return pUIHI
                End If
            Next

            'Nothing found
            Return Nothing
        End Function

#End Region

#Region " Load project command line "

        ''' <summary>
        ''' Exclusive is False, so the project is added to the open solution rather than replacing
        ''' it. Unlike the compile commands, errors propagate to the caller.
        ''' </summary>
        Public Sub LoadProject(ByVal projectPath As String) Implements ICommandLineConnector.LoadProject
            '-------------------------------------------------
            ' Loads a project from the command line
            '-------------------------------------------------

            _dte.Solution.AddFromFile(projectPath, False)

        End Sub

#End Region

#Region " LoadSolution command line "

        ''' <summary>
        ''' Errors propagate to the caller, unlike the compile commands.
        ''' </summary>
        Public Sub LoadSolution(ByVal solutionPath As String) Implements ICommandLineConnector.LoadSolution
            '-------------------------------------------------
            ' Loads the solution from the command line
            '-------------------------------------------------

            _dte.Solution.Open(solutionPath)


        End Sub

#End Region

    End Class

End Namespace
