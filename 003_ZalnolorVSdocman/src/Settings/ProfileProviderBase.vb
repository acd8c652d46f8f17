Imports System
Imports System.Collections.Generic
Imports System.Configuration
Imports System.Linq

Namespace Settings

    'A generic implementation of SettingsProvider class,
    'defining some common properties and methods that
    'are to be implemented by child classes
    Public MustInherit Class ProfileProviderBase
        Inherits SettingsProvider
        Implements IProfileProvider


#Region "Possibly overriden methods"
        Public MustOverride Function DeleteProfile(ByVal profileName As String) As Boolean Implements IProfileProvider.DeleteProfile
        Public MustOverride Function GetAllProfileNames() As IEnumerable(Of String) Implements IProfileProvider.GetAllProfileNames

        Public MustOverride Function ReadMetadata(ByVal metadataName As String) As String Implements IProfileProvider.ReadMetadata
        Public MustOverride Function WriteMetadata(ByVal metadataName As String, ByVal value As String) As Boolean Implements IProfileProvider.WriteMetadata

        Public MustOverride Function DeleteStorage() As Boolean Implements IProfileProvider.DeleteStorage

        Public MustOverride Overrides Function GetPropertyValues(ByVal context As SettingsContext, ByVal collection As SettingsPropertyCollection) As SettingsPropertyValueCollection
        Public MustOverride Overrides Sub SetPropertyValues(ByVal context As SettingsContext, ByVal collection As SettingsPropertyValueCollection)

        ''' <summary>
        ''' Reads both profile metadata and
        ''' property values from storage
        ''' and loads them into the profile object passed.
        ''' </summary>
        Public Function Read(ByVal profile As Profile, ByVal profileName As String, ByVal overwriteNotFoundProperties As Boolean) As Boolean _
        Implements IProfileProvider.Read

            'Set the ProfileName property on loading values in ordder that
            'it allows for nested profile support, if this is a nested Profile.
            profile.ProfileName = profileName

            ' The provider finds the storage entry through the "profileName" key of this context,
            ' so the name must be set before GetPropertyValues runs.
            Dim ctx As SettingsContext = profile.Context

            ' A profile without a context gets a fresh one that lives only for this call; it is
            ' not stored back on the profile.
            If ctx Is Nothing Then ctx = New SettingsContext()

            'ensuring that user name (profileName) is always available  
            ctx("profileName") = profile.ProfileName

            'First read property settings from storage
            Dim propertyvalues As SettingsPropertyValueCollection = GetPropertyValues(ctx, profile.Properties)

            'Apply the property values to profile object
            ApplyPropertyValues(profile, propertyvalues, overwriteNotFoundProperties)
            Return True
        End Function

        ''' <summary>
        ''' Writes the profile metadata and
        ''' property values to persistent storage
        ''' </summary>
        Public Function Write(ByVal profile As Profile) As Boolean _
        Implements IProfileProvider.Write

            ' Same context rule as in Read: the "profileName" key tells SetPropertyValues which
            ' entry to write, and a missing context is replaced only for this call.
            Dim ctx As SettingsContext = profile.Context

            If ctx Is Nothing Then
                'No context provided. Use default.
                ctx = New SettingsContext()
            End If

            'ensuring that user name (profileName) is always available
            ctx("profileName") = profile.ProfileName

            'Let the derived provider handle the serialization format
            SetPropertyValues(ctx, profile.PropertyValues)
            Return True
        End Function


#End Region

#Region "Possibly overriden properties"

        Public Overrides Property ApplicationName() As String
            Get
                ' Holds no default; Initialize throws unless this is non-blank once config has
                ' been applied.
                Return sApplicationName
            End Get
            Set(ByVal value As String)
                sApplicationName = value
            End Set
        End Property

#End Region

#Region "Error"
        ''' <summary>
        ''' Error message from last/current provider action.
        ''' </summary>
        Public ReadOnly Property ErrorMessage As String Implements IProfileProvider.ErrorMessage
            Get
                ' Set only by derived providers through SetErrorMessage; this base class never
                ' clears it, so it can still hold text from an earlier call.
                Return m_ErrorMessage
            End Get
        End Property

        Protected Sub SetErrorMessage(ByVal msg As String)
            m_ErrorMessage = msg
        End Sub
#End Region

#Region "Initialize"
        Public Overrides Sub Initialize(ByVal name As String, ByVal config As System.Collections.Specialized.NameValueCollection)
            ' Defaults for name and description are filled in before MyBase.Initialize, which
            ' needs them; ProviderBase also allows Initialize only once per instance.
            If config Is Nothing Then Throw New ArgumentNullException("config")
            If String.IsNullOrEmpty(name) Then
                name = "ZalnolorProfileProvider"
            End If
            If String.IsNullOrEmpty(config("description")) Then
                ' Remove first so an empty description entry is replaced rather than getting a
                ' second value.
                config.Remove("description")
                config.Add("description", "Generic Zalnolor profile provider")
            End If

            ' Initialize the abstract base class.
            MyBase.Initialize(name, config)

            'Read basic configuration
            If config("applicationName") IsNot Nothing AndAlso config("applicationName").Trim <> "" Then
                ' A blank applicationName in config leaves any value already set through the
                ' property in place.
                Me.ApplicationName = config("applicationName")
            End If

            If Me.ApplicationName IsNot Nothing AndAlso Me.ApplicationName.Trim <> "" Then

            Else
                ' Whitespace-only names count as missing.
                Throw New ArgumentException("config -> applicationName must be specified")
            End If

        End Sub
#End Region

#Region "private methods"

#Region "ApplyPropertiesValues"
        ''' <summary>
        ''' Applies the list of settingsPropertyValues' passed in to the passed in  profile
        ''' </summary>
        ''' <param name="profile"></param>
        ''' <param name="settingsPropertyValueCollection"></param>
        ''' <param name="overwriteNotFoundProperties"></param>
        Private Sub ApplyPropertyValues(ByVal profile As Profile, ByVal settingsPropertyValueCollection As SettingsPropertyValueCollection, ByVal overwriteNotFoundProperties As Boolean)
            'Now, apply the loaded values onto Profile object properties

            For Each propValue As SettingsPropertyValue In settingsPropertyValueCollection
                ' Nested profiles are merged value by value instead of being replaced, so the
                ' instance the parent holds stays the same.
                If propValue.[Property].PropertyType.IsSubclassOf(GetType(Profile)) Then
                    'the property is a nested profile, recursively process it
                    Dim profileProp As Profile = TryCast(profile(propValue.Name), Profile)
                    Dim profilePropValue As Profile = TryCast(propValue.PropertyValue, Profile)
                    If profileProp IsNot Nothing Then
                        ' The nested profile takes the parent's name so its own reads address the
                        ' same storage entry.
                        profileProp.ProfileName = profile.ProfileName
                    End If
                    If profileProp IsNot Nothing AndAlso profilePropValue IsNot Nothing Then
                        ApplyPropertyValues(profileProp, profilePropValue.PropertyValues, overwriteNotFoundProperties)
                    End If
                Else
                    'The property is simple, copy it's value to the profile
                    'Delete property value first from collection since it may not exist in the SettingsPropertyGroup
                    'Then, add the property value to the collection
                    ' Reading the value first makes UsingDefaultValue report a value the provider
                    ' never set; Mono sets that flag only on this read.
                    Dim value As Object = propValue.PropertyValue
                    If Not propValue.UsingDefaultValue OrElse overwriteNotFoundProperties Then
                        ' Remove is harmless when the name is absent, and Add needs the name free.
                        ' With overwriteNotFoundProperties False, values the provider only filled
                        ' from defaults leave the profile's current value untouched.
                        profile.PropertyValues.Remove(propValue.Name)
                        profile.PropertyValues.Add(propValue)
                    End If
                End If
            Next

        End Sub
#End Region


#End Region

        Private sApplicationName As String

        Private m_ErrorMessage As String
    End Class
End Namespace
