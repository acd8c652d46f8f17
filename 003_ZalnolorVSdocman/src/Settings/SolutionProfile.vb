Imports System.Configuration
Imports EnvDTE
Imports Zalnolor.VSdocman.Settings
Imports System.Collections.Generic

Namespace Settings
    ''' <summary>
    ''' Class extends the Profile class and is used as a base for the solution profile data.
    ''' </summary>
    Friend Class SolutionProfile
        Inherits Profile
#Region "Class for individual project information 'SolutionProfile.ProjectInfo'"
        ''' <summary>
        ''' Project information class.
        ''' </summary>
        ''' <remarks>This class is immutable.</remarks>
        Public Class ProjectInfo
            ''' <summary>
            ''' Set only in the constructor; no member changes these fields afterwards.
            ''' </summary>
            Private m_projectName As String
            Private m_profile As String
            Private m_included As Boolean

            ''' <summary>
            ''' Project name.
            ''' </summary>
            Public ReadOnly Property ProjectName() As String
                Get
                    Return m_projectName
                End Get
            End Property

            ''' <summary>
            ''' Profile name.
            ''' </summary>
            Public ReadOnly Property ProfileName() As String
                Get
                    Return m_profile
                End Get
            End Property

            ''' <summary>
            ''' Indicates whether the project is included in the documentation process or not.
            ''' </summary>
            Public ReadOnly Property Included() As Boolean
                Get
                    Return m_included
                End Get
            End Property

            Public Sub New(ByVal projectName As String, ByVal profile As String, ByVal included As Boolean)
                m_projectName = projectName
                m_profile = profile
                m_included = included
            End Sub

            ''' <summary>
            ''' Instances with different project names are never equal; otherwise the profile name
            ''' and the inclusion flag must both match.
            ''' </summary>
            Public Overrides Function Equals(ByVal obj As Object) As Boolean
                Dim otherPi As ProjectInfo = TryCast(obj, ProjectInfo)

                If otherPi IsNot Nothing Then
                    If Me.ProjectName = otherPi.ProjectName Then
                        If Me.ProfileName <> otherPi.ProfileName Then
                            Return False
                        End If
                        If Me.Included <> otherPi.Included Then
                            Return False
                        End If
                        Return True
                    End If
                Else
                    Return False
                End If

                Return False
            End Function
        End Class
#End Region

#Region "Public properties"
        ''' <summary>
        ''' Contains documentation settings. This property is used to share documentation settings between solution profiles
        ''' if Custom project build is used.
        ''' </summary>
        <UserScopedSettingAttribute()> _
        Public Property CommonProjectProfile() As CommonProfile
            Get
                Return CType(Me("CommonProjectProfile"), CommonProfile)
            End Get
            Set(ByVal value As CommonProfile)
                Me("CommonProjectProfile") = value
            End Set
        End Property

        ''' <summary>
        ''' Contains list of Projects attached to this Solution and related Profiles.
        ''' </summary>
        ''' <remarks>Do not use this property directly otherwise you can break it.</remarks>
        <UserScopedSettingAttribute()> _
        Protected Property ProjectInfoList() As SortedList(Of String, ProjectInfo)
            Get
                ' Keyed by the canonical project name. SortedList keeps the keys, and so
                ' ProjectNames, in sorted order.
                Return CType(Me("ProjectInfoList"), SortedList(Of String, ProjectInfo))
            End Get
            Set(ByVal value As SortedList(Of String, ProjectInfo))
                Me("ProjectInfoList") = value
            End Set
        End Property

        <System.ComponentModel.Browsable(False)> _
        Public Overrides ReadOnly Property Properties As System.Configuration.SettingsPropertyCollection
            Get
                ' The collection is cached once in a shared field and reused by every
                ' SolutionProfile instance.
                If s_properties is Nothing Then
                    s_properties = MyBase.Properties
                End If
                Return s_properties
            End Get             
        End Property

        ''' <summary>
        ''' Gets project names attached to this Solution.
        ''' </summary>
        ''' <returns>The list of project names.</returns>
        ''' <remarks>The project name is stored in the canonical form i.e. all reserved characters are replaced
        ''' with underscore.</remarks>
        Public ReadOnly Property ProjectNames() As LineList
            Get
                Dim res As New LineList()
                For Each projectName As String In ProjectInfoList.Keys
                    res.Add(projectName)
                Next
                Return res
            End Get
        End Property
        Private Shared s_properties As SettingsPropertyCollection = Nothing

#End Region

#Region "Constructor"

        Public Sub New()
            ' Passes the shared cache, which is Nothing until some instance has read Properties.
            MyBase.New(s_properties)
        End Sub
#End Region

#Region "Overrides"
        ''' <summary>
        ''' Both must be non-Nothing, because GetProjectInfo and ProjectNames use ProjectInfoList
        ''' without a check.
        ''' </summary>
        Public Overrides Sub SetDefaultValues()
            ProjectInfoList = New SortedList(Of String, ProjectInfo)()
            CommonProjectProfile = New CommonProfile()
        End Sub

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' An exact type match is required, so a subclass instance never equals a
            ' SolutionProfile.
            If obj Is Nothing OrElse Me.GetType() IsNot obj.GetType() Then
                Return False
            End If

            Dim otherP As SolutionProfile = CType(obj, SolutionProfile)

            If Me.BasicTypesPropertiesEqual(otherP) Then
                'solution profile name
                If otherP.ProfileName = Me.ProfileName Then
                    ' The same count and every key found with an equal ProjectInfo mean the same
                    ' project set.
                    If Me.ProjectInfoList IsNot Nothing AndAlso otherP.ProjectInfoList IsNot Nothing Then
                        If Me.ProjectInfoList.Count <> otherP.ProjectInfoList.Count Then
                            Return False
                        End If

                        For Each pname As String In Me.ProjectInfoList.Keys
                            If Not otherP.ProjectInfoList.ContainsKey(pname) OrElse Not Me.ProjectInfoList(pname).Equals(otherP.ProjectInfoList(pname)) Then
                                Return False
                            End If
                        Next

                    ElseIf Me.ProjectInfoList IsNot otherP.ProjectInfoList Then
                        ' Reached when exactly one list is Nothing; two Nothing lists count as
                        ' equal.
                        Return False
                    End If
                    Return True
                Else
                    Return False
                End If
            End If

            Return False
        End Function
#End Region

#Region "Functions for project handling"
        ''' <summary>
        ''' Adds all projects added in the specified solution to this profile.
        ''' </summary>
        ''' <param name="solution">Solution object</param>
        Public Sub RefreshProjects(ByVal solution As Solution)
            ' A fresh list is built so projects no longer in the solution drop out, while known
            ' ones keep their stored profile and inclusion through GetProjectInfo.
            Dim newProjectInfoList As New SortedList(Of String, ProjectInfo)

            Try
                For Each project As Project In DteProjectHelper.GetAllProjects(solution.DTE)
                    Dim projectName As String = DteProjectHelper.GetFolderName(project.Name)

                    ' Projects whose names map to the same canonical name share one entry, and the
                    ' last one wins.
                    newProjectInfoList.Item(projectName) = GetProjectInfo(project)
                Next

                ' After an exception the stored list stays as it was, so no project loses its
                ' settings.
                Me.ProjectInfoList = newProjectInfoList
            Catch
                'no project inside - do nothing
            End Try
        End Sub

        ''' <summary>
        ''' Gets the project info instance for the projectName.
        ''' </summary>
        ''' <param name="project">Project object</param>
        ''' <returns> ProjectInfo object or nothing if the name does not exist in the project list.</returns>
        Friend Function GetProjectInfo(ByVal project As Project) As ProjectInfo
            Dim projInfo As ProjectInfo = Nothing
            ' Lookups use the canonical name, matching how SetProjectInfo stores keys.
            Dim projectName As String = DteProjectHelper.GetFolderName(project.Name)

            'check for the doc. project 'External documentation'
            If project.Kind = SolutionWideProject.SolutionKindGuid Then
                'return the solution profile name (project is not included)
                projInfo = New ProjectInfo(projectName, Me.ProfileName, False)
                ' This ProjectInfo is built on each call and never stored in the list.
                Return projInfo
            End If

            'lookup for the project profile
            Me.ProjectInfoList.TryGetValue(projectName, projInfo)

            'project name was not found -> create new ProjectInfo object (project is included!!!)
            If projInfo Is Nothing Then
                ' Unknown projects are included with the default profile. The result is not added
                ' to the list, so it is built afresh until SetProjectInfo stores an entry.
                projInfo = New ProjectInfo(projectName, DEFAULT_PROFILE_NAME, True)
            End If

            'project name was found -> get the profile string
            Return projInfo
        End Function

        ''' <summary>
        ''' Sets a new profile name for the project.
        ''' </summary>
        ''' <param name="project">The existing project.</param>
        ''' <param name="profileName">The new profile name.</param>
        ''' <param name="included">Indicates whether the project is included in the documentation process or not.</param>
        Friend Sub SetProjectInfo(ByVal project As Project, ByVal profileName As String, ByVal included As Boolean)
            'the project name is stored in the canonical form (i.e. reserved characters are replaced with underscore) 
            Try
                Dim projectName As String = DteProjectHelper.GetFolderName(project.Name)

                ' A new immutable entry replaces any previous one. Any failure here is ignored and
                ' leaves the list as it was.
                Me.ProjectInfoList.Item(projectName) = New ProjectInfo(projectName, profileName, included)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Removes previously added projects to the solution and adds new projects for the specified solution.
        ''' </summary>
        ''' <param name="solution">Solution object</param>
        Friend Sub ResetProjects(ByVal solution As Solution)
            ' Unlike RefreshProjects, stored profiles and exclusions are discarded: every project
            ' gets the default profile and is included.
            Dim newProjectInfoList As New SortedList(Of String, ProjectInfo)

            Try
                For Each project As Project In DteProjectHelper.GetAllProjects(solution.DTE)
                    Dim projectName As String = DteProjectHelper.GetFolderName(project.Name)

                    newProjectInfoList.Item(projectName) = New ProjectInfo(projectName, DEFAULT_PROFILE_NAME, True)
                Next

            Catch
                'no project inside - do nothing
            End Try

            Me.ProjectInfoList = newProjectInfoList
        End Sub


        ''' <summary>
        ''' Gets the collection of included projects attached to this Solution.
        ''' </summary>
        ''' <returns>The collection of included projects.</returns>
        Friend Function GetIncludedProjects(ByVal solution As Solution) As ProjectCollection
            Dim projectCollection As New ProjectCollection()

            'iterate all projects in the collection
            Try
                For Each project As Project In DteProjectHelper.GetAllProjects(solution.DTE)
                    ' One failing project is skipped without stopping the loop; the outer Try only
                    ' covers the enumeration itself.
                    Try
                        Dim pi As ProjectInfo = GetProjectInfo(project)

                        If pi.Included Then
                            projectCollection.Add(project, Nothing, Nothing, Nothing)
                        End If
                    Catch
                        'Unsupported project type - do not add
                    End Try
                Next
            Catch
                'no project inside - do nothing
            End Try

            Return projectCollection
        End Function
#End Region

    End Class

End Namespace
