#Region " Imports "

Imports System.Configuration

#End Region

Namespace Settings

  ''' <summary>
  ''' Class representing settings consisting of individual profiles and custom metadata.
  ''' </summary>
  Public Class ContextSettings

#Region " Private fields "

    ''' <summary>
    ''' Both dictionaries are the same instances given to the constructor, and the properties hand
    ''' them out directly, so callers change the settings in place.
    ''' </summary>
    Dim _profiles As Dictionary(Of String, Profile)
    Dim _metadata As Dictionary(Of String, String)

#End Region

#Region " Properties "

    Public ReadOnly Property Profiles() As Dictionary(Of String, Profile)
      Get
        Return _profiles
      End Get
    End Property

    Public ReadOnly Property Metadata() As Dictionary(Of String, String)
      Get
        Return _metadata
      End Get
    End Property

#End Region

#Region " Constructor "

    Public Sub New(ByVal profiles As Dictionary(Of String, Profile), _
                   ByVal metadata As Dictionary(Of String, String))

      _profiles = profiles
      _metadata = metadata

    End Sub

#End Region

#Region " Static constructors "

    ''' <summary>
    ''' Loads settings from the specified profile provider. <c>profileType</c> is type of profile 
    ''' from which the ContextSettings instance will be created. It must be inherited from 
    ''' <see cref="Profile">Profile</see> class.
    ''' </summary>
    ''' <param name="provider">Provider that returns profile and metadata data.</param>
    ''' <param name="profileType">Type of new <see cref="Profile">Profile</see> instances 
    ''' which will be created and loaded.</param>
    ''' <returns>New instance of <see cref="ContextSettings">ContextSettings</see> 
    ''' with all profiles loaded.</returns>
    Public Shared Function Load(ByVal provider As IProfileProvider, ByVal profileType As Type) As ContextSettings

      ' IsSubclassOf is false for Profile itself, so only a strictly derived type is accepted.
      If Not profileType.IsSubclassOf(GetType(Profile)) Then
        Throw New ArgumentException("profileType")
      End If

      ' create new instance of ContextSettings
      Dim context As New ContextSettings(New Dictionary(Of String, Profile), _
                                         New Dictionary(Of String, String))

      ' read all profiles
      For Each name As String In provider.GetAllProfileNames()
        ' create new instance of given profile
        Dim profData As Profile = CType(Activator.CreateInstance(profileType, True), Profile)
        ' Each name gets a freshly created instance; the True passed to Activator.CreateInstance
        ' also allows a non-public parameterless constructor.
        provider.Read(profData, name, True)

        ' add the new profile into the collection
        context.Profiles.Add(name, profData)
      Next

      Return context

    End Function

#End Region

#Region " Save Methods "

    ''' <summary>
    ''' Saves all settings to the specified profile provider.
    ''' </summary>
    '''<param name="provider">Profile provider to write settings into.</param>
    ''' <remarks>When saving settings to XML document, the XML document is stored
    ''' in a file (or VS project file) only when <c>Flush</c> method of the provider is called
    ''' (after the <c>Save</c> method of ContextSettings returns).</remarks>
    Private Sub SaveAllTo(ByVal provider As IProfileProvider)

      ' Save all profile data using the provider
      For Each prof As Profile In Profiles.Values
        ' All profiles are written before any metadata.
        provider.Write(prof)
      Next

      ' Save custom metadata back to the config document
      For Each key As String In Metadata.Keys
        provider.WriteMetadata(key, Metadata(key))
      Next

    End Sub

    ''' <summary>
    ''' Saves settings and custom data into the specified <c>destProvider</c> category. 
    ''' If the category (for another instance) already contains settings, it is overwritten 
    ''' and only the exact copy of the current instance is saved.
    ''' </summary>
    '''<param name="destProvider">Destination profile provider.</param>
    ''' <remarks>When saving settings to XML document, the XML document is stored
    ''' in a file (or VS project file) only when <c>Flush</c> method of the provider is called
    ''' (after the <c>Save</c> method of ContextSettings returns).</remarks>
    Private Overloads Sub SaveExactCopyTo(ByVal destProvider As IProfileProvider)

      ' Save all profile data using the provider
      For Each prof As Profile In Profiles.Values
        ' Save prof to the category
        Dim newProf As Profile = GetExactProfileCopy(prof)
        destProvider.Write(newProf)
      Next

      ' Save custom metadata back to the config document
      For Each key As String In Metadata.Keys
        destProvider.WriteMetadata(key, Metadata(key))
      Next

    End Sub

    ''' <summary>
    ''' Returns a new exact copy of the given profile.
    ''' </summary>
    ''' <param name="profile">Profile to be copied.</param>
    ''' <returns>New profile as an exact copy of the input profile.</returns>
    ''' <remarks>
    ''' Exact copy means that only properties which differ from the defaults are copied to
    ''' output profile.
    ''' </remarks>
    Private Function GetExactProfileCopy(ByVal profile As Profile) As Profile

      ' The copy is always a GeneralProfile, whatever the runtime type of the source, and shares
      ' the source profile's Context.
      Dim newProf As New GeneralProfile
      newProf.Initialize(profile.Context, newProf.Properties)
      newProf.ProfileName = profile.ProfileName

      For Each propValue As SettingsPropertyValue In profile.PropertyValues
        ' copy ony non-default values
        If Not propValue.UsingDefaultValue Then
          ' Nested profiles are copied recursively, so their default values are dropped too.
          If propValue.Property.PropertyType.IsSubclassOf(GetType(Profile)) Then
            ' if this is nested profile, we have to call this function recursively
            Dim subProf As Profile = TryCast(propValue.PropertyValue, Profile)
            ' A non-default nested profile property holding Nothing is not copied.
            If subProf IsNot Nothing Then
              Dim newPropValue As SettingsPropertyValue = New SettingsPropertyValue(propValue.Property)
              newPropValue.PropertyValue = GetExactProfileCopy(subProf)
              newProf.AddProperty(newPropValue)
            End If

          Else
            ' process simple property
            newProf.AddProperty(propValue)
          End If
        End If
      Next

      Return newProf

    End Function

    ''' <summary>
    ''' Saves settings and custom data into the specified <c>destProvider</c>.
    ''' </summary>
    ''' <param name="srcProvider">Soure profile provider.</param>
    ''' <param name="destProvider">Destination profile provider.</param>
    ''' <param name="profileType">Type of new <c>Profile</c> instances 
    ''' which will be created and loaded.</param>
    ''' <remarks>When saving settings to XML document, the XML document is stored
    ''' in a file (or VS project file) only when <c>Flush</c> method of the destination provider is called
    ''' (after the <c>CreateExactCopy</c> method returns).</remarks>
    Public Overloads Shared Sub CreateExactCopy(ByVal srcProvider As IProfileProvider, _
                                                ByVal destProvider As IProfileProvider, _
                                                ByVal profileType As Type)

      ' Load never fills metadata, so the active profile name is read first and added afterwards,
      ' which makes SaveExactCopyTo write it to the destination.
      Dim activeProfile As String = srcProvider.ReadMetadata("activeProfile")
      ' first we must load the soure settings
      Dim srcSettings As ContextSettings = ContextSettings.Load(srcProvider, profileType)
      ' if we have an active profile name, add it to metadata
      If activeProfile IsNot Nothing Then
        srcSettings.Metadata.Add("activeProfile", activeProfile)
        ' be sure to save updated data also into the source config document
        If srcProvider.ReadMetadata("activeProfile") <> activeProfile Then
          srcProvider.WriteMetadata("activeProfile", activeProfile)
        End If
      End If

      ' get the list of profiles stored in the source document
      Dim srcProfileNames As New List(Of String)(srcProvider.GetAllProfileNames())

      ' get the list of profiles stored in the destination document
      Dim destProfileNames As IEnumerable(Of String) = destProvider.GetAllProfileNames()

      ' delete all profiles from the dest document whose names are not in the src document
      ' (because we want the destination to be the exact copy of the source)
      For Each name As String In destProfileNames
        ' Stale destination profiles are deleted before the save, so the destination ends with
        ' exactly the source names. List.Contains compares names ordinally and case-sensitively.
        If Not srcProfileNames.Contains(name) Then
          destProvider.DeleteProfile(name)
        End If
      Next

      ' save settigns and metadata
      srcSettings.SaveExactCopyTo(destProvider)

    End Sub

#End Region

#Region " Equals "

    ''' <summary>
    ''' Overrides default <c>System.Object.Equals</c> and check the equality of
    ''' all items.
    ''' </summary>
    ''' <param name="obj">Object to compare with.</param>
    ''' <returns>True if object is equal to the current one.</returns>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean

      ' The types must match exactly, so a subclass instance never equals a ContextSettings. Two
      ' instances with no metadata and no profiles are equal.
      If (obj IsNot Nothing AndAlso _
          Me.GetType() Is obj.GetType()) Then
        ' this instance type is the same as the passed one
        Dim other As ContextSettings = DirectCast(obj, ContextSettings)

        If (Me.Metadata.Count = other.Metadata.Count) Then
          ' check metadata
          For Each key As String In Me.Metadata.Keys
            Dim sValue As String = Nothing
            If Not other.Metadata.TryGetValue(key, sValue) OrElse _
                Not (Me.Metadata.Item(key) = sValue) Then
              Return False
            End If
          Next

          ' check profiles too
          If (Me.Profiles.Count = other.Profiles.Count) Then
            For Each prof As Profile In Me.Profiles.Values
              Dim otherProf As Profile = Nothing
              ' Lookup uses each profile's ProfileName, not its dictionary key. A profile stored
              ' under a key that differs from its name is reported as unequal.
              If other.Profiles.TryGetValue(prof.ProfileName, otherProf) Then
                If prof.Equals(otherProf) Then
                  If prof.ProfileName <> otherProf.ProfileName Then Return False
                Else
                  Return False
                End If
              Else
                Return False
              End If
            Next
            Return True
          Else
            Return False
          End If
        Else
          Return False
        End If
      Else
        Return False
      End If

    End Function

#End Region

  End Class

End Namespace
