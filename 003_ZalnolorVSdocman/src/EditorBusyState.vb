''' <summary>
''' The registration and evaluation state that the commands check before they run. No key is
''' made or accepted, so this copy is unregistered: it runs while its evaluation lasts, as the
''' evaluation record that RegistryStorage keeps (start date and usage record) tells.
''' </summary>
Friend Class EditorBusyState

    ''' <summary>Days the evaluation lasts; the start day is day 1.</summary>
    Friend Const EvaluationDays As Integer = 30

    ''' <summary>Documentation builds the evaluation allows; the usage record starts at 1.</summary>
    Private Const EvaluationRuns As Integer = 100

    ''' <summary>Start of the evaluation, as Refresh read it.</summary>
    Friend Shared StartDate As DateTime

    ''' <summary>Last use and number of builds, as Refresh or SetBusy left them.</summary>
    Friend Shared CurrentUsageRecord As RegistryStorage.UsageRecord

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Reads the evaluation record. The first read starts the evaluation and stores it.
    ''' </summary>
    Friend Shared Sub Refresh()
        StartDate = RegistryStorage.LoadDate()
        CurrentUsageRecord = RegistryStorage.LoadUsageRecord()
    End Sub

    ''' <summary>No key is made or accepted, so no copy is registered.</summary>
    Friend Shared Function IsRegistered() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' True for a registered copy and while the evaluation lasts. Before Refresh the start date
    ''' is unknown and the evaluation counts as ended.
    ''' </summary>
    Friend Shared Function IsValid() As Boolean
        Return IsRegistered() OrElse _
            (RegistryStorage.GetDaysSinceStart() <= EvaluationDays AndAlso RegistryStorage.GetUsageCount() <= EvaluationRuns)
    End Function

    ''' <summary>True when the gated commands must not run: the evaluation has ended.</summary>
    Friend Shared Function IsBusy() As Boolean
        Return Not IsValid()
    End Function

    ''' <summary>Records a use in the usage record; a documentation build also counts a run.</summary>
    ''' <param name="isBuild">True when the use is a documentation build.</param>
    Friend Shared Sub SetBusy(ByVal isBuild As Boolean)
        CurrentUsageRecord = RegistryStorage.LoadUsageRecord()
        CurrentUsageRecord.Date = DateTime.Now
        If isBuild Then CurrentUsageRecord.UsageCount += 1
        RegistryStorage.SaveUsageRecord(CurrentUsageRecord)
    End Sub

    ''' <summary>
    ''' The add-in is loaded only by the Visual Studio versions it registers with, so the host
    ''' that loaded it is supported.
    ''' </summary>
    Friend Shared Function IsSupportedHost() As Boolean
        Return True
    End Function

    ''' <summary>Values are stored as they are given: this copy has no cipher of its own.</summary>
    Friend Shared Function EncodeValue(ByVal value As String) As String
        Return value
    End Function

    ''' <summary>Stored values are read as they are: nothing is decoded.</summary>
    Friend Shared Function DecodeValue(ByVal value As String) As String
        Return value
    End Function

End Class
