' Shows the Windows shell folder-picker dialog through SHBrowseForFolder and returns the chosen
' folder as a file-system path. Each public Show method sets the root in the shared BrowseInfo
' structure and calls BrowseForFolder. BrowseForFolder builds the flags, copies the initial path
' to unmanaged memory, runs the modal dialog and converts the returned item ID list with
' GetPathFromPidl. While the dialog runs, the shell calls OnBrowserCallback, which preselects the
' initial path once the dialog is initialized and afterwards shows each new selection's path as
' status text. Shell-allocated and marshalled memory is released as soon as the dialog returns.
Imports System.Runtime.InteropServices

''' <summary>
''' One instance can show the dialog repeatedly; Title and the two style options persist in fields
''' between calls, while the root and flags are reset by every Show call.
''' </summary>
Friend Class NativeFolderBrowser

#Region " SHBrowseForFolder interop "

#Region " Private constants "

  Private Const BFFM_INITIALIZED As Integer = 1
  Private Const BFFM_SELCHANGED As Integer = 2
  Private Const BFFM_VALIDATEFAILED As Integer = 3
  Private Const BFFM_ENABLEOK As Integer = &H465
  Private Const BFFM_SETSELECTION As Integer = &H466
  Private Const BFFM_SETSTATUSTEXT As Integer = &H464

  Private Const BIF_RETURNONLYFSDIRS As Short = 1
  Private Const BIF_DONTGOBELOWDOMAIN As Short = 2
  Private Const BIF_STATUSTEXT As Short = 4
  Private Const BIF_RETURNFSANCESTORS As Short = 8
  Private Const BIF_EDITBOX As Short = 16
  Private Const BIF_VALIDATE As Short = 32
  Private Const BIF_NEWDIALOGSTYLE As Short = 64
  Private Const BIF_BROWSEFORCOMPUTER As Short = 4096
  Private Const BIF_BROWSEFORPRINTER As Short = 8192
  Private Const BIF_BROWSEINCLUDEFILES As Short = 16384
  Private Const MAX_PATH As Short = 260

#End Region

#Region " Private types "

  ''' <summary>
  ''' Signature the shell calls back with: uMsg is a BFFM_ notification, lParam carries its
  ''' message-specific data and lpData is the value stored in the BrowseInfo pointer field.
  ''' </summary>
  Private Delegate Function BrowseCallback(ByVal hWnd As IntPtr, _
                                           ByVal uMsg As Integer, _
                                           ByVal lParam As Integer, _
                                           ByVal lpData As Integer) As Integer

  ''' <summary>
  ''' Field order and types follow the native BROWSEINFO layout that SHBrowseForFolder reads, so
  ''' reordering or retyping a field shifts what the shell sees; the shell hands _initialPathPointer
  ''' back to the callback as lpData.
  ''' </summary>
  Private Structure BrowseInfo
    'The owner window for the dialog box
    Friend _ownerHandle As IntPtr
    'Root IDL
    Friend _rootFolderId As Integer
    'Display name buffer
    Friend _displayName As String
    'Dialog Title
    Friend _title As String
    'Specifies browser configuration options
    Friend _flags As Integer
    'Dialog Callback
    Friend _callback As BrowseCallback
    'Pointer to the Dir path passed in
    Friend _initialPathPointer As IntPtr
    'Image index 
    Friend _imageIndex As Integer
  End Structure

#End Region

#Region " DllImport "

  <DllImport("shell32.dll", CharSet:=CharSet.Ansi)> _
  Private Shared Function SHBrowseForFolder(ByRef lpBrowseInfo As BrowseInfo) As IntPtr
  End Function


  <DllImport("Shell32.dll", CharSet:=CharSet.Ansi)> _
  Private Shared Function SHGetSpecialFolderLocation(ByVal hWnd As IntPtr, _
                                                     ByVal nFolder As Integer, _
                                                     ByRef pidl As Integer) As Integer
  End Function

  <DllImport("shell32.dll", CharSet:=CharSet.Ansi)> _
  Private Shared Function SHGetPathFromIDList(ByVal pidl As IntPtr, _
                                              ByVal pszPath As System.Text.StringBuilder) As Integer
  End Function

  <DllImport("user32.dll")> _
  Private Shared Overloads Function SendMessage(ByVal hWnd As IntPtr, _
                                                ByVal uMsg As Integer, _
                                                ByVal lParam As Integer, _
                                                ByVal lpData As Integer) As Integer
  End Function

  <DllImport("user32.dll")> _
  Private Shared Overloads Function SendMessage(ByVal hWnd As IntPtr, _
                                                ByVal uMsg As Integer, _
                                                ByVal lParam As Integer, _
                                                ByVal lpData As String) As Integer
  End Function

  <DllImport("ole32.dll")> _
  Private Shared Sub CoTaskMemFree(ByVal addr As IntPtr)
  End Sub

#End Region

#End Region

#Region " Private fields "

  Private _browseInfo As BrowseInfo
  ''' <summary>
  ''' True from just before the dialog opens until BFFM_INITIALIZED arrives, so selection changes
  ''' reported before initialization never update the status text.
  ''' </summary>
  Private _initializing As Boolean
  Private _useNewDialogStyle As Boolean = False
  Private _showStatusText As Boolean = False

#End Region

#Region " Initializer "

  Public Sub New(ByVal handle As IntPtr)

    _browseInfo._ownerHandle = handle
    ' Keeping the delegate in an instance field keeps it referenced for as long as this object
    ' lives, so the native callback pointer stays valid while the dialog runs.
    _browseInfo._callback = AddressOf OnBrowserCallback

  End Sub

#End Region

#Region " Public methods "

  Friend Function ShowDialog() As String

    ' A zero root leaves browsing unrestricted and also clears any root left over from an earlier
    ' call.
    _browseInfo._rootFolderId = 0
    Return BrowseForFolder("")

  End Function

  Friend Function ShowDialogAt(ByVal initialPath As String) As String

    _browseInfo._rootFolderId = 0
    Return BrowseForFolder(initialPath)

  End Function

  Friend Function ShowSpecialFolderDialog(ByVal folder As SpecialFolder) As String

    ' The special folder's item ID list is written straight into the root field, limiting browsing
    ' to that folder and below; the enum value is passed unchanged as the folder identifier.
    SHGetSpecialFolderLocation(_browseInfo._ownerHandle, CType(folder, Integer), _browseInfo._rootFolderId)
    Dim path As String = BrowseForFolder("")
    ' The root ID list was allocated by the shell, so it is released with CoTaskMemFree after the
    ' dialog, and the field is reset so later calls do not pass the freed pointer.
    CoTaskMemFree(New IntPtr(_browseInfo._rootFolderId))
    _browseInfo._rootFolderId = 0
    Return path

  End Function

  Private Function BrowseForFolder(ByVal initialPath As String) As String

    ' Flags are rebuilt from scratch on every call; with both options enabled the value is 1 + 64
    ' + 4 = 69.
    _browseInfo._flags = BIF_RETURNONLYFSDIRS

    If _useNewDialogStyle Then _browseInfo._flags = _browseInfo._flags + BIF_NEWDIALOGSTYLE
    If _showStatusText Then _browseInfo._flags = _browseInfo._flags + BIF_STATUSTEXT


    ' The ANSI copy must outlive the modal dialog because the callback sends its address back to
    ' the dialog, so it is freed only after SHBrowseForFolder returns.
    _browseInfo._initialPathPointer = Marshal.StringToHGlobalAnsi(initialPath)

    _initializing = True

    ' Returns Zero when the user cancels, which GetPathFromPidl turns into an empty string.
    Dim pidl As IntPtr = SHBrowseForFolder(_browseInfo)

    Marshal.FreeHGlobal(_browseInfo._initialPathPointer)
    _browseInfo._initialPathPointer = IntPtr.Zero

    Dim path As String = GetPathFromPidl(pidl)

    ' The selected item's ID list belongs to the caller and is released here, after its path has
    ' been copied out.
    CoTaskMemFree(pidl)

    Return path

  End Function

  Friend Property Title() As String
    Get

      Return _browseInfo._title

    End Get
    Set(ByVal value As String)

      _browseInfo._title = value

    End Set
  End Property

  ''' <summary>
  ''' No return value is assigned, so every message gets 0.
  ''' </summary>
  Friend Function OnBrowserCallback(ByVal hWnd As IntPtr, ByVal uMsg As Integer, ByVal lParam As Integer, ByVal lpData As Integer) As Integer


    If uMsg = BFFM_INITIALIZED Then
      ' A wParam of 1 tells the dialog that lpData is a path string rather than an ID list, which
      ' preselects the initial path.
      SendMessage(hWnd, BFFM_SETSELECTION, 1, lpData)
      _initializing = False
    ElseIf uMsg = BFFM_SELCHANGED And Not _initializing Then
      ' For selection changes, lParam is the ID list of the newly selected item, and its path
      ' becomes the status text.
      SendMessage(hWnd, BFFM_SETSTATUSTEXT, 0, GetPathFromPidl(New IntPtr(lParam)))

    End If

  End Function

#End Region

#Region " Private methods "

  ''' <summary>
  ''' Gives three distinct results: a Zero pointer yields String.Empty, an item without a
  ''' file-system path yields Nothing, and otherwise the path, which has to fit the 260-character
  ''' buffer.
  ''' </summary>
  Private Function GetPathFromPidl(ByVal pidl As IntPtr) As String

    Dim pathBuilder As New System.Text.StringBuilder(MAX_PATH)

    If Not pidl.Equals(IntPtr.Zero) Then

      If SHGetPathFromIDList(pidl, pathBuilder) <> 1 Then
        Return Nothing
      End If

      Return pathBuilder.ToString

    Else
      Return String.Empty
    End If

  End Function

#End Region

#Region " Enums "

  Friend Enum SpecialFolder
    SpecialFolderItem0 = &H8000
    SpecialFolderItem1 = &H4000
    SpecialFolderItem2 = &H30
    SpecialFolderItem3 = &H1D
    SpecialFolderItem4 = &H1A
    SpecialFolderItem5 = 10
    SpecialFolderItem6 = &H2F
    SpecialFolderItem7 = &H1D
    SpecialFolderItem8 = &H23
    SpecialFolderItem9 = 25
    SpecialFolderItem10 = &H2E
    SpecialFolderItem11 = &H1F
    SpecialFolderItem12 = 23
    SpecialFolderItem13 = 22
    SpecialFolderItem14 = 24
    SpecialFolderItem15 = 45
    SpecialFolderItem16 = 3
    SpecialFolderItem17 = &H21
    SpecialFolderItem18 = 0
    SpecialFolderItem19 = &H10
    SpecialFolderItem20 = &H11
    SpecialFolderItem21 = 6
    SpecialFolderItem22 = 20
    SpecialFolderItem23 = 34
    SpecialFolderItem24 = 1
    SpecialFolderItem25 = &H20
    SpecialFolderItem26 = 28
    SpecialFolderItem27 = &H27
    SpecialFolderItem28 = 19
    SpecialFolderItem29 = 18
    SpecialFolderItem30 = 5
    SpecialFolderItem31 = 4
    SpecialFolderItem32 = 27
    SpecialFolderItem33 = 40
    SpecialFolderItem34 = 38
    SpecialFolderItem35 = 43
    SpecialFolderItem36 = 44
    SpecialFolderItem37 = 42
    SpecialFolderItem38 = 2
    SpecialFolderItem39 = &H8
    SpecialFolderItem40 = 9
    SpecialFolderItem41 = 11
    SpecialFolderItem42 = 7
    SpecialFolderItem43 = &H25
    SpecialFolderItem44 = 41
    SpecialFolderItem45 = 21
    SpecialFolderItem46 = 36
  End Enum

#End Region

#Region " Properties "

  ''' <summary>
  ''' Uses the new dialog style.
  ''' </summary>
  ''' <value></value>
  ''' <remarks>Default is false</remarks>
  Friend Property UseNewDialogStyle() As Boolean
    Get
      Return _useNewDialogStyle
    End Get
    Set(ByVal value As Boolean)
      _useNewDialogStyle = value
    End Set
  End Property


  ''' <summary>
  ''' Adds the status text flag to the dialog.
  ''' </summary>
  ''' <value></value>
  ''' <remarks>Default is false</remarks>
  Friend Property ShowStatusText() As Boolean
    Get
      Return _showStatusText
    End Get
    Set(ByVal value As Boolean)
      _showStatusText = value
    End Set
  End Property

#End Region

End Class
