''' <summary>
''' Exposes the IDE main window's handle as an IWin32Window, reading it from the stored DTE on every
''' Handle access.
''' </summary>
Friend Class MainWindowHandleSource
  Implements IWin32Window
  Private _dte As EnvDTE.DTE

  Public Sub New(ByVal dte As EnvDTE.DTE)
    _dte = dte
  End Sub

  Public Overridable ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
    Get
      Return _dte.MainWindow.HWnd
    End Get
  End Property
End Class
