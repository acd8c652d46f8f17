Imports System.Windows.Forms
Imports EnvDTE
Imports System.Runtime.InteropServices
Imports Microsoft.VisualStudio.Shell.Interop

''' <summary>
''' Subclasses one native window and raises UserInteracted or FocusGained after the window has
''' handled a message that may move the caret.
''' </summary>
Friend Class WindowMessageWatcher
    Inherits NativeWindow

#Region "Private Fields"

    Private window As EnvDTE.Window
    Private dte As EnvDTE.DTE

#Region "Window Messages Constants"
    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101
    Private Const WM_LBUTTONUP As Integer = &H202
    Private Const WM_RBUTTONUP As Integer = &H205
    Private Const WM_MBUTTONUP As Integer = &H208
    Private Const WM_XBUTTONUP As Integer = &H20C
    Private Const WM_LBUTTONDOWN As Integer = &H201
    Private Const WM_RBUTTONDOWN As Integer = &H204
    Private Const WM_MBUTTONDOWN As Integer = &H207
    Private Const WM_XBUTTONDOWN As Integer = &H20B
    Private Const WM_PARENTNOTIFY As Integer = &H210
    Private Const WM_SETFOCUS As Integer = &H7

#End Region

#End Region

#Region "Constructor"

    Public Sub New(ByVal dteWindow As EnvDTE.Window)
        Me.window = dteWindow
        Me.dte = dteWindow.DTE

        ' Messages reach WndProc only after a handle is assigned. GetWindowHandle returns
        ' IntPtr.Zero when it finds no window.
        AssignHandle(VsWindowUtil.GetWindowHandle(dteWindow))
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Returns the upper 16 bits as an unsigned value. Example: &amp;H00120034 gives &amp;H12,
    ''' which is 18.
    ''' </summary>
    Private Shared Function HIWORD(ByVal value As IntPtr) As Integer
        Return CUShort((value.ToInt32() >> 16) And &HFFFF)
    End Function

#End Region

#Region "Public Events"

    Public Event UserInteracted As EventHandler
    Public Event FocusGained As EventHandler
#End Region

#Region "Overriden methods"

    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        Dim interacted As Boolean = False
        Dim gotFocus As Boolean = False

        ' A released key or a pressed mouse button may move the caret,
        ' and so may gaining the focus. The notification is sent after
        ' the message has been processed by the window.
        Select Case msg.Msg
            ' Key up rather than key down, because the caret has already moved by the time the
            ' key is released. Mouse buttons count on press, because a click places the caret
            ' on button down.
            Case WM_KEYUP, WM_LBUTTONDOWN, WM_RBUTTONDOWN, WM_MBUTTONDOWN, WM_XBUTTONDOWN
                interacted = True

            Case WM_SETFOCUS
                gotFocus = True

        End Select

        ' The base window processes the message first, so subscribers read the caret after it
        ' has moved.
        MyBase.WndProc(msg)

        If interacted Then
            RaiseEvent UserInteracted(Me, System.EventArgs.Empty)
        ElseIf gotFocus Then
            RaiseEvent FocusGained(Me, System.EventArgs.Empty)
        End If

    End Sub

#End Region

End Class


Friend Class VsWindowUtil

    <DllImport("user32.dll", EntryPoint:="FindWindowEx", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function FindWindowEx(ByVal parentHandle As IntPtr, ByVal childAfter As IntPtr, ByVal lclassName As String, ByVal windowTitle As String) As IntPtr
    End Function

#Region "GetWindowHandle"

    ' Gets the handle of the given window. If the window doesn't provide it,
    ' the window is searched by its caption among the descendants of the main window.
    Public Shared Function GetWindowHandle(ByVal window As EnvDTE.Window) As IntPtr
        If window Is Nothing Then
            Return IntPtr.Zero
        End If

        If window.HWnd = 0 Then
            Dim mainHandle As IntPtr = window.DTE.MainWindow.HWnd

            ' A window without its own handle is searched by caption, first among GenericPane
            ' windows and then among windows of any class. The first match in depth-first
            ' order wins.
            Dim handle As IntPtr = FindWindowDeep(mainHandle, IntPtr.Zero, "GenericPane", window.Caption)
            If handle = IntPtr.Zero Then
                handle = FindWindowDeep(mainHandle, IntPtr.Zero, Nothing, window.Caption)
            End If

            If handle <> IntPtr.Zero Then
                ' Prefer the editor pane inside the found window, because that pane receives
                ' the keyboard and mouse messages.
                Dim childHandle As IntPtr = FindWindowDeep(handle, IntPtr.Zero, "VsTextEditPane", Nothing)

                If childHandle <> IntPtr.Zero Then
                    handle = childHandle
                End If
            End If

            Return handle
        Else
            ' Return window.HWnd if it's provided:
            Return window.HWnd
        End If
    End Function

    Private Shared Function FindWindowDeep(ByVal parentHandle As IntPtr, ByVal lclassName As String, ByVal windowTitle As String) As IntPtr
        Return FindWindowDeep(parentHandle, IntPtr.Zero, lclassName, windowTitle)
    End Function

    ''' <summary>
    ''' Depth-first search. Direct children are checked first, then each child's subtree in
    ''' window order. Nothing for class or title matches any value.
    ''' </summary>
    Private Shared Function FindWindowDeep(ByVal parentHandle As IntPtr, ByVal childAfter As IntPtr, ByVal lclassName As String, ByVal windowTitle As String) As IntPtr
        ' Try to find a window with given properties which is nested
        ' _directly_ in the given parent window:
        Dim returnVal As IntPtr = FindWindowEx(parentHandle, IntPtr.Zero, lclassName, windowTitle)
        If returnVal = IntPtr.Zero Then
            ' We haven't found the window yet, it can be nested deeper.
            ' Use recursive calls for all children of the parent window:
            Dim childHandle As IntPtr = FindWindowEx(parentHandle, IntPtr.Zero, Nothing, Nothing)
            While childHandle <> IntPtr.Zero
                If returnVal <> IntPtr.Zero Then
                    Exit While
                End If
                ' Try to find the window in each child:
                returnVal = FindWindowDeep(childHandle, IntPtr.Zero, lclassName, windowTitle)
                If returnVal = IntPtr.Zero Then
                    ' Haven't found the window in this child; 
                    ' try next child of the parent window:
                    childHandle = FindWindowEx(parentHandle, childHandle, Nothing, Nothing)
                End If
            End While
        End If
        Return returnVal
    End Function
#End Region

#Region "IsCodeWindow"

    ' Returns whether the document is a code document.
    Public Shared Function IsCodeDocument(ByVal document As EnvDTE.Document) As Boolean
        If document Is Nothing Then
            Return False
        End If

        Dim ext As String = System.IO.Path.GetExtension(document.FullName).ToLower()
        ' The comparison is on the lowercased extension. A document with no extension, or with
        ' an empty FullName, also counts as code.
        If ext = ".vb" OrElse ext = ".vbs" OrElse ext = ".cs" OrElse ext = "" Then
            Return True
        End If

        Return False
    End Function

    ' Returns whether the window shows a code document.
    Public Shared Function IsCodeWindow(ByVal window As EnvDTE.Window) As Boolean
        If window IsNot Nothing AndAlso window.Document IsNot Nothing AndAlso IsCodeDocument(window.Document) Then
            Return True
        End If

        Return False
    End Function

#End Region

#Region "IsInteractive"

    ' A method to test if a DTE object is ready to use...
    Public Shared Function IsInteractive(ByVal dte As EnvDTE.DTE) As Boolean
        Dim ok As Boolean = False

        If dte IsNot Nothing Then
            ' Ready only when the environment is under user control and its main window is
            ' visible. A Nothing dte gives False.
            If dte.UserControl AndAlso dte.MainWindow.Visible Then
                ok = True
            Else
                ok = False
            End If
        End If

        Return ok
    End Function
#End Region

#Region "GetWindowPane"

    ' Returns the window pane of the frame that hosts the given window.
    Private Function GetWindowPane(ByVal window As EnvDTE.Window) As IVsWindowPane
        Dim shell As IVsUIShell = DirectCast(GetService(window.DTE, GetType(IVsUIShell)), IVsUIShell)
        Dim windowFrame As IVsWindowFrame = Nothing
        Dim pvar As Object = Nothing
        Dim windowEnum As IEnumWindowFrames = Nothing

        ' First look for the window among the document windows.
        If shell.GetDocumentWindowEnum(windowEnum) = 0 Then
            ' Frames are matched by reference identity of their extensibility window object.
            ' Document windows are searched before tool windows.
            For Each frame As IVsWindowFrame In New WindowFrameEnumerable(windowEnum)
                frame.GetProperty(CInt(__VSFPROPID.VSFPROPID_ExtWindowObject), pvar)

                If pvar Is window Then
                    windowFrame = frame
                    Exit For
                End If
            Next
        End If

        ' If we can't handle it as a document type window, we still have a chance as a
        ' tool type window.
        If windowFrame Is Nothing Then
            If shell.GetToolWindowEnum(windowEnum) = 0 Then
                ' For each window in the shell's tool window enum, check that the
                ' extensibility window object is equal to the given window.
                For Each frame As IVsWindowFrame In New WindowFrameEnumerable(windowEnum)
                    frame.GetProperty(CInt(__VSFPROPID.VSFPROPID_ExtWindowObject), pvar)

                    If pvar Is window Then
                        windowFrame = frame
                        Exit For
                    End If
                Next
            End If
        End If

        If windowFrame IsNot Nothing Then
            windowFrame.GetProperty(CInt(__VSFPROPID.VSFPROPID_DocView), pvar)
            ' The DocView of the matched frame is cast directly. If the view is not an
            ' IVsWindowPane, the cast throws.
            Return DirectCast(pvar, IVsWindowPane)
        End If

        Return Nothing
    End Function

#End Region

#Region "GetService"

    Private Function GetService(ByVal dte As Object, ByVal serviceType As System.Type) As Object
        Return GetService(dte, serviceType.GUID)
    End Function

    Private Function GetService(ByVal dte As Object, ByVal serviceGuid As Guid) As Object
        Dim service As Object = Nothing

        Dim sid As Guid = serviceGuid
        ' The service is requested through its own interface, so the service GUID is also used
        ' as the interface ID.
        Dim siid As Guid = sid
        Dim oleService As Microsoft.VisualStudio.OLE.Interop.IServiceProvider = CType(dte, Microsoft.VisualStudio.OLE.Interop.IServiceProvider)
        Dim pointer As IntPtr
        Dim hr As Integer = oleService.QueryService(sid, siid, pointer)

        If hr = 0 Then
            ' A success code with a null pointer returns Nothing instead of throwing.
            If Not pointer.Equals(IntPtr.Zero) Then
                service = Marshal.GetObjectForIUnknown(pointer)
                ' The runtime wrapper holds its own reference, so the one returned by
                ' QueryService is released here.
                Marshal.Release(pointer)
            End If
        Else
            ' If you do get an error, debug the hr value returned by QueryService:
            Marshal.ThrowExceptionForHR(hr)
        End If

        Return service
    End Function

#End Region

#Region "Helper classes"

    ''' <summary>
    ''' Every GetEnumerator call returns the same enumerator. A For Each disposes it at the end,
    ''' so each instance supports only a single loop.
    ''' </summary>
    Private Class WindowFrameEnumerable
        Implements IEnumerable(Of IVsWindowFrame)
        Private windowEnum As IEnumWindowFrames
        Private enumImp As WindowFrameEnumerator

        Public Sub New(ByVal windowEnum As IEnumWindowFrames)
            Me.windowEnum = windowEnum
            Me.enumImp = New WindowFrameEnumerator(windowEnum)
        End Sub

#Region "IEnumerable Members"
        Public Function GetEnumerator() As IEnumerator(Of IVsWindowFrame) Implements IEnumerable(Of IVsWindowFrame).GetEnumerator
            Return Me.enumImp
        End Function

        ' the old nongeneric collections compliance shim...
        Public Function GetEnumerator1() As System.Collections.IEnumerator
            Return Me.GetEnumerator()
        End Function
        Private Function System_Collections_IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return GetEnumerator1()
        End Function

#End Region
    End Class

    Private Class WindowFrameEnumerator
        Implements IEnumerator(Of IVsWindowFrame)

#Region "Private Fields"

        Private windowEnum As IEnumWindowFrames
        ''' <summary>
        ''' One-slot buffer filled by each MoveNext. It stays Nothing until the first MoveNext
        ''' and after Reset, and in those cases Current returns Nothing.
        ''' </summary>
        Private windowFrames() As IVsWindowFrame = Nothing
        Private disposedValue As Boolean = False

#End Region

#Region "Constructor"

        Public Sub New(ByVal windowEnum As IEnumWindowFrames)
            Me.windowEnum = windowEnum
        End Sub

#End Region

#Region "IEnumerator Members"

        ' map our IEnumWindowFrames into a .NET IEnumerator interface style
        Public ReadOnly Property Current() As IVsWindowFrame Implements IEnumerator(Of IVsWindowFrame).Current
            Get
                If windowFrames Is Nothing Then
                    Return Nothing
                End If

                Try
                    Return windowFrames(0)
                Catch ex As IndexOutOfRangeException
                    Throw New InvalidOperationException()
                End Try
            End Get
        End Property
        Private ReadOnly Property System_Collections_IEnumerator_Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If windowFrames Is Nothing Then
                windowFrames = New IVsWindowFrame(0) {}
            End If

            Dim fetched As UInteger = 0

            ' Fetches one frame per call. The end of the list returns a non-zero code or
            ' fetches nothing, and both cases end the loop.
            Dim hr As Integer = windowEnum.Next(1, windowFrames, fetched)

            If hr <> 0 Then
                Return False
            Else
                If fetched <> 1 Then
                    Return False
                Else
                    Return True
                End If
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            ' Rewinds the COM enumerator and clears the buffer, so Current returns Nothing
            ' until the next MoveNext.
            windowEnum.Reset()
            windowFrames = Nothing
        End Sub
#End Region

#Region "IDisposable Members"

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' Only drops the references. The COM enumerator is not released here.
                    windowEnum = Nothing
                    windowFrames = Nothing
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

#End Region

End Class
