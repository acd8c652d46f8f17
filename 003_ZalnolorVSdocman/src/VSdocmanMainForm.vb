Partial Class VSdocmanMainForm : Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts as a default-constructed profile rather than Nothing, so code that reads it before
    ''' another profile is assigned does not fail on a null reference.
    ''' </summary>
    Private _selectedProfile As Settings.ProjectProfile = New Settings.ProjectProfile()
    Private _activeProfilePrefix As String = "Active "
    Private _profileManagerItemText As String = "Profile Manager..."
    Private _populatingProjectProfiles As Boolean = False
    Private _populatingSolutionProfiles As Boolean = False
    Private _templatesFolderEdited As Boolean = False
    ''' <summary>
    ''' Starts True while the other state flags start False, so any code reading it from
    ''' construction onward finds the statistics enabled until something clears it.
    ''' </summary>
    Private _statisticsEnabled As Boolean = True

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' InitializeComponent must run first, because the two fixes below are given the form, whose
    ''' controls exist only after that call has built them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True. On the finalizer path the
        ' objects they hold may already have been finalized.
        If disposing Then
            ' The designer field may be Nothing, so it is checked before use.
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        ' Called whether or not disposing is True, so the base Form always gets to release its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents IconList As System.Windows.Forms.ImageList
    Friend WithEvents ContextHelp As System.Windows.Forms.HelpProvider
    Friend WithEvents HoverTips As System.Windows.Forms.ToolTip
    Friend WithEvents FileDialog As System.Windows.Forms.OpenFileDialog

#End Region

End Class
