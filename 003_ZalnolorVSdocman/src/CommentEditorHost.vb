Imports EnvDTE
Imports EnvDTE80

''' <summary>
''' Hosts the comment editor either as a modal dialog or as a single dockable tool window. The
''' tool window and its editor control are created once and reused by later commands, which only
''' reload the comments.
''' </summary>
Friend Class CommentEditorHost
    Implements IDisposable

#Region "Member Variables"

    'Handlers for DTE events.
    <ContextStatic()> Private WithEvents WindowsHandler As WindowEvents
    ''' <summary>
    ''' The DTE event objects are held in fields for the lifetime of the host. Dispose sets them
    ''' to Nothing.
    ''' </summary>
    <ContextStatic()> Private WithEvents DTEhandler As DTEEvents
    <ContextStatic()> Private WithEvents VisibilityHandler As WindowVisibilityEvents

    Private ReadOnly itoolWindowProvider As Vs.Dte.IToolWindowProvider    ' Provides the tool window
    Private ReadOnly _dte As DTE
    Private ReadOnly caretWatcher As CaretTracker
    Private comEditorWnd As EnvDTE.Window                                 ' Window holding the editor GUI
    Private WithEvents editor As Zalnolor.CommentEditor.CommentEditorCtl  ' Non-modal comment editor panel
    Private waitScreenForm As WaitScreen
    ''' <summary>
    ''' Only the first ShowEditor call shows the wait screen.
    ''' </summary>
    Private firstCommand As Boolean = True
    ''' <summary>
    ''' True while this host is focusing or updating the editor itself. DocChange and
    ''' DocActivate then skip their reload, save and apply steps, so the host's own focus
    ''' changes are not treated as user actions.
    ''' </summary>
    Private editorVisibilityChangingByMe As Boolean = False
    ''' <summary>
    ''' Signature of the member last loaded by caret auto-update. A reload happens only when the
    ''' signature at the caret differs. It starts empty, so the first member found always loads.
    ''' </summary>
    Private lastLoadedMemberSignature As String = ""
    ''' <summary>
    ''' Mirrors whether AutoupdateChangePosNonModal is attached to caretWatcher, so AddHandler
    ''' and RemoveHandler each run only when the preference actually changes.
    ''' </summary>
    Private autoUpdateOn As Boolean = False
    Private disposed As Boolean = False
    ''' <summary>
    ''' The window that was active when an editor update started. It is reactivated after a
    ''' WYSIWYG update and then reset to Nothing.
    ''' </summary>
    Private lastActiveWindow As EnvDTE.Window

#End Region

#Region "Properties"

    Public Property UserPreferences() As Zalnolor.VSdocman.Settings.Preferences

#End Region

#Region "Init and shutdown"

    'Constructor
    Public Sub New(ByVal dte As DTE, ByVal toolWindowProvider As Vs.Dte.IToolWindowProvider, ByVal prefs As Zalnolor.VSdocman.Settings.Preferences, ByVal codeEditorsWatcher As CaretTracker)
        Me._dte = dte
        Me.itoolWindowProvider = toolWindowProvider
        UserPreferences = prefs
        Me.caretWatcher = codeEditorsWatcher

        'Get DTE events.
        Try
            ' Each event source is fetched in its own Try, so a failure of one still leaves
            ' the others attached. Nothing as the filter means events for all windows.
            WindowsHandler = CType(dte, _DTE).Events.WindowEvents(Nothing)
        Catch
        End Try
        Try
            DTEhandler = CType(dte, _DTE).Events.DTEEvents
        Catch
        End Try
        Try
            VisibilityHandler = CType(CType(dte, _DTE).Events, Events2).WindowVisibilityEvents(Nothing)
        Catch
        End Try

        'Initialize events according to preferences
        AdviseDocumentChangedEvent()

    End Sub

    'Handles command execution from Tools menu or by shortcut.
    Public Sub ShowEditor()
        Try
            ' DoEvents lets the wait screen paint before the slow first load blocks the UI
            ' thread.
            If firstCommand Then
                firstCommand = False
                'The first command execution takes a while, so we display a splash screen.
                waitScreenForm = New WaitScreen
                waitScreenForm.Show()
                Application.DoEvents()
            End If
            EditorBusyState.Refresh()
            ' When IsBusy returns True, no editor is shown.
            If EditorBusyState.IsBusy() Then
                Exit Sub
            End If
            EditorBusyState.SetBusy(False)
            Dim checker As New UpdateChecker
            checker.CheckForUpdatesOnStartup(Me._dte, UserPreferences)
            ' Create a new project profile based on current selected project in Solution Explorer
            Dim projectProfile As New Zalnolor.VSdocman.Settings.ProjectProfile
            LoadProjectProfile(projectProfile)
            projectProfile.SelectedCodeFiles = Nothing
            ' Show UI
            If Not UserPreferences.useModalEditor Then
                NonmodalEditorLoadComments(projectProfile)
            Else
                ModalEditorLoadComments(projectProfile)
            End If
        Catch ex As Exception
            ' Every exception is swallowed here. Only a Win32Exception whose message contains
            ' "RPC server" produces a message box.
            If TypeOf ex Is System.ComponentModel.Win32Exception Then
                If ex.Message.IndexOf("RPC server") >= 0 Then
                    ' The IDE main window is the owner, so the message box is parented to it.
                    Dim f As MainWindowHandleSource = New MainWindowHandleSource(Me._dte)
                    MessageBox.Show(f, "The comment editor couldn't be started." + ControlChars.NewLine + _
                        "It seems that Print Spooler service is not running." + ControlChars.NewLine + _
                        "This service is required by the editor. Please start" + ControlChars.NewLine + _
                        "the Print Spooler service and try again.", "Cannot start the comment editor", _
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
            ' Errors from Close are ignored, so a wait screen that is already closed or
            ' Nothing cannot raise a second exception.
            Try
                'Close the splash screen when an exception occured
                waitScreenForm.Close()
            Catch
            End Try
        End Try
    End Sub

    'Shows the modal editor and loads initial comments from code model
    Private Sub ModalEditorLoadComments(ByVal projectProfile As Zalnolor.VSdocman.Settings.ProjectProfile)

        ' Create the dialog
        Dim dialog As New CommentEditorDlg(Me._dte)
        ' Set content of the edit control and dialog resources
        Dim comment As CodeMember2 = CommentEditorSetup(dialog.CommentEditorCtl_0, projectProfile)
        ' The IDE main window is the parent, because a modal dialog has no tool window of its
        ' own.
        dialog.CommentEditorCtl_0.DteParentWindow = DirectCast(Me._dte, _DTE).MainWindow

        'Restore the dialog layout
        Settings.ProfileSettings.LoadCommentEditorDlgLayout(Me._dte, dialog)

        ' The editor content is built before the wait screen closes, so the wait screen covers
        ' the whole load.
        dialog.CommentEditorCtl_0.UpdateEditor()

        Try
            'Close the splash screen now
            waitScreenForm.Close()
        Catch
        End Try

        ' Show the modal dialog
        If comment IsNot Nothing Then
            ' The dialog is shown only when a member was found at the caret. It is disposed in
            ' either case.
            Dim f As New MainWindowHandleSource(Me._dte)
            dialog.ShowDialog(f)
        End If

        ' Editor dispose
        dialog.Dispose()
    End Sub

    'Shows the non-modal editor and loads initial comments from code model
    Private Sub NonmodalEditorLoadComments(ByVal projectProfile As Zalnolor.VSdocman.Settings.ProjectProfile)

        ' The editor control is read back from param after GetToolWindow. When param stays
        ' Nothing, no editor is set up.
        Dim param As Object = Nothing
        Dim toolWindowGuid As New Guid(Constants.GUID_EDITOR_TOOL_WINDOW_PERSISTANCE_STRING)
        Dim member As CodeMember2

        'Show the existing non-modal window and load another comments
        If comEditorWnd IsNot Nothing And editor IsNot Nothing Then
            editor.DteParentWindow = comEditorWnd
            member = CommentEditorSetup(editor, projectProfile)
            If member IsNot Nothing Then
                ' The window is made visible only when a member was found at the caret.
                comEditorWnd.Visible = True
            End If

            Me.editor.UpdateEditor()
            'Create a new non-modal window and initialize it with a comment data.
        Else
            comEditorWnd = itoolWindowProvider.GetToolWindow(toolWindowGuid, param)
            If param IsNot Nothing Then
                editor = CType(param, Zalnolor.CommentEditor.CommentEditorCtl)
                editor.DteParentWindow = comEditorWnd
                member = CommentEditorSetup(editor, projectProfile)
                If member IsNot Nothing Then
                    comEditorWnd.Visible = True
                End If

                'Restore the editor settings
                Settings.ProfileSettings.LoadCommentEditorCtlSettings(Me._dte, editor)

                Me.editor.UpdateEditor()
            End If
        End If

        'Bring the editor into focus.
        Try
            ' Set so the activation caused by SetFocus does not trigger a reload or auto-apply
            ' in DocActivate. Finally clears it even if SetFocus throws.
            editorVisibilityChangingByMe = True
            editor.SetFocus()
        Finally
            editorVisibilityChangingByMe = False
        End Try
        Try
            waitScreenForm.Close()
        Catch
        End Try

    End Sub

    'Loads comments (if any) when active document is changed programatically
    Private Sub NonModalEditorReload()
        ' In modal mode there is no tool window, so there is nothing to reload.
        If comEditorWnd Is Nothing Then Exit Sub
        Dim projectProfile As New Zalnolor.VSdocman.Settings.ProjectProfile
        ' The profile is rebuilt on every reload, so a change of active project picks up that
        ' project's profile.
        LoadProjectProfile(projectProfile)
        projectProfile.SelectedCodeFiles = Nothing

        'Fill the editors with the comment data.
        CommentEditorSetup(editor, projectProfile)

        Me.editor.UpdateEditor()
    End Sub

    'Initializes the comment editors
    Private Function CommentEditorSetup(ByVal editorCtl As Zalnolor.CommentEditor.CommentEditorCtl, ByVal projectProfile As Zalnolor.VSdocman.Settings.ProjectProfile) As CodeMember2

        ' Every call builds a fresh reader, reference dialog and writer for the member at the
        ' caret and reinitializes the control with them. The member is returned so callers can
        ' decide whether to show the window.
        Dim reader As CommentReader = New CommentReader(Me._dte, projectProfile, UserPreferences)
        Dim comment As CodeMember2 = reader.GetCurrentMember()
        Dim editorSettings As Zalnolor.CommentEditor.SettingsInfo
        Dim repository As CommentRepository = Nothing
        If (comment IsNot Nothing) Then
            repository = comment.Repository
        End If
        editorSettings = New Zalnolor.CommentEditor.SettingsInfo(comment.XmlCommentLinePrefix, UserPreferences.UserTags.GetNames(), HelpSettings.HelpFileName, EditorBusyState.IsRegistered(), projectProfile.helpTitle, projectProfile.pageFooterText, projectProfile.ResolvedExternalFilesFolder, DteProjectHelper.GetContainingProjectPath(comment.ContainingItem), Me._dte, UserPreferences.HighlightRegionBorderColor, UserPreferences.HighlightRegionNoneditableBgColor)
        editorCtl.Init(New InterestLinks(comment), New ReferenceSelectDlg(Me._dte, comment, projectProfile, repository), reader, New SourceCodeMemberWriter(comment, projectProfile, UserPreferences), editorSettings)
        editorCtl.EditorTitle = "Comment Editor"
        Return comment
    End Function

    'Saves the editor settings and applies pending changes for the editor window
    Private Sub DocChange(ByVal w As EnvDTE.Window) Handles WindowsHandler.WindowClosing, VisibilityHandler.WindowHiding
        ' Errors are ignored because this can fire during init or shutdown, before or after
        ' editor exists.
        Try
            If w Is comEditorWnd Then
                'Skip this when the change came from the editor itself
                If Me.editorVisibilityChangingByMe = False Then
                    ' Settings are saved, and pending edits optionally applied, only for
                    ' changes the user made, not for those caused by the host.
                    Settings.ProfileSettings.SaveCommentEditorCtlSettings(Me._dte, editor)
                    If UserPreferences.nonModalEditorAutoApply Then
                        'Save the changed documentation
                        editor.Apply(False)
                    End If
                Else
                    Exit Sub
                End If
            End If
        Catch
            'Init/shutdown. No action.
        End Try
    End Sub

    Private Sub DocOpen(ByVal document As EnvDTE.Window) Handles WindowsHandler.WindowCreated
    End Sub

    'Resizes the editor when its window is resized
    Private Sub UpdatePosition(ByVal window As Window, ByVal wndTop As Integer, ByVal wndLeft As Integer, ByVal wndWidth As Integer, ByVal wndHeight As Integer) Handles WindowsHandler.WindowMoved
        ' Only the size follows the window. The position is left to the tool window.
        Try
            If window Is comEditorWnd Then
                'Update only size of the editor not its position
                If window.Width > editor.AutoScrollMinSize.Width Then
                    editor.Width = window.Width
                End If
                If window.Height > editor.AutoScrollMinSize.Height Then
                    editor.Height = window.Height
                End If
            End If
        Catch
            'Uninitialized state. No action.
        End Try
    End Sub

    'Reloads or applies comments when the editor window gets or loses focus
    Private Sub DocActivate(ByVal GotFocus As EnvDTE.Window, ByVal LostFocus As EnvDTE.Window) Handles WindowsHandler.WindowActivated
        Try
            'First check if the handlers for the AutoUpdate option must be attached or detached
            AdviseDocumentChangedEvent()

            If GotFocus Is comEditorWnd Then

                'Skip this when the change came from the editor itself
                If Me.editorVisibilityChangingByMe = False Then
                    ' Gaining focus reloads the member now at the caret.
                    NonModalEditorReload()
                End If

            ElseIf LostFocus Is comEditorWnd Then 'Ignore in Modal editor mode, comEditorWnd is nothing then

                If editorVisibilityChangingByMe = False Then
                    ' Auto-apply runs only while the window is still visible and the
                    ' preference is on.
                    If comEditorWnd.Visible AndAlso UserPreferences.nonModalEditorAutoApply Then
                        'Save the changed documentation
                        editor.Apply(False)
                    End If
                End If
            End If
        Catch
        End Try
    End Sub

    'Enables the editor only in design mode
    Private Sub IDEmodeChanged(ByVal Mode As vsIDEMode) Handles DTEhandler.ModeChanged
        Try
            ' The current mode is read from DTE rather than from the Mode argument. The editor
            ' is editable only in design mode and disabled in debug and run modes.
            Dim modeT As vsIDEMode = CType(Me._dte, _DTE).Mode
            If modeT = vsIDEMode.vsIDEModeDesign Then
                editor.Enabled = True
            Else
                editor.Enabled = False
            End If
        Catch
            'Slow systems. No change
        End Try
    End Sub

    'Updates the document preferences class
    Private Sub LoadProjectProfile(ByVal projectProfile As Settings.ProjectProfile)
        Try
            ' The profile name comes from the solution profile for the active project. Any
            ' failure there falls back to "default". If that load fails as well,
            ' projectProfile keeps its current values.
            Dim pp As New Settings.ProjectSettings2(DteProjectHelper.GetActiveProject(Me._dte), True)
            Dim SelectedProfileName As String = "default"
            Try
                Dim sol As Settings.SolutionProfile = Settings.SolutionProfileStore.LoadActiveProfile(Me._dte)
                SelectedProfileName = sol.GetProjectInfo(DteProjectHelper.GetActiveProject(Me._dte)).ProfileName
                pp.LoadProfileWithoutContext(SelectedProfileName, projectProfile)
            Catch
                SelectedProfileName = "default"
                pp.LoadProfileWithoutContext(SelectedProfileName, projectProfile)
            End Try
        Catch
        End Try
    End Sub

    'IDisposable interface
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                ' Each release step has its own Try, so one failure does not skip the rest.
                Try
                    WindowsHandler = Nothing 'Remove event handlers
                Catch
                End Try
                Try
                    DTEhandler = Nothing 'Remove event handlers
                Catch
                End Try
                Try
                    VisibilityHandler = Nothing 'Remove event handlers
                Catch
                End Try
                Try
                    ' The tool window is closed without saving.
                    comEditorWnd.Close(vsSaveChanges.vsSaveChangesNo)
                Catch
                End Try
                comEditorWnd = Nothing

                Try
                    editor.Dispose()
                Catch
                End Try

                editor = Nothing
                waitScreenForm = Nothing
            End If
        End If
        ' Set even when disposing is False. Any later call does nothing.
        Me.disposed = True
    End Sub

    'IDisposable interface
    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "Event Handlers"

    'Handles events in comment editor control.
    Private Sub editor_UpdateStarted(ByVal sender As Object, ByVal e As Zalnolor.CommentEditor.CommentEditorCtl.UpdateNotifyEventArgs) Handles editor.UpdateStarted
        Try
            ' The active window is remembered so it can be reactivated after the update. The
            ' flag keeps focus changes during the update from counting as user actions.
            lastActiveWindow = CType(Me._dte, _DTE).ActiveWindow
            editorVisibilityChangingByMe = True
        Catch
            'Not initialized yet
        End Try
    End Sub

    Private Sub editor_UpdateCompleted(ByVal sender As Object, ByVal e As Zalnolor.CommentEditor.CommentEditorCtl.UpdateNotifyEventArgs) Handles editor.UpdateCompleted
        Try
            Dim shouldClearFlag As Boolean = False
            ' In WYSIWYG mode the reactivation is queued, and the flag stays set until
            ' BringWindowToTop clears it. In every other case it is cleared here.
            ' lastActiveWindow is used only once.
            If e.IsWysiwygMode AndAlso lastActiveWindow IsNot Nothing Then
                BringWindowToTopAsync(lastActiveWindow)
                shouldClearFlag = True
                lastActiveWindow = Nothing
            End If
            'The flag is cleared later by the asynchronous activation
            If Not shouldClearFlag Then
                editorVisibilityChangingByMe = False
            End If
        Catch
            'Uninitialized state. No action. 
        End Try
    End Sub

#End Region

#Region "DTE events bindings"

    Private Sub BringWindowToTopAsync(ByVal win As EnvDTE.Window)
        Dim args() As Object = New Object() {win}
        ' BeginInvoke posts the call to the editor's UI thread. It runs after the current
        ' event handling finishes, so the editor's own focus changes happen first.
        editor.BeginInvoke(New WindowActivationHandler(AddressOf BringWindowToTop), args)
    End Sub

    Private Sub BringWindowToTop(ByVal win As EnvDTE.Window)
        Try
            win.Activate()
            'Clear the flag.
            editorVisibilityChangingByMe = False
        Catch
        End Try
    End Sub

    ' Handles caret changes in the code editor
    Private Sub AutoupdateChangePosNonModal(sender As Object, e As CaretChangedEventArgs)
        Try
            ' Runs only when auto-update is on and the tool window is visible. In modal mode
            ' comEditorWnd is Nothing, and the resulting exception is swallowed.
            If UserPreferences.nonModalEditorAutoUpdate = True Then
                If comEditorWnd.Visible = True Then
                    Dim elem As CodeElement
                    Dim elemName, language As String
                    Dim textSel As TextSelection
                    Dim caretPoint As EditPoint
                    language = DteProjectHelper.GetFileCodeModel(CType(_dte, _DTE).ActiveDocument.ProjectItem).Language
                    Dim commentPrefix As String
                    'Comment prefix string depends on the current language.
                    Select Case language
                        Case EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp
                            commentPrefix = UserPreferences.xmlCommentLinePrefixCsharp
                        Case EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB
                            commentPrefix = UserPreferences.xmlCommentLinePrefixVb
                        Case Else
                            Return
                    End Select

                    textSel = CType(CType(_dte, _DTE).ActiveDocument.Selection, EnvDTE.TextSelection)
                    caretPoint = textSel.ActivePoint.CreateEditPoint()
                    elem = CodeElementHelper.FindCommentTargetElement(caretPoint, commentPrefix)

                    If elem IsNot Nothing Then
                        elemName = CodeElementHelper.GetCodeElementSignature(elem)
                        ' Moving the caret within the same member gives the same signature, so
                        ' no reload happens.
                        If elemName <> lastLoadedMemberSignature Then
                            lastLoadedMemberSignature = elemName
                            NonModalEditorReload() 'Load the comment of the new element
                        End If
                    End If

                End If
            End If
        Catch
            'Init/shutdown. No action.
        End Try
    End Sub

    'Attaches or detaches the caret change handler according to the AutoUpdate option
    Private Sub AdviseDocumentChangedEvent()
        Try
            ' autoUpdateOn starts False, so the constructor attaches the handler when the
            ' preference is on.
            If UserPreferences.nonModalEditorAutoUpdate <> autoUpdateOn Then
                autoUpdateOn = UserPreferences.nonModalEditorAutoUpdate
                If autoUpdateOn Then
                    AddHandler caretWatcher.CaretChanged, New CaretTracker.CaretChangedEventHandler(AddressOf AutoupdateChangePosNonModal)
                Else
                    ' RemoveHandler finds the handler because a new delegate to the same
                    ' method on the same instance compares equal.
                    RemoveHandler caretWatcher.CaretChanged, New CaretTracker.CaretChangedEventHandler(AddressOf AutoupdateChangePosNonModal)
                End If
            End If
        Catch
            'Init/shutdown. No action.
        End Try
    End Sub

    ''' <summary>
    ''' The signature that BringWindowToTopAsync passes to BeginInvoke.
    ''' </summary>
    Private Delegate Sub WindowActivationHandler(ByVal win As EnvDTE.Window)

#End Region

End Class
