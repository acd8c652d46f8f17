' Shared program-wide settings: a composite logger, help file name, progress dialog, rebuild and
' refresh flags, two maps between names and indexes, and key constants.
Imports Zalnolor.VSdocman.Logging

Friend Module HelpSettings
    Private loggerInstance As New CompositeLogSink
    Friend ReadOnly Property Logger As CompositeLogSink
        Get
            Return loggerInstance
        End Get
    End Property
    Friend HelpFileName As String = "vsdocman.chm"
    Friend CurrentDocPath As String
    Friend ProgressDialog As New ProgressDlg
    Friend ForceRebuild As Boolean = False
    Friend IndexByName As New Dictionary(Of String, Integer)
    Friend NameByIndex As New Dictionary(Of Integer, String)
    Friend AutoRefresh As Boolean = True

    ''' <summary>
    ''' 13 and 9 are the ASCII codes for carriage return (Enter) and tab.
    ''' </summary>
    Friend Const EnterKeyCode As Integer = 13
    Friend Const TabKeyCode As Integer = 9
    Friend Const CaretSeparator As String = "^"

End Module
