' Stores project documentation settings plus a list of names of selected properties, and works out
' project and solution folders from a Visual Studio automation Solution object. The folder values
' are computed on first read and cached until Solution is assigned again, and ProjectDir falls
' back to SolutionDir when the base reports the "$(ProjectDir)" placeholder. The property
' collection of the exact CommonProfile type is cached in a shared field that the constructor
' hands to the base class. CopyTo and Equals extend the base versions with the selected-names
' list.
Imports System.Collections.Generic
Imports System.Collections
Imports Zalnolor.CommentEditor2
Imports System.IO
Imports EnvDTE
Imports System.Runtime.InteropServices
Imports System.Configuration

Namespace Settings
    ''' <summary>
    ''' Holds the project-specific settings.
    ''' </summary>
    Friend Class CommonProfile
        Inherits ProjectProfile
#Region "Private properties"
        Private p_solution As EnvDTE.Solution = Nothing
        Private m_projectDir As String
        Private m_solutionDir As String
        ''' <summary>
        ''' Shared by all instances. It is filled only on the first read of Properties on a
        ''' CommonProfile, so the first constructor call passes Nothing to the base.
        ''' </summary>
        Private Shared s_properties As SettingsPropertyCollection = Nothing
#End Region

#Region "Public properties"
        <SettingsDescription("Names of the selected properties.")>
        <SettingsSerializeAs(SettingsSerializeAs.Xml)> _
        <UserScopedSettingAttribute()> _
        Public Property SelectedProperties As IEnumerable(Of String)
            Get
                Return CType(Me("SelectedProperties"), IEnumerable(Of String))
            End Get
            Set(ByVal value As IEnumerable(Of String))
                Me("SelectedProperties") = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the collection of all profile's properties.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        <System.ComponentModel.Browsable(False)> _
        Public Overrides ReadOnly Property Properties As System.Configuration.SettingsPropertyCollection
            Get
                ' A derived type gets the base collection uncached, so its collection never lands
                ' in the shared field meant for CommonProfile alone.
                If Me.GetType IsNot GetType(CommonProfile) Then
                    Return MyBase.Properties
                End If
                If s_properties Is Nothing Then
                    s_properties = MyBase.Properties
                End If
                Return s_properties
            End Get
        End Property

        Public Property Solution As Solution
            Get
                ' Taken lazily from the project's DTE when nothing was assigned; with no project
                ' it stays Nothing.
                If p_solution Is Nothing AndAlso Me.Project IsNot Nothing Then
                    p_solution = Me.Project.DTE.Solution
                End If
                Return p_solution
            End Get
            Set(ByVal value As Solution)
                p_solution = value

                'initiate project and solution directories
                m_projectDir = Nothing
                ' Clearing both caches makes the next ProjectDir or SolutionDir read recompute
                ' against the new solution.
                m_solutionDir = Nothing
            End Set
        End Property

        Protected Overrides ReadOnly Property ProjectDir As String
            Get
                If m_projectDir Is Nothing Then
                    m_projectDir = MyBase.ProjectDir

                    ' The base returns this literal when it has no real folder; the solution
                    ' folder is used instead. With no solution either, SolutionDir gives
                    ' "$(SolutionDir)", and that becomes the cached ProjectDir.
                    If m_projectDir = "$(ProjectDir)" Then
                        m_projectDir = Me.SolutionDir
                    End If
                End If

                Return m_projectDir
            End Get
        End Property

        Protected Overrides ReadOnly Property SolutionDir As String
            Get
                If m_solutionDir Is Nothing Then
                    If Me.Solution IsNot Nothing Then
                        ' For a solution file C:\Work\App.sln, GetDirectoryName gives C:\Work and
                        ' the next line appends the backslash, giving C:\Work\, so callers can
                        ' append file names directly.
                        m_solutionDir = Path.GetDirectoryName(DteProjectHelper.GetSolutionPath(Me.Solution))
                        If Not m_solutionDir.EndsWith("\") Then m_solutionDir += "\"
                    Else
                        ' The placeholder is cached as well, so it stays until Solution is
                        ' assigned again, even if a project appears later.
                        m_solutionDir = "$(SolutionDir)"
                    End If
                End If

                Return m_solutionDir
            End Get
        End Property

#End Region

#Region "Constructors"
        Public Sub New()
            MyBase.New(s_properties)
        End Sub

#End Region

#Region "Public methods"
        ''' <summary>
        ''' Resets all settings to the default values.
        ''' </summary>
        Public Overrides Sub SetDefaultValues()
            Me.SelectedCodeFiles = Nothing
            MyBase.SetDefaultValues()

            ' The default selection is these 16 names; IsPropertySelected checks against this
            ' list.
            Dim sp As New List(Of String)
            'add predefined properties
            sp.Add("showFormsSeparate")
            sp.Add("showInherited")
            sp.Add("pageFooterText")
            sp.Add("outputPath")
            sp.Add("templatePath")
            sp.Add("templateFolder")
            sp.Add("externalFilesFolder")
            sp.Add("templateLocale")
            sp.Add("fileNamingConvention")
            sp.Add("generateVbSyntax")
            sp.Add("generateCsharpSyntax")
            sp.Add("generateCppSyntax")
            sp.Add("generateJscriptSyntax")
            sp.Add("helpTitle")
            sp.Add("customTopics")
            sp.Add("emptyOutputFolder")
            Me.SelectedProperties = sp
        End Sub

        ''' <summary>
        ''' The base copies its properties first. The list is handled only when the target is a
        ''' CommonProfile and propsToCopy includes SelectedProperties. The target gets a new List,
        ''' so later changes to either profile's list do not reach the other, and a Nothing source
        ''' list becomes an empty list.
        ''' </summary>
        Protected Overrides Sub CopyTo(profile As Profile, propsToCopy As SettingsPropertyCollection)
            MyBase.CopyTo(profile, propsToCopy)

            Dim p As CommonProfile = TryCast(profile, CommonProfile)
            If p Is Nothing Then Return

            If propsToCopy("SelectedProperties") IsNot Nothing Then
                If Me.SelectedProperties IsNot Nothing Then
                    p.SelectedProperties = New List(Of String)(Me.SelectedProperties)
                Else
                    p.SelectedProperties = New List(Of String)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Requires the exact same runtime type and base equality, then compares the selected
        ''' names. When both lists exist, order is ignored: {"a","b"} equals {"b","a"}, while
        ''' different counts give False at once.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If obj IsNot Nothing AndAlso Me.GetType() Is obj.GetType() Then
                If MyBase.Equals(obj) Then
                    Dim otherP As CommonProfile = CType(obj, CommonProfile)

                    If Me.SelectedProperties IsNot Nothing AndAlso otherP.SelectedProperties IsNot Nothing Then
                        Dim thisProps As New List(Of String)(Me.SelectedProperties)
                        Dim otherProps As New List(Of String)(otherP.SelectedProperties)

                        If thisProps.Count = otherProps.Count Then
                            For Each prop As String In thisProps
                                If Not otherProps.Contains(prop) Then
                                    Return False
                                End If
                            Next
                        Else
                            Return False
                        End If

                        Return True
                    ElseIf Me.SelectedProperties IsNot otherP.SelectedProperties Then
                        Return False
                    End If

                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Determines whether the previously selected property is still selected.
        ''' </summary>
        ''' <param name="propName">The name of the selected property.</param>
        ''' <returns>True if the property is selected, false otherwise.</returns>
        Public Function IsPropertySelected(ByVal propName As String) As Boolean
            ' Linear scan of the stored names; a Nothing list means no property is selected.
            If Me.SelectedProperties IsNot Nothing Then
                For Each sp As String In Me.SelectedProperties
                    If sp = propName Then Return True
                Next
            End If

            Return False
        End Function
#End Region


    End Class
End Namespace
