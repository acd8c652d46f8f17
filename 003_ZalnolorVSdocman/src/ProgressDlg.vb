' Shows a progress window for a documentation compile on its own STA thread with its own message
' loop, while the compiling thread drives it through setters that marshal each update onto the
' dialog's thread. ProgressDlgLauncher.StartProgressDialog records the calling thread as the
' compiling thread, starts the dialog thread, and polls until the form is visible before returning
' it. Each setter first checks that the compiling thread has no abort pending and then uses Invoke
' to reach the dialog thread. While open, the dialog disables the parent form and a timer keeps
' re-activating it. On close, it aborts the compiling thread if the dispatcher reports a compile
' in progress, then re-enables the parent. Size and position are copied into _windowBounds on
' every move and resize, and the profile settings load, save and apply them.
Imports System.Threading
Imports System.Runtime.InteropServices

Friend Class ProgressDlg

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' This runs before the offsets are taken, so they are measured on the scaled layout.
        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)

        ' These offsets are measured from the scaled layout. Resize keeps each control the
        ' same distance from the right or bottom edge. For example, with Width 458 and
        ' OKButton.Left 352, the offset is 106, so at Width 600 the button moves to 494.
        m_okRightOffset = Me.Width - OKButton.Left
        m_cancelRightOffset = Me.Width - CancelButtn.Left
        m_pictureRightOffset = Me.Width - PictureBox1.Left
        m_showRightOffset = Me.Width - ShowButton.Left
        m_showBottomOffset = Me.Height - ShowButton.Top
        m_textWidthMargin = Me.Width - Text1.Width
        m_textHeightMargin = Me.Height - Text1.Height

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private m_dte As EnvDTE.DTE
    ''' <summary>
    ''' Parent form: disabled on Load and re-enabled on Closed.
    ''' </summary>
    Private m_form As System.Windows.Forms.Form
    ''' <summary>
    ''' The compiling thread that called the launcher, not the thread that owns this form; cancel
    ''' and close abort it, and the setters check its state.
    ''' </summary>
    Private m_thread As System.Threading.Thread
    Private m_disposed As Boolean = False
    ''' <summary>
    ''' Written by SetOutputPath on the dialog thread and read by ShowButton_Click to choose how the
    ''' output is opened.
    ''' </summary>
    Private m_lastHelpFile As String


#Region "Win32 Functions"

    ''' <summary>
    ''' If user32 cannot be loaded, calling these throws DllNotFoundException, a TypeLoadException,
    ''' which ActivateOnTick handles separately.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto)> Private Shared Function GetForegroundWindow() As IntPtr
    End Function
    <DllImport("user32.dll", CharSet:=CharSet.Auto)> Private Shared Function GetWindowThreadProcessId(ByVal hWnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer
    End Function

#End Region

    '** Form control access methods

    Private Function IsCallerThreadActive() As Boolean
        ' False tells a setter to skip its UI update once the compiling thread is being stopped;
        ' any exception here, such as m_thread still being Nothing, also gives False.
        Try
            If (m_thread.ThreadState And System.Threading.ThreadState.AbortRequested) <> 0 Or (m_thread.ThreadState And System.Threading.ThreadState.Aborted) <> 0 Then
                ' Mono raises an abort again at the end of a Catch only above the outermost Catch
                ' that the thread ever ran, so an empty Catch deep in the compile keeps it. The
                ' caller thread raises it afresh here, and it unwinds to the dispatcher.
                If m_thread Is Thread.CurrentThread Then
                    Thread.ResetAbort()
                    m_thread.Abort("VSdocman stopped")
                End If
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Friend Sub SetControlEnabled(ByVal ctrl As Control, ByVal value As Boolean)
        ' BeginInvoke only queues the change on the thread that owns ctrl and returns at once, so
        ' the dialog thread never waits on the parent form's thread; this method does no abort
        ' check.
        If ctrl.InvokeRequired Then
            ctrl.BeginInvoke(New SetControlEnabledDelegate(AddressOf SetControlEnabled), ctrl, value)
        Else
            ctrl.Enabled = value
        End If
    End Sub

    Friend Sub SetPictureBoxVisible(ByVal value As Boolean)
        If Not IsCallerThreadActive() Then
            Exit Sub
        End If
        ' Invoke is synchronous, so the compiling thread waits until the dialog thread has applied
        ' the value. The re-entered call runs on the dialog thread, where InvokeRequired is False.
        ' The setters below use the same pattern.
        If PictureBox1.InvokeRequired Then
            PictureBox1.Invoke(New SetBoolDelegate(AddressOf SetPictureBoxVisible), value)
        Else
            PictureBox1.Visible = value
        End If
    End Sub

    Friend Sub SetShowButtonEnabled(ByVal value As Boolean)
        If Not IsCallerThreadActive() Then
            Exit Sub
        End If
        If ShowButton.InvokeRequired Then
            ShowButton.Invoke(New SetBoolDelegate(AddressOf SetShowButtonEnabled), value)
        Else
            ShowButton.Enabled = value
        End If
    End Sub

    Friend Sub SetCancelButtonEnabled(ByVal value As Boolean)
        If Not IsCallerThreadActive() Then
            Exit Sub
        End If
        If CancelButtn.InvokeRequired Then
            CancelButtn.Invoke(New SetBoolDelegate(AddressOf SetCancelButtonEnabled), value)
        Else
            CancelButtn.Enabled = value
        End If
    End Sub

    Friend Sub SetOKButtonEnabled(ByVal value As Boolean)
        If Not IsCallerThreadActive() Then
            Exit Sub
        End If
        If OKButton.InvokeRequired Then
            OKButton.Invoke(New SetBoolDelegate(AddressOf SetOKButtonEnabled), value)
        Else
            OKButton.Enabled = value
        End If
    End Sub

    Friend Function IsFormDisposed() As Boolean
        ' Set by the Disposed handler, so another thread can check whether the form is gone
        ' without touching the form itself.
        Return m_disposed
    End Function

    Friend Sub SetFormTitle(ByVal text As String)
        If Not IsCallerThreadActive() Then
            Exit Sub
        End If
        If Not Me.InvokeRequired Then
            Me.Text = text
        Else
            Me.Invoke(New SetTextDelegate(AddressOf SetFormTitle), text)
        End If
    End Sub

    Friend Sub SetLogText(ByVal text As String)
        If Not IsCallerThreadActive() Then
            Exit Sub
        End If
        If Not Text1.InvokeRequired Then
            Text1.Text = text
        Else
            Text1.Invoke(New SetTextDelegate(AddressOf SetLogText), text)
        End If
    End Sub

    Friend Sub AppendLogLine(ByVal text As String)
        If Not IsCallerThreadActive() Then
            Exit Sub
        End If
        If Text1.InvokeRequired Then
            Text1.Invoke(New SetTextDelegate(AddressOf AppendLogLine), text)
        Else
            ' Each call adds one line, for example "Done" becomes "Done" followed by CR LF.
            Text1.AppendText(String.Concat(text, ControlChars.CrLf))
        End If
    End Sub

    Friend Sub SetStatus(ByVal text As String)
        If Not IsCallerThreadActive() Then
            Exit Sub
        End If
        If StatusBar1.InvokeRequired Then
            StatusBar1.Invoke(New SetTextDelegate(AddressOf SetStatus), text)
        ElseIf text.Length = 0 Then
            StatusBar1.Panels(0).Text = String.Empty
        Else
            StatusBar1.Panels(0).Text = String.Concat("Compiling: ", text)
        End If
    End Sub

    Friend Sub SetOutputPath(ByVal helpFile As String)
        If Not IsCallerThreadActive() Then
            Exit Sub
        End If
        If Not Me.InvokeRequired Then
            ' Only stored here and not shown, so the Show button can open this path later on the
            ' same thread.
            m_lastHelpFile = helpFile
        Else
            Me.Invoke(New SetTextDelegate(AddressOf SetOutputPath), helpFile)
        End If
    End Sub

    '--- Activate window periodically (forces window to stay in TopMost mode
    '--- even if other VS windows are not maximized.
    Private Sub StartTimer()
        RefreshTimer.Start()
    End Sub

    Private Sub StopTimer()
        RefreshTimer.Stop()
    End Sub

    Private Sub RefreshTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshTimer.Tick
        Try
            ' Errors are swallowed, so a failing tick leaves the timer running for the next one.
            ActivateOnTick(Nothing)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ActivateOnTick(ByVal state As Object)
        Try
            Dim foregroundWindow As IntPtr
            Dim processId As Integer

            foregroundWindow = GetForegroundWindow()
            ' Uses the single-argument overload below, which keeps only the process id.
            processId = GetWindowThreadProcessId(foregroundWindow)

            ' The dialog re-activates only when a window of this same process is in front, so it
            ' never takes focus from other applications.
            If processId <> System.Diagnostics.Process.GetCurrentProcess.Id Then
                Exit Sub
            End If

            Me.Activate()
        Catch ex As TypeLoadException
            ' Without user32 (Mono), an active form of this process stands for the foreground one.
            ' Mono hands the activation back to the disabled main window, so the dialog also stays
            ' on top while this process is in front.
            Me.TopMost = Form.ActiveForm IsNot Nothing
            If Me.TopMost Then Me.Activate()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Wraps the ByRef import and discards the thread id it returns, leaving just the owning
    ''' process id.
    ''' </summary>
    Private Shared Function GetWindowThreadProcessId(ByVal hWnd As IntPtr) As Integer
        Dim processId As Integer
        GetWindowThreadProcessId(hWnd, processId)
        Return processId
    End Function


    '** Form actions (more-less GUI event handling code)

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ShowButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowButton.Click
        Try
            Dim path As String = m_lastHelpFile
            Dim pathExt As String = System.IO.Path.GetExtension(path)
            ' Lower-casing lets ".HXS" match too; a path with no extension gives an empty string
            ' and falls to Case Else.
            pathExt = pathExt.ToLower()
            Select Case pathExt
                Case ".hxs", ".hxc", ".hxt", ".hxk"
                    ' Help 2 files open in a modal Help2Viewer on the dialog thread.
                    Me.ShowHelp2Viewer()
                Case Else
                    ' Mono's shell execute runs no program for a document on Unix; xdg-open does.
                    If IO.Path.DirectorySeparatorChar = "/"c Then
                        ' Backslashes become slashes and the path is quoted so spaces survive, for
                        ' example docs\my guide.html is passed as "docs/my guide.html".
                        Process.Start(New ProcessStartInfo("xdg-open", """" & path.Replace("\"c, "/"c) & """") With {.UseShellExecute = False})
                        Exit Sub
                    End If
                    Dim ret As Long, desktop As Int32
                    Dim verb As String = "Open"
                    Dim parameters As String = String.Empty
                    Dim sWorkDir As String = "C:\"
                    desktop = ShellHelper.GetDesktopWindow()
                    ret = ShellHelper.ShellExecuteA(desktop, verb, path, parameters, sWorkDir, ShellHelper.ShowNormal)
                    ' ShellExecute returns a value above 32 on success; 32 or less is an error
                    ' code, which becomes an exception and reaches the message box below.
                    If ret <= 32 Then
                        Err.Raise(&H80040201, , "Cannot show the """ + path + """ file")
                    End If
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error while showing documentation")
        End Try
    End Sub

    Private Sub ShowHelp2Viewer()
        Dim docviewer As New Help2Viewer(m_lastHelpFile)
        docviewer.ShowDialog()
    End Sub

    Private Sub CancelButtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButtn.Click
        Try
            ' Aborts the compiling thread, if a compile is running, and disables the button so it
            ' cannot be clicked a second time.
            CancelCompiling()
            CancelButtn.Enabled = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ProgressDlg_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        Try
            ' Read by IsFormDisposed from other threads.
            m_disposed = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ProgressDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            HelpProviderComponent.HelpNamespace = HelpSettings.HelpFileName
            ' Blocks input to the parent form while compiling; this posts to the parent's thread
            ' because this handler runs on the dialog thread.
            SetControlEnabled(m_form, False)

            StartTimer()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ProgressDlg_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Try
            ' Closing by any route, OK or the title bar, stops a running compile before the parent
            ' form is enabled again.
            CancelCompiling()

            StopTimer()

            ' Re-enable the parent form after closing the window

            SetControlEnabled(m_form, True)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The value -1 keeps ProgressDlg_Resize from moving controls during InitializeComponent and
    ''' the scaling, before the constructor has measured the offsets.
    ''' </summary>
    Dim m_okRightOffset As Integer = -1
    ''' <summary>
    ''' Measured in the constructor, as with m_okRightOffset; only that first field is checked as
    ''' the "measured" flag.
    ''' </summary>
    Dim m_cancelRightOffset As Integer
    Dim m_pictureRightOffset As Integer
    Dim m_showRightOffset As Integer
    Dim m_showBottomOffset As Integer
    Dim m_textWidthMargin As Integer
    Dim m_textHeightMargin As Integer

    Private Sub ProgressDlg_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        Try
            ' Keeps _windowBounds current so it can be persisted at any time.
            UpdateWindowBounds(_windowBounds)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ProgressDlg_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            ' Skips the layout while the offsets are not yet measured (the -1 default).
            If m_okRightOffset > 0 Then
                Me.OKButton.Left = Me.Width - m_okRightOffset
                Me.CancelButtn.Left = Me.Width - m_cancelRightOffset
                Me.PictureBox1.Left = Me.Width - m_pictureRightOffset
                Me.ShowButton.Left = Me.Width - m_showRightOffset
                Me.ShowButton.Top = Me.Height - m_showBottomOffset
                Me.Text1.Width = Me.Width - m_textWidthMargin
                Me.Text1.Height = Me.Height - m_textHeightMargin
            End If
            ' Runs even when the layout was skipped, so the bounds also track sizes set during
            ' scaling.
            UpdateWindowBounds(_windowBounds)
        Catch ex As Exception

        End Try
    End Sub


    '** Methods for compile progress monitoring and cancelling

    Private Sub CancelCompiling()
        Try
            ' Aborts only when the dispatcher's _isCompiling flag is set and the compiling thread
            ' exists and is still alive; any failure is ignored, so cancel and close never throw.
            Dim disp As VSdocmanDispatcher = VSdocmanDispatcher.GetDispatcher(m_dte)

            If disp._isCompiling Then
                If Not (Me.m_thread Is Nothing) AndAlso Me.m_thread.IsAlive Then
                    Me.m_thread.Abort("VSdocman stopped")
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A single object updated in place on each move and resize; it is Friend so the owner can pass
    ''' it to PersistWindowBounds.
    ''' </summary>
    Friend _windowBounds As New WindowBounds

    Private Sub UpdateWindowBounds(ByVal state As WindowBounds)
        Try
            ' Copies the form's values on the dialog thread, whichever thread asks for them.
            If Me.InvokeRequired Then
                Me.Invoke(New SetWindowBoundsDelegate(AddressOf UpdateWindowBounds), state)
            Else
                ' Get the size and position
                state.Left = Me.Left
                state.Top = Me.Top
                state.Width = Me.Width
                state.Height = Me.Height
            End If
        Catch ex As Exception

        End Try
    End Sub

    Friend Shared Sub PersistWindowBounds(ByVal state As WindowBounds, ByVal application As EnvDTE.DTE)
        ' Shared, so bounds can be saved from the WindowBounds object alone, even after the form
        ' is closed.
        Zalnolor.VSdocman.Settings.ProfileSettings.SaveProgressWindowLayout(state, application)
    End Sub

    Friend Sub ApplyWindowBounds(ByVal state As WindowBounds)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetWindowBoundsDelegate(AddressOf ApplyWindowBounds), state)
            Else
                'Restore a valid width...
                If state.Width <> Integer.MinValue Then
                    Me.Width = state.Width
                End If
                'Restore a valid height...
                If state.Height <> Integer.MinValue Then
                    Me.Height = state.Height
                End If

                ' Support for multiple monitors
                Dim currentScreen As Screen = Screen.FromControl(Me)
                ' Centres on the form's current screen first, for example a 1920-wide screen at
                ' Left 1920 with a 600-wide form gives Left = 660 + 1920 = 2580.
                Me.Left = CInt((currentScreen.Bounds.Width - Me.Width) / 2) + currentScreen.Bounds.Left
                Me.Top = CInt((currentScreen.Bounds.Height - Me.Height) / 2) + currentScreen.Bounds.Top

                'Restore a valid X and Y position...
                If ((state.Left <> Integer.MinValue) And (state.Top <> Integer.MinValue)) Then
                    Zalnolor.VSdocman.Settings.ProfileSettings.EnsureFormVisibleOnScreen(Me, state.Left, state.Top)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Friend Shared Sub LoadWindowBounds(ByVal state As WindowBounds, ByVal application As EnvDTE.DTE)
        Zalnolor.VSdocman.Settings.ProfileSettings.LoadProgressWindowLayout(state, application)
    End Sub

    Friend Class WindowBounds
        ''' <summary>
        ''' Every field starts at Integer.MinValue, which ApplyWindowBounds treats as "not set".
        ''' </summary>
        Friend Left As Integer = Integer.MinValue
        Friend Top As Integer = Integer.MinValue
        Friend Width As Integer = Integer.MinValue
        Friend Height As Integer = Integer.MinValue
    End Class

    Friend Class ProgressDlgLauncher

        Private m_form As System.Windows.Forms.Form
        Private m_thread As System.Threading.Thread
        Private m_dte As EnvDTE.DTE
        Private m_pdlg As ProgressDlg

        ''' <summary>
        ''' Must be called on the compiling thread, because that thread is recorded as the one to
        ''' abort when the user cancels.
        ''' </summary>
        Friend Function StartProgressDialog(ByVal form As System.Windows.Forms.Form, ByVal application As EnvDTE.DTE) As ProgressDlg
            Me.m_form = form
            Me.m_thread = Thread.CurrentThread
            Me.m_dte = application

            Me.m_pdlg = Nothing

            Dim th As New Thread(AddressOf Me.ShowProgress)
            ' A background thread does not keep the process alive, and WinForms needs an STA
            ' thread for its message loop.
            th.IsBackground = True
            th.SetApartmentState(ApartmentState.STA)
            Try
                th.Name = "VSdocman documentation compilation progress"
            Catch ex As Exception

            End Try
            th.Start()

            ' Polls every 10 ms until the dialog thread has created the form and the form is
            ' shown, so the caller never gets a form that is not yet ready for Invoke.
            While (Me.m_pdlg Is Nothing) OrElse (Not Me.m_pdlg.Visible)
                Thread.Sleep(10)
            End While

            StartProgressDialog = Me.m_pdlg
        End Function

        Private Sub ShowProgress()
            ' The fields are set before Application.Run, so the Load handler already sees the
            ' parent form, the compiling thread and the DTE.
            Me.m_pdlg = New ProgressDlg
            Me.m_pdlg.m_form = Me.m_form
            Me.m_pdlg.m_thread = Me.m_thread
            Me.m_pdlg.m_dte = Me.m_dte
            ' Runs the dialog's message loop on this thread until the form closes.
            System.Windows.Forms.Application.Run(Me.m_pdlg)
        End Sub

    End Class

    ''' <summary>
    ''' Signatures used with Invoke and BeginInvoke to re-enter the matching method on the owning
    ''' thread.
    ''' </summary>
    Private Delegate Sub SetControlEnabledDelegate(ByVal ctrl As Control, ByVal value As Boolean)
    Private Delegate Sub SetTextDelegate(ByVal text As String)
    Private Delegate Sub SetWindowBoundsDelegate(ByVal state As WindowBounds)
    Private Delegate Sub SetBoolDelegate(ByVal value As Boolean)
    Private Delegate Function BoolQueryDelegate() As Boolean
End Class
