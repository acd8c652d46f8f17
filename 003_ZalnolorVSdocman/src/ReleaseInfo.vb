''' <summary>
''' Holds the data of one release check: a current and a latest version, the new release's notes
''' text, its date and several web addresses. Each property only stores and returns its backing
''' field, with no checks, so callers may fill them in any order. IsUpdateAvailable is the one
''' computed member and compares the two versions, so CurrentVersion must be set before calling it.
''' </summary>
Friend Class ReleaseInfo

    Private _currentVersion As System.Version
    Private _latestVersion As System.Version
    Private _whatsNew As String
    Private _downloadUrl As String
    Private _homeUrl As String
    Private _buyUrl As String
    Private _releaseNotesUrl As String
    Private _updateInfoXmlUrl As String
    ''' <summary>
    ''' Left at its default of DateTime.MinValue until a value is assigned.
    ''' </summary>
    Private _releaseDate As System.DateTime

    Friend Property CurrentVersion() As System.Version
        Get
            Return _currentVersion
        End Get
        Set(ByVal value As System.Version)
            _currentVersion = value
        End Set
    End Property
    Friend Property LatestVersion() As System.Version
        Get
            Return _latestVersion
        End Get
        Set(ByVal value As System.Version)
            _latestVersion = value
        End Set
    End Property
    Friend Property WhatsNew() As String
        Get
            Return _whatsNew
        End Get
        Set(ByVal value As String)
            _whatsNew = value
        End Set
    End Property
    Friend Property DownloadUrl() As String
        Get
            Return _downloadUrl
        End Get
        Set(ByVal value As String)
            _downloadUrl = value
        End Set
    End Property
    Friend Property HomeUrl() As String
        Get
            Return _homeUrl
        End Get
        Set(ByVal value As String)
            _homeUrl = value
        End Set
    End Property
    Friend Property BuyUrl() As String
        Get
            Return _buyUrl
        End Get
        Set(ByVal value As String)
            _buyUrl = value
        End Set
    End Property
    Friend Property ReleaseNotesUrl() As String
        Get
            Return _releaseNotesUrl
        End Get
        Set(ByVal value As String)
            _releaseNotesUrl = value
        End Set
    End Property
    Friend Property UpdateInfoXmlUrl() As String
        Get
            Return _updateInfoXmlUrl
        End Get
        Set(ByVal value As String)
            _updateInfoXmlUrl = value
        End Set
    End Property
    Friend Property ReleaseDate() As System.DateTime
        Get
            Return _releaseDate
        End Get
        Set(ByVal value As System.DateTime)
            _releaseDate = value
        End Set
    End Property

    Friend Function IsUpdateAvailable() As Boolean
        ' Version compares component by component as numbers, so current 1.2 against latest 1.10
        ' gives 2 < 10 and returns True. A missing component ranks lower, so 1.2 is older than
        ' 1.2.0. If LatestVersion is Nothing, CompareTo returns a positive value and the result is
        ' False.
        Return Me.CurrentVersion.CompareTo(Me.LatestVersion) < 0
    End Function

End Class
