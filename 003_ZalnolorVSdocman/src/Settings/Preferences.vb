' Keeps the tool's user preferences as user-scoped settings, each property reading and writing the
' base Profile's keyed store through Me("key") with a cast to its type. The nine
' AutoCommentSettings accessors expose parts of one CommentSettings object that only this class
' can replace. SetDefaultValues fills every property, taking the comment templates from an
' embedded XML resource. CopyTo and Equals handle the compound values (comment settings, user
' tags, colors) in addition to the base class's own CopyTo and BasicTypesPropertiesEqual.
Imports System.Configuration

Namespace Settings
''' <summary>
''' User preferences.
''' </summary>
Partial Class Preferences
    Inherits Profile

#Region " Public properties "

    ''' <summary>
    ''' Each accessor reads AutoCommentSettings at the time of the call. After SetDefaultValues or
    ''' CopyTo assigns a new CommentSettings, they return parts of the new object, not of the one
    ''' read earlier.
    ''' </summary>
    Public ReadOnly Property methodAutoCommentSettings() As Zalnolor.VSdocman.CommentSettings2
        Get
            Return AutoCommentSettings.MethodSettings
        End Get
    End Property
    Public ReadOnly Property constructorAutoCommentSettings() As Zalnolor.VSdocman.CommentSettings2
        Get
            Return AutoCommentSettings.ConstructorSettings
        End Get
    End Property
    Public ReadOnly Property propertyAutoCommentSettings() As Zalnolor.VSdocman.CommentSettings2
        Get
            Return AutoCommentSettings.PropertySettings
        End Get
    End Property
    Public ReadOnly Property eventAutoCommentSettings() As Zalnolor.VSdocman.CommentSettings2
        Get
            Return AutoCommentSettings.EventSettings
        End Get
    End Property
    Public ReadOnly Property classAutoCommentSettings() As Zalnolor.VSdocman.CommentSettings2
        Get
            Return AutoCommentSettings.ClassSettings
        End Get
    End Property
    Public ReadOnly Property interfaceAutoCommentSettings() As Zalnolor.VSdocman.CommentSettings2
        Get
            Return AutoCommentSettings.InterfaceSettings
        End Get
    End Property
    Public ReadOnly Property structureAutoCommentSettings() As Zalnolor.VSdocman.CommentSettings2
        Get
            Return AutoCommentSettings.StructureSettings
        End Get
    End Property
    Public ReadOnly Property fieldAutoCommentSettings() As Zalnolor.VSdocman.CommentSettings2
        Get
            Return AutoCommentSettings.FieldSettings
        End Get
    End Property
    Public ReadOnly Property parameterAutoCommentSettings() As Zalnolor.VSdocman.CommentSettings2
        Get
            Return AutoCommentSettings.ParameterSettings
        End Get
    End Property

    ''' <summary>
    ''' Protected, so callers outside the class and its subclasses reach the templates only through
    ''' the read-only accessors above. In every property here the store key is the same string as
    ''' the property name.
    ''' </summary>
    <SettingsDescription("Comment templates")> _
    <UserScopedSetting()> _
    Protected Property AutoCommentSettings() As CommentSettings
        Get
            Return CType(Me("AutoCommentSettings"), CommentSettings)
        End Get
        Set(value As CommentSettings)
            Me("AutoCommentSettings") = value
        End Set
    End Property

    ''' <summary>
    ''' Holds a UserTagList, whose indexes are 1-based. CopyTo and Equals loop from 1 to Count for
    ''' that reason.
    ''' </summary>
    <UserScopedSetting()> _
    Public Property UserTags() As UserTagList
        Get
            Return CType(Me("UserTags"), UserTagList)
        End Get
        Set(value As UserTagList)
            Me("UserTags") = value
        End Set
    End Property

    <UserScopedSetting()> _
    Public Property commentStyleRecognize() As OutputFormat
        Get
            Return CType(Me("commentStyleRecognize"), OutputFormat)
        End Get
        Set(value As OutputFormat)
            Me("commentStyleRecognize") = value
        End Set
    End Property

    ''' <summary>
    ''' The VB and C# prefixes are kept as two separate settings. SetDefaultValues gives them three
    ''' apostrophes and three slashes.
    ''' </summary>
    <UserScopedSetting()> _
    Public Property xmlCommentLinePrefixVb() As String
        Get
            Return CStr(Me("xmlCommentLinePrefixVb"))
        End Get
        Set(value As String)
            Me("xmlCommentLinePrefixVb") = value
        End Set
    End Property

    <UserScopedSetting()> _
    Public Property xmlCommentLinePrefixCsharp() As String
        Get
            Return CStr(Me("xmlCommentLinePrefixCsharp"))
        End Get
        Set(value As String)
            Me("xmlCommentLinePrefixCsharp") = value
        End Set
    End Property

    ''' <summary>
    ''' CInt turns a Nothing entry into 0, so an unset integer setting reads as 0 and does not
    ''' throw.
    ''' </summary>
    <UserScopedSetting()> _
    Public Property autoUpdateParams() As Integer
        Get
            Return CInt(Me("autoUpdateParams"))
        End Get
        Set(value As Integer)
            Me("autoUpdateParams") = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 80 in SetDefaultValues.
    ''' </summary>
    <UserScopedSetting()> _
    Public Property wordWrapLength() As Integer
        Get
            Return CInt(Me("wordWrapLength"))
        End Get
        Set(value As Integer)
            Me("wordWrapLength") = value
        End Set
    End Property

    <UserScopedSetting()> _
    Public Property autoInsertEol() As Integer
        Get
            Return CInt(Me("autoInsertEol"))
        End Get
        Set(value As Integer)
            Me("autoInsertEol") = value
        End Set
    End Property

    <UserScopedSetting()> _
    Public Property HighlightRegionBorderColor() As Drawing.Color
        Get
            ' Return Nothing in a Color property gives the default Color, Color.Empty, whose
            ' ToArgb is 0. Two profiles with this entry unset therefore compare equal in Equals.
            Dim col As Object = Me("HighlightRegionBorderColor")
            If col Is Nothing Then Return Nothing
            Return DirectCast(col, Drawing.Color)
        End Get
        Set(value As Drawing.Color)
            Me("HighlightRegionBorderColor") = value
        End Set
    End Property

    <UserScopedSetting()> _
    Public Property HighlightRegionNoneditableBgColor() As Drawing.Color
        Get
            ' Same handling as the border color: an unset entry reads as Color.Empty.
            Dim col As Object = Me("HighlightRegionNoneditableBgColor")
            If col Is Nothing Then Return Nothing
            Return DirectCast(col, Drawing.Color)
        End Get
        Set(value As Drawing.Color)
            Me("HighlightRegionNoneditableBgColor") = value
        End Set
    End Property

    <UserScopedSetting()> _
    Public Property useModalEditor() As Boolean
        Get
            ' CBool of a Nothing entry gives False, so an unset flag reads as off.
            Return CBool(Me("useModalEditor"))
        End Get
        Set(value As Boolean)
            Me("useModalEditor") = value
        End Set
    End Property

    <UserScopedSetting()> _
    Public Property nonModalEditorAutoUpdate() As Boolean
        Get
            Return CBool(Me("nonModalEditorAutoUpdate"))
        End Get
        Set(value As Boolean)
            Me("nonModalEditorAutoUpdate") = value
        End Set
    End Property

    <UserScopedSetting()> _
    Public Property nonModalEditorAutoApply() As Boolean
        Get
            Return CBool(Me("nonModalEditorAutoApply"))
        End Get
        Set(value As Boolean)
            Me("nonModalEditorAutoApply") = value
        End Set
    End Property

    ''' <summary>
    ''' Filled in SetDefaultValues by SettingsBase.FindHxCompPath. It is computed when defaults are
    ''' set, not on each read.
    ''' </summary>
    <UserScopedSetting()> _
    Public Property hxcompPath() As String
        Get
            Return CStr(Me("hxcompPath"))
        End Get
        Set(value As String)
            Me("hxcompPath") = value
        End Set
    End Property

    <UserScopedSetting()> _
    Public Property HhcPath() As String
        Get
            Return CStr(Me("HhcPath"))
        End Get
        Set(value As String)
            Me("HhcPath") = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 7 in SetDefaultValues.
    ''' </summary>
    <UserScopedSetting()> _
    Public Property checkForUpdatesInterval() As Integer
        Get
            Return CInt(Me("checkForUpdatesInterval"))
        End Get
        Set(value As Integer)
            Me("checkForUpdatesInterval") = value
        End Set
    End Property

    ''' <summary>
    ''' Where the update check downloads the update information file.
    ''' </summary>
    <UserScopedSetting()> _
    Public Property updateInfoUrl() As String
        Get
            Return CStr(Me("updateInfoUrl"))
        End Get
        Set(value As String)
            Me("updateInfoUrl") = value
        End Set
    End Property

#End Region

#Region " Public methods "

    ''' <summary>
    ''' Sets default values to all preferences.
    ''' </summary>
    Public Overrides Sub SetDefaultValues()
        ' Every default is set in order inside one Try. If a step throws, the later defaults are
        ' not set and the error is passed on to the caller.
        Try

            ' Each With block line assigns through the property setter, so every default goes into
            ' the keyed store.
            With Me

                ' AUTO-COMMENT SETTINGS
                .AutoCommentSettings = New CommentSettings()
                ' Must run after the new CommentSettings is assigned.
                ' setDefaultAutoCommentSettings loads into Me.AutoCommentSettings and skips
                ' loading when it is Nothing.
                Me.setDefaultAutoCommentSettings()

                ' USER TAGS
                .UserTags = New UserTagList()
                ' Two placeholder tags with empty text for an empty value. Their order sets their
                ' 1-based indexes 1 and 2.
                .UserTags.AddTag(New UserTag("user1", "User Field 1", String.Empty))
                .UserTags.AddTag(New UserTag("user2", "User Field 2", String.Empty))

                ' EDITORS
                .autoUpdateParams = 0
                .wordWrapLength = 80
                .autoInsertEol = 0

                ' HexStringToColor turns "#ff8000" into ARGB FFFF8000: alpha FF, red FF, green 80,
                ' blue 00.
                .HighlightRegionBorderColor = HexStringToColor("#ff8000")
                .HighlightRegionNoneditableBgColor = HexStringToColor("#eeeeee")

                ' By default the non-modal editor is used, with auto-apply on and auto-update off.
                .useModalEditor = False
                .nonModalEditorAutoUpdate = False
                .nonModalEditorAutoApply = True

                ' OTHER
                .commentStyleRecognize = OutputFormat.Pdf
                .xmlCommentLinePrefixVb = "'''"
                .xmlCommentLinePrefixCsharp = "///"
                .hxcompPath = SettingsBase.FindHxCompPath()
                .HhcPath = SettingsBase.FindHhcPath()
                .checkForUpdatesInterval = 7
                .updateInfoUrl = "https://www.vendor.example/files/vsdocman/update.xml"

            End With

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Copies values of desired properties to an empty profile.
    ''' </summary>
    ''' <param name="profile">A destination profile.</param>
    ''' <param name="propsToCopy">Properties to be copied.</param>
    Protected Overrides Sub CopyTo(profile As Profile, propsToCopy As System.Configuration.SettingsPropertyCollection)
        ' The base copies the requested properties first. The compound values below then replace
        ' them with copies that share no objects with this profile.
        MyBase.CopyTo(profile, propsToCopy)
        Dim prefs As Preferences = TryCast(profile, Preferences)
        If Not prefs Is Nothing Then
            ' Copied whether or not propsToCopy lists it, so the destination always gets its own
            ' clone of the templates.
            prefs.AutoCommentSettings = Me.AutoCommentSettings.Clone()
            ' user tags
            If Not (propsToCopy("UserTags") Is Nothing) Then
                prefs.UserTags = New UserTagList()
                ' For an empty list the loop body never runs, and the destination gets an empty
                ' UserTagList.
                For i As Integer = 1 To UserTags.Count
                    prefs.UserTags.AddTag(UserTags(i).Clone())
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Overrides default .NET implementation
    ''' which compares all properties of two objects
    ''' using Reflection. Included are also read-only
    ''' properties resulting in always NOT EQUAL comparison.
    ''' </summary>
    ''' <param name="obj">An object to be compared with this profile.</param>
    ''' <returns>Bool value, if these objects are equal.</returns>
    Public Overrides Function Equals(obj As Object) As Boolean
        ' The runtime types must be the same, so a Preferences and a subclass instance are never
        ' equal. A Nothing argument returns False.
        If Not obj Is Nothing AndAlso Me.GetType() Is obj.GetType() Then
            Dim prefs As Preferences = DirectCast(obj, Preferences)

            ' Properties the base compares are checked first. Comment settings are then compared
            ' by their serialized XML text, not object identity.
            If Me.BasicTypesPropertiesEqual(prefs) Then

                ' autocomment settings
                If Me.AutoCommentSettings.ToXml() <> prefs.AutoCommentSettings.ToXml() Then Return False

                ' user tags
                If Me.UserTags.Count <> prefs.UserTags.Count Then
                    Return False
                Else
                    ' Tags are compared pairwise by index, so the same tags in a different order
                    ' make the profiles unequal.
                    For i As Integer = 1 To Me.UserTags.Count
                        If Not Me.UserTags(i).Equals(prefs.UserTags(i)) Then
                            Return False
                        End If
                    Next

                    ' Colors are compared by ARGB value only. A named color and an unnamed one
                    ' with the same ARGB count as equal, which Color.Equals would not give.
                    If Me.HighlightRegionBorderColor.ToArgb() <> prefs.HighlightRegionBorderColor.ToArgb() Then Return False
                    If Me.HighlightRegionNoneditableBgColor.ToArgb() <> prefs.HighlightRegionNoneditableBgColor.ToArgb() Then Return False
                End If

                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

#End Region

#Region " Private methods "

    ''' <summary>
    ''' Expects "#RRGGBB". The first character is dropped without checking it, and FF is prefixed as
    ''' alpha.
    ''' </summary>
    Private Shared Function HexStringToColor(hexText As String) As Drawing.Color
        Dim result As Drawing.Color
        Try
            Dim argb As Integer
            hexText = hexText.Substring(1)  ' remove #
            hexText = "FF" & hexText        ' add alpha
            ' Parsing "FFeeeeee" gives a negative Integer, because the alpha byte FF sets the sign
            ' bit. FromArgb reads it back as alpha FF, red, green and blue EE.
            argb = Integer.Parse(hexText, Globalization.NumberStyles.HexNumber)
            result = Drawing.Color.FromArgb(argb)
        Catch
            ' Any failure, such as an empty string or non-hex digits, makes the color black
            ' instead of throwing.
            result = Drawing.Color.Black
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Reads the whole embedded defaults file, then loads only the template entry. If the resource
    ''' is not found, the stream is Nothing and the reader throws. When called from
    ''' SetDefaultValues, that Try passes the exception on.
    ''' </summary>
    Private Sub setDefaultAutoCommentSettings()
        Dim defaultSettings As String
        ' OpenResource first tries the name as given, then with this class's namespace prefixed,
        ' then any resource name ending in "." plus the name.
        Dim stream As System.IO.Stream = EmbeddedResources.OpenResource("defaultPreferences.xml")
        Dim reader As New System.IO.StreamReader(stream)
        defaultSettings = reader.ReadToEnd()
        reader.Close()
        stream.Close()
        ' load defaults to settings object
        Dim xd As New Xml.XmlDocument()
        xd.LoadXml(defaultSettings)
        ' Selects the add element under appSettings whose key attribute matches. If there is none,
        ' the new CommentSettings stays as constructed.
        Dim xn As Xml.XmlNode = xd.SelectSingleNode("/appSettings/add[@key=""VBdocman_AutoCommentSettings""]")
        If (Not xn Is Nothing) AndAlso (Not Me.AutoCommentSettings Is Nothing) Then
            ' The value attribute holds the serialized templates as one string, which LoadSettings
            ' parses into the current object.
            Me.AutoCommentSettings.LoadSettings(xn.Attributes.GetNamedItem("value").Value)
        End If
    End Sub

#End Region

End Class

End Namespace
