''' <summary>
''' Holds one update-check result. Fields are plain storage with no validation, so a caller
''' filling them must keep both versions comparable.
''' </summary>
Friend Class ReleaseInfo

    Private _currentVersion As System.Version
    Private _latestVersion As System.Version
    Private _title As String
    Private _description As String
    Private _downloadUrl As String
    Private _changeLogUrl As String
    Private _fileName As String
    Private _checksum As String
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
    Friend Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
        End Set
    End Property
    Friend Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = value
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
    Friend Property ChangeLogUrl() As String
        Get
            Return _changeLogUrl
        End Get
        Set(ByVal value As String)
            _changeLogUrl = value
        End Set
    End Property
    Friend Property FileName() As String
        Get
            Return _fileName
        End Get
        Set(ByVal value As String)
            _fileName = value
        End Set
    End Property
    Friend Property Checksum() As String
        Get
            Return _checksum
        End Get
        Set(ByVal value As String)
            _checksum = value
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

    ''' <summary>
    ''' CurrentVersion must be set first, or this throws. If only LatestVersion is Nothing, the
    ''' result is False.
    ''' </summary>
    Friend Function IsUpdateAvailable() As Boolean
        ' Compares component by component, so 2.9 is older than 2.10 and an update is
        ' reported. A version with fewer parts sorts lower, so 1.2 is older than 1.2.0. Equal
        ' or newer installed versions give False.
        Return Me.CurrentVersion.CompareTo(Me.LatestVersion) < 0
    End Function

End Class
