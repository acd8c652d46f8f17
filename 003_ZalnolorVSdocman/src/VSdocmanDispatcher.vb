' Keeps one dispatcher per Visual Studio automation object and routes the add-in's commands to
' helper objects: opening the main form, inserting XML comments or description attributes, showing
' the comment editor, and compiling documentation. GetDispatcher creates and caches the instance
' and runs Initialize, which finds the help folder and loads preferences. InitializeGuiMode must
' then run to create the caret tracker and comment editor host. Preferences assigned through
' CurrentPreferences are pushed to whichever helpers exist. CompileProjectList drives a progress
' dialog through the compilation and pumps messages until the user closes it. Terminate releases
' the GUI helpers, flushes the logger and deletes the temp folder.
Imports System.Threading
Imports System.ComponentModel
Imports System.IO
Imports EnvDTE
Imports EnvDTE80
Imports Zalnolor.VSdocman.Vs.Dte
Imports Zalnolor.VSdocman.Settings
Imports Zalnolor.VSdocman.Logging

Public Class VSdocmanDispatcher

  ''' <summary>
  ''' Shared by all instances, so each DTE object maps to exactly one dispatcher. No shown code
  ''' removes entries, so after Terminate the entry stays, and the next GetDispatcher call
  ''' re-initializes it because IsInitialized is then False.
  ''' </summary>
  Private Shared ReadOnly _dispatchers As New Dictionary(Of EnvDTE.DTE, VSdocmanDispatcher)
  Private ReadOnly _dte As EnvDTE.DTE
  Private _caretTracker As CaretTracker
  ''' <summary>
  ''' Created only by InitializeGuiMode; until then it is Nothing, so ShowCommentEditor depends on
  ''' GUI mode having been set up.
  ''' </summary>
  Private _commentEditorHost As CommentEditorHost
  ''' <summary>
  ''' Created on the first OpenVsdocman call and reused afterwards; CompileProjectList also passes
  ''' it as the owner of the progress dialog.
  ''' </summary>
  Private _mainForm As VSdocmanMainForm
  Private _preferences As Preferences = New Preferences
  Private _isInitialized As Boolean = False
  Private _commandLine As DteCommandLine = Nothing
  ''' <summary>
  ''' True only while CompileProjectList is compiling a non-empty list; every exit path of that
  ''' method sets it back to False.
  ''' </summary>
  Friend _isCompiling As Boolean = False

#Region " Properties "

  Private Property CurrentPreferences() As Preferences
    Get
      Return _preferences
    End Get
    Set(ByVal value As Preferences)
      _preferences = value
      PropagatePreferences()
    End Set
  End Property

  Public Property IsInitialized() As Boolean
    Get
      Return _isInitialized
    End Get
    Private Set(ByVal value As Boolean)
      _isInitialized = value
    End Set
  End Property

  ''' <summary>
  ''' Created lazily with the preferences current at that moment; later replacements reach it
  ''' through PropagatePreferences.
  ''' </summary>
  Public ReadOnly Property CmdLineConnector() As ICommandLineConnector
    Get
      If _commandLine Is Nothing Then
        _commandLine = New DteCommandLine(_dte, CurrentPreferences, Nothing)
      End If

      Return _commandLine
    End Get
  End Property

#End Region

  ''' <summary>
  ''' Private, so instances come only from GetDispatcher and its cache.
  ''' </summary>
  Private Sub New(ByVal dte As EnvDTE.DTE)
    If dte Is Nothing Then
      Throw New ArgumentNullException("dte")
    End If

    _dte = dte
  End Sub

  ''' <summary>
  ''' Initialization runs whenever the cached instance reports IsInitialized as False, including
  ''' after Terminate, so callers always receive an initialized dispatcher.
  ''' </summary>
  Public Shared Function GetDispatcher(ByVal dte As EnvDTE.DTE) As VSdocmanDispatcher
    Dim returnValue As VSdocmanDispatcher

    If _dispatchers.ContainsKey(dte) Then
      returnValue = _dispatchers(dte)
    Else
      returnValue = New VSdocmanDispatcher(dte)
      _dispatchers.Add(dte, returnValue)
    End If

    If Not returnValue.IsInitialized Then
      returnValue.Initialize()
    End If

    Return returnValue
  End Function

  ''' <summary>
  ''' Forwards to the DTE overload so callers holding either interface use the same cache.
  ''' </summary>
  Public Shared Function GetDispatcher(ByVal dte As EnvDTE80.DTE2) As VSdocmanDispatcher
    Return GetDispatcher(DirectCast(dte, EnvDTE.DTE))
  End Function

  ''' <summary>
  ''' Failures while finding the folder or loading preferences are swallowed, so IsInitialized
  ''' becomes True even if the preferences keep their defaults.
  ''' </summary>
  Public Sub Initialize()
    Try
      HelpSettings.CurrentDocPath = System.Reflection.Assembly.GetExecutingAssembly.Location
      Dim separatorIndex As Integer

      ' ... zjisteni adresare odkud je vsdocman zavolan
      separatorIndex = InStrRev(HelpSettings.CurrentDocPath, IO.Path.DirectorySeparatorChar)
      If separatorIndex = 0 Then
      Else
        ' Keeps only the folder, e.g. "C:\Tools\vsdocman.dll" becomes "C:\Tools". Without a separator
        ' the full location is kept.
        HelpSettings.CurrentDocPath = Left(HelpSettings.CurrentDocPath, separatorIndex - 1)
      End If

    Catch
    End Try
    ' ... nacteni nastaveni:
    Try
      ' Goes through the property so propagation runs; on the first call the helpers are still
      ' Nothing, so nothing is pushed.
      CurrentPreferences = ProfileSettings.LoadPreferences(_dte)
    Catch
    End Try

    ' With CurrentDocPath "C:\Tools" the help file becomes "C:\Tools\vsdocman.chm".
    HelpSettings.HelpFileName = System.IO.Path.Combine(HelpSettings.CurrentDocPath, "vsdocman.chm")

    IsInitialized = True
  End Sub

  Public Sub InitializeGuiMode(ByVal toolWindowProvider As IToolWindowProvider)
    If Not IsInitialized Then
      Initialize()
    End If

    ' The cast requires the automation object to implement DTE2.
    _caretTracker = New CaretTracker(DirectCast(_dte, DTE2))
    ' The host receives the same tracker and the current preferences object; later preference
    ' changes reach it through PropagatePreferences.
    _commentEditorHost = New CommentEditorHost(_dte, toolWindowProvider, CurrentPreferences, _caretTracker)
  End Sub

  Public Sub Terminate()
    IsInitialized = False

    ' ... zavreme editor komentaru, je-li otevren
    If _commentEditorHost IsNot Nothing Then
      ' The host is disposed before the tracker it was given at construction.
      _commentEditorHost.Dispose()
      _commentEditorHost = Nothing
    End If

    ' ... shutdown logger:
    HelpSettings.Logger.Flush()

    If _caretTracker IsNot Nothing Then
      _caretTracker.Dispose()
      _caretTracker = Nothing
    End If

    ' ... smazeme vyhrazeny :) adresar v docasnem adresari
    Try
      Dim tempFolder As String
      ' Delete with True removes the folder and everything in it; errors such as locked files are
      ' ignored so shutdown continues.
      tempFolder = IO.Path.Combine(IO.Path.GetTempPath(), "VSdocman\")
      If System.IO.Directory.Exists(tempFolder) Then
        System.IO.Directory.Delete(tempFolder, True)
      End If
    Catch
    End Try

  End Sub

  ''' <summary>
  ''' Hands the same preferences object to both helpers, skipping any that have not been created
  ''' yet.
  ''' </summary>
  Private Sub PropagatePreferences()
    If _commentEditorHost IsNot Nothing Then
      _commentEditorHost.UserPreferences = CurrentPreferences
    End If
    If _commandLine IsNot Nothing Then
      _commandLine.Preferences = CurrentPreferences
    End If
  End Sub

  Public Sub FirstTimeUseAction()
    Try
      ' ... first time uses the product -> show welcome screen
      If RegistryStorage.HasStoredValue() = False Then
        Dim welcome As New WelcomeScreen(_dte)
        Dim win As MainWindowHandleSource = New MainWindowHandleSource(_dte)
        ' The dialog is modal, owned by the Visual Studio main window; it appears only while
        ' RegistryStorage reports no stored value.
        welcome.ShowDialog(win)
      End If
    Catch
    End Try
  End Sub

  Public Sub OpenVsdocman()
    Try
      EditorBusyState.Refresh()

      ' The form is created before the busy check, so it exists even when the method returns
      ' early.
      If _mainForm Is Nothing Then
        ' ... this code prevents a warning message in Visual Studio (16.04.2010)
        Dim originalLicenseContext As LicenseContext = Nothing
        If LicenseManager.UsageMode = LicenseUsageMode.Designtime Then
          originalLicenseContext = LicenseManager.CurrentContext
          LicenseManager.CurrentContext = Nothing
        End If

        _mainForm = New VSdocmanMainForm
        If originalLicenseContext IsNot Nothing Then
          LicenseManager.CurrentContext = originalLicenseContext
        End If
      End If

      ' Leaves without showing the form when the editor is busy.
      If EditorBusyState.IsBusy() Then
        Exit Sub
      End If

      ' ... check for updates
      Dim checker As UpdateChecker = New UpdateChecker
      checker.CheckForUpdatesOnStartup(_dte, CurrentPreferences)

      _mainForm.Dte = _dte

      _mainForm.Dispatcher = Me
      Dim activeProfile As ProjectProfile = Nothing
      ' Without an active project the form receives Nothing instead of a profile.
      If DteProjectHelper.GetActiveProject(_dte) IsNot Nothing Then
        activeProfile = New ProjectProfile
        LoadActiveProjectProfile(activeProfile)
      End If
      _mainForm.InitializeForProject(_dte, activeProfile)

      Dim win As MainWindowHandleSource = New MainWindowHandleSource(_dte)
      _mainForm.Enabled = True
      ' Modal, so the preferences reload below runs only after the form closes.
      _mainForm.ShowDialog(win)

      ' ... update Preferences in dispatcher to have the Preferences aways up-to-date:
      CurrentPreferences = ProfileSettings.LoadPreferences(_dte)


    Catch
    End Try
  End Sub

  Public Sub AddXmlComment()
    Try
      EditorBusyState.Refresh()

      ' Checked after Refresh so the decision uses the current state.
      If EditorBusyState.IsBusy() Then
        Exit Sub
      End If

      EditorBusyState.SetBusy(False)

      ' ... check for updates:
      Dim checker As UpdateChecker = New UpdateChecker
      checker.CheckForUpdatesOnStartup(_dte, CurrentPreferences)

      ' The comment insertion itself is delegated; any exception from it is discarded.
      CodeMember2.InsertComment(_dte)
    Catch
    End Try
  End Sub

  Public Sub ShowCommentEditor()
    Try
      _commentEditorHost.ShowEditor()
    Catch

    End Try
  End Sub

  Public Sub AddDescriptionAttribute()
    Try
      EditorBusyState.Refresh()

      If EditorBusyState.IsBusy() Then
        Exit Sub
      End If

      EditorBusyState.SetBusy(False)

      ' ... check for updates:
      Dim checker As UpdateChecker = New UpdateChecker
      checker.CheckForUpdatesOnStartup(_dte, CurrentPreferences)

      CodeMember2.InsertDescription(_dte)
    Catch
    End Try
  End Sub

  Public Sub CompileProjectCommandLine(ByVal projectName As String, ByVal projectProfileName As String)
    Try
      ' Using the property creates the connector on first use.
      CmdLineConnector.CompileProjectCommandLine(projectName, projectProfileName)
    Catch
    End Try
  End Sub

  Public Sub CompileSolutionCommandLine(ByVal solutionProfileName As String)
    Try
      CmdLineConnector.CompileSolutionCommandLine(solutionProfileName)
    Catch
    End Try
  End Sub

  Public Sub CompileSolutionToSingleDocCommandLine(ByVal solutionProfileName As String)
    Try
      CmdLineConnector.CompileSolutionToSingleDocCommandLine(solutionProfileName)
    Catch
    End Try
  End Sub

  ''' <summary>
  ''' Shows a progress dialog owned by the main form with its saved bounds restored, and directs the
  ''' logger to it. An empty list only reports that nothing is selected. With singleDocument, one
  ''' HelpCompiler builds every profile into one output using the solution's common profile;
  ''' otherwise a new compiler runs per profile. FileSaver._errorReported set after a compile is
  ''' treated as a user cancel and jumps to WaitForClose, so with three profiles cancelled during
  ''' the second, the third is never compiled.
  ''' </summary>
  Friend Sub CompileProjectList(ByVal projectProfiles As List(Of ProjectProfile), ByVal activeSolutionProfile As SolutionProfile, ByVal singleDocument As Boolean, ByVal prefs As Preferences)
    Dim bounds As ProgressDlg.WindowBounds = New ProgressDlg.WindowBounds
    Try
      _isCompiling = False

      Dim launcher As ProgressDlg.ProgressDlgLauncher = New ProgressDlg.ProgressDlgLauncher
      HelpSettings.ProgressDialog = launcher.StartProgressDialog(_mainForm, _dte)
      ProgressDlg.LoadWindowBounds(bounds, _dte)
      HelpSettings.ProgressDialog.ApplyWindowBounds(bounds)

      ' ... opens the log file
      LoggerSetup.Configure(HelpSettings.Logger, _dte, Nothing, HelpSettings.ProgressDialog, True, prefs)

      HelpSettings.ProgressDialog.SetLogText(String.Empty)

      If projectProfiles.Count = 0 Then
        HelpSettings.ProgressDialog.SetPictureBoxVisible(False)
        HelpSettings.ProgressDialog.SetOKButtonEnabled(True)
        HelpSettings.ProgressDialog.SetShowButtonEnabled(False)
        HelpSettings.ProgressDialog.SetCancelButtonEnabled(False)
        HelpSettings.ProgressDialog.SetStatus("")
        HelpSettings.ProgressDialog.SetFormTitle("Compilation stopped")
        HelpSettings.Logger.Write("Finished")
        HelpSettings.Logger.Write("There is no project included for compilation in active solution profile.")
        HelpSettings.Logger.Write("Go to VSdocman's Profile Manager to select the project(s) to compile.")
      Else
        _isCompiling = True
        If singleDocument Then
          HelpSettings.ProgressDialog.SetFormTitle("Compiling, please wait...")
          HelpSettings.ProgressDialog.SetStatus("Analysing the project...")
          HelpSettings.ProgressDialog.SetOKButtonEnabled(False)
          HelpSettings.ProgressDialog.SetShowButtonEnabled(False)
          HelpSettings.ProgressDialog.SetCancelButtonEnabled(True)
          ' Reset before each compile so a flag left from an earlier run does not mark this one as
          ' cancelled.
          FileSaver._errorReported = False
          HelpSettings.ProgressDialog.SetPictureBoxVisible(True)

          Dim compiler As HelpCompiler = New HelpCompiler(prefs)
          compiler.CompileSolution(_dte, projectProfiles, activeSolutionProfile.CommonProjectProfile)
          ' The output path comes from the template value "vbdoc-help-file", and the Show button
          ' is enabled below so the user can open it.
          HelpSettings.ProgressDialog.SetOutputPath(compiler.Template.GetValue("vbdoc-help-file", False))

          HelpSettings.ProgressDialog.SetPictureBoxVisible(False)
          HelpSettings.ProgressDialog.SetOKButtonEnabled(True)
          HelpSettings.ProgressDialog.SetShowButtonEnabled(True)
          HelpSettings.ProgressDialog.SetCancelButtonEnabled(False)
          HelpSettings.ProgressDialog.SetStatus("")
          If FileSaver._errorReported = False Then
            HelpSettings.ProgressDialog.SetFormTitle("Compilation status:")
          Else
            HelpSettings.ProgressDialog.SetFormTitle("Compilation aborted by user")
            HelpSettings.ProgressDialog.SetShowButtonEnabled(False)
            singleDocument = False
            GoTo WaitForClose
          End If
        Else
          For Each profile As ProjectProfile In projectProfiles
            Dim compiler As HelpCompiler = New HelpCompiler(prefs)
            HelpSettings.ProgressDialog.SetFormTitle("Compiling, please wait...")
            HelpSettings.ProgressDialog.SetStatus("Analysing the project...")
            HelpSettings.ProgressDialog.SetOKButtonEnabled(False)
            HelpSettings.ProgressDialog.SetShowButtonEnabled(False)
            HelpSettings.ProgressDialog.SetCancelButtonEnabled(True)
            FileSaver._errorReported = False
            HelpSettings.ProgressDialog.SetPictureBoxVisible(True)
            compiler.CompileProject(_dte, profile, projectProfiles)
            HelpSettings.ProgressDialog.SetOutputPath(compiler.Template.GetValue("vbdoc-help-file", False))
            HelpSettings.ProgressDialog.SetPictureBoxVisible(False)
            HelpSettings.ProgressDialog.SetOKButtonEnabled(True)
            HelpSettings.ProgressDialog.SetShowButtonEnabled(True)
            HelpSettings.ProgressDialog.SetCancelButtonEnabled(False)
            HelpSettings.ProgressDialog.SetStatus("")
            If FileSaver._errorReported Then
              HelpSettings.ProgressDialog.SetFormTitle("Compilation aborted by user")
              HelpSettings.ProgressDialog.SetShowButtonEnabled(False)
              singleDocument = False
              GoTo WaitForClose
            Else
              HelpSettings.ProgressDialog.SetFormTitle("Compilation status:")
            End If
          Next profile
        End If
      End If

      singleDocument = False
      _isCompiling = False
    Catch abortEx As System.Threading.ThreadAbortException

      Try
        ' Only an abort carrying the state "VSdocman stopped" is cancelled with ResetAbort,
        ' letting execution continue to WaitForClose; any other abort is raised again at the end
        ' of this Catch by the runtime. The inner Catch ignores a missing ExceptionState.
        If abortEx.ExceptionState.ToString = "VSdocman stopped" Then
          Threading.Thread.ResetAbort()
          HelpSettings.ProgressDialog.SetFormTitle("Compilation aborted by user")
          HelpSettings.ProgressDialog.SetPictureBoxVisible(False)
          HelpSettings.ProgressDialog.SetOKButtonEnabled(True)
          HelpSettings.ProgressDialog.SetCancelButtonEnabled(False)
          HelpSettings.ProgressDialog.SetShowButtonEnabled(False)
          singleDocument = False
        End If
      Catch
      End Try
      _isCompiling = False
    Catch ex As Exception
      HelpSettings.ProgressDialog.SetFormTitle("Unspecified error...")
      HelpSettings.Logger.Write("ERROR:" & vbCrLf & ex.ToString)
      HelpSettings.ProgressDialog.SetPictureBoxVisible(False)
      HelpSettings.ProgressDialog.SetOKButtonEnabled(True)
      HelpSettings.ProgressDialog.SetShowButtonEnabled(False)
      HelpSettings.ProgressDialog.SetCancelButtonEnabled(False)
      HelpSettings.ProgressDialog.SetStatus(String.Empty)
      Beep()
      singleDocument = False
      _isCompiling = False
    End Try

WaitForClose:
    _isCompiling = False

    Try

      ' Polls every 100 ms and pumps window messages with DoEvents so the dialog stays responsive
      ' until the user closes it.
      Do While Not HelpSettings.ProgressDialog Is Nothing
        If HelpSettings.ProgressDialog.IsFormDisposed() Then Exit Do

        Threading.Thread.Sleep(100)
        Application.DoEvents()
      Loop
    Catch abortEx As System.Threading.ThreadAbortException
      Try
        If abortEx.ExceptionState.ToString = "VSdocman stopped" Then
          Threading.Thread.ResetAbort()
        End If
      Catch
      End Try
    End Try

    ' Bounds are read after the dialog closes and saved, then a fresh ProgressDlg replaces the
    ' disposed one in HelpSettings.
    bounds = HelpSettings.ProgressDialog._windowBounds
    ProgressDlg.PersistWindowBounds(bounds, _dte)
    HelpSettings.ProgressDialog = New ProgressDlg()
    ' Clears any abort request still pending on this thread so it does not fire after the method
    ' returns.
    If (Threading.Thread.CurrentThread.ThreadState And System.Threading.ThreadState.AbortRequested) <> 0 Then
      Threading.Thread.ResetAbort()
    End If
  End Sub

  Public Sub OnBeforeSolutionClosing()
    Try
      ' Flushes pending log output before the solution closes.
      HelpSettings.Logger.Flush()
    Catch
    End Try
  End Sub

  Public Sub OnProjectRemoved()
    ' ... nothing to do
  End Sub

  ''' <summary>
  ''' Reads the active project's settings from the solution's active profile; on any failure falls
  ''' back to the project's profile named "default", and if that also fails targetProfile is left as
  ''' it was.
  ''' </summary>
  Private Sub LoadActiveProjectProfile(ByVal targetProfile As ProjectProfile)
    Try
      Dim profileStore As New SolutionProfileStore(DirectCast(_dte, _DTE).Solution, False)

      Dim activeProfile As SolutionProfile = profileStore.GetActiveSolutionProfile()
      profileStore.LoadProjectProfileFromSolutionProfile(activeProfile, DteProjectHelper.GetActiveProject(_dte), targetProfile)
    Catch
      Try
        ProjectSettings2.LoadProfileForProject(DteProjectHelper.GetActiveProject(_dte), "default", targetProfile)
      Catch
      End Try
    End Try
  End Sub

End Class
