' Marks every profile passing through loading or saving with the settings group
' "CommonProjectProfile", unless the profile's context already names a group, and then defers to
' the base class. The tag is set before the base call, so the base implementation always sees a
' group, and an existing group is never overwritten.
Namespace Settings

  ''' <summary>
  ''' Project settings whose profiles belong to the common project settings group.
  ''' </summary>
  Friend Class CommonProjectSettings
    Inherits ProjectSettings2

#Region " Initializer "

    Public Sub New(ByVal project As EnvDTE.Project, _
                   ByVal provider As IProfileProvider)

      MyBase.New(project, provider)

    End Sub

#End Region

#Region " Overrides "

    ''' <summary>
    ''' The same guard appears in all three overrides, so a profile gets identical grouping
    ''' whichever path it takes.
    ''' </summary>
    Friend Overrides Sub LoadProfile(profileName As String, profile As ProjectProfile)

      If Not profile.Context.Contains("SettingsGroup") Then
        profile.Context("SettingsGroup") = "CommonProjectProfile"
      End If
      MyBase.LoadProfile(profileName, profile)

    End Sub

    Friend Overrides Sub LoadProfileWithoutContext(profileName As String, profile As ProjectProfile)

      If Not profile.Context.Contains("SettingsGroup") Then
        profile.Context("SettingsGroup") = "CommonProjectProfile"
      End If
      MyBase.LoadProfileWithoutContext(profileName, profile)

    End Sub

    Friend Overrides Sub SaveProfile(profile As ProjectProfile)

      If Not profile.Context.Contains("SettingsGroup") Then
        profile.Context("SettingsGroup") = "CommonProjectProfile"
      End If
      MyBase.SaveProfile(profile)

    End Sub

#End Region

  End Class

End Namespace
