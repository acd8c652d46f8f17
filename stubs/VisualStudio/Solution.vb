' Stand-in for Visual Studio: the solution, read from its .sln file, or made of the project files
' added to it. Opening and closing it raises the solution events. Only the members that the
' project calls do work; every other member throws NotImplementedException.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class Solution
    Implements EnvDTE.Solution

    ' A project line of a .sln file: Project("{type}") = "Name", "Path", "{guid}".
    Private Shared ReadOnly ProjectLine As New Regex("^Project\(""(?<type>[^""]*)""\)\s*=\s*""(?<name>[^""]*)""\s*,\s*""(?<path>[^""]*)""\s*,\s*""(?<guid>[^""]*)""")
    ' A line of the NestedProjects section: {child guid} = {parent guid}.
    Private Shared ReadOnly NestedLine As New Regex("^\s*(?<child>\{[^}]*\})\s*=\s*(?<parent>\{[^}]*\})\s*$")
    Private Const SolutionFolderType As String = "{2150E333-8FDC-42A3-9474-1A3956D46DE8}"

    Private ReadOnly m_dte As DTEBase
    Private ReadOnly m_events As SolutionEvents
    ' The projects at the top of the solution, and all its projects, the nested ones too.
    Private ReadOnly m_projects As New List(Of Project)
    Private ReadOnly m_allProjects As New List(Of Project)
    Private m_fullName As String = ""
    Private m_isOpen As Boolean = False

    Friend Sub New(ByVal dte As DTEBase, ByVal events As SolutionEvents)
        m_dte = dte
        m_events = events
    End Sub

    Friend Function FindProject(ByVal fullName As String) As Project
        Return m_allProjects.Find(Function(p) String.Equals(p.FullName, fullName, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' The project item of a file in the solution, or Nothing.
    ''' </summary>
    Friend Function FindItem(ByVal fullName As String) As ProjectItem
        For Each project As Project In m_allProjects
            Dim found As ProjectItem = DirectCast(project.ProjectItems, ProjectItems).FindFile(fullName)
            If found IsNot Nothing Then
                Return found
            End If
        Next
        Return Nothing
    End Function

    Public Function Item(ByVal index As Object) As EnvDTE.Project Implements EnvDTE._Solution.Item
        Throw New NotImplementedException()
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE._Solution.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Throw New NotImplementedException()
    End Function

    Public Sub SaveAs(ByVal FileName As String) Implements EnvDTE._Solution.SaveAs
        Throw New NotImplementedException()
    End Sub

    Public Function AddFromTemplate(ByVal FileName As String, ByVal Destination As String, ByVal ProjectName As String, Optional ByVal Exclusive As Boolean = False) As EnvDTE.Project Implements EnvDTE._Solution.AddFromTemplate
        Throw New NotImplementedException()
    End Function

    Public Function AddFromFile(ByVal FileName As String, Optional ByVal Exclusive As Boolean = False) As EnvDTE.Project Implements EnvDTE._Solution.AddFromFile
        If Exclusive Then
            Close()
        End If
        Dim fullName As String = Path.GetFullPath(LocalPath(FileName))
        Dim added As New Project(Me, Path.GetFileNameWithoutExtension(fullName), fullName, fullName)
        m_projects.Add(added)
        m_allProjects.Add(added)
        m_isOpen = True
        Return added
    End Function

    Public Sub Open(ByVal FileName As String) Implements EnvDTE._Solution.Open
        Close()
        m_fullName = Path.GetFullPath(LocalPath(FileName))
        Dim folder As String = Path.GetDirectoryName(m_fullName)
        Dim guids As New List(Of String)
        Dim byGuid As New Dictionary(Of String, Project)(StringComparer.OrdinalIgnoreCase)
        Dim parentGuids As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim inNestedProjects As Boolean = False
        For Each line As String In File.ReadAllLines(m_fullName)
            Dim match As Match = ProjectLine.Match(line)
            If match.Success Then
                Dim name As String = match.Groups("name").Value
                Dim guid As String = match.Groups("guid").Value
                guids.Add(guid)
                If String.Equals(match.Groups("type").Value, SolutionFolderType, StringComparison.OrdinalIgnoreCase) Then
                    byGuid.Add(guid, New Project(Me, name))
                Else
                    Dim projectFile As String = Path.GetFullPath(Path.Combine(folder, LocalPath(match.Groups("path").Value)))
                    byGuid.Add(guid, New Project(Me, name, projectFile, match.Groups("path").Value))
                End If
            ElseIf line.Trim().StartsWith("GlobalSection(NestedProjects)") Then
                inNestedProjects = True
            ElseIf line.Trim() = "EndGlobalSection" Then
                inNestedProjects = False
            ElseIf inNestedProjects AndAlso NestedLine.IsMatch(line) Then
                match = NestedLine.Match(line)
                parentGuids.Add(match.Groups("child").Value, match.Groups("parent").Value)
            End If
        Next

        ' A project nested in a solution folder is an item of that folder, not a project at the top.
        For Each guid As String In guids
            Dim parentGuid As String = Nothing
            If parentGuids.TryGetValue(guid, parentGuid) Then
                byGuid(parentGuid).AddSubProject(byGuid(guid))
            Else
                m_projects.Add(byGuid(guid))
            End If
            m_allProjects.Add(byGuid(guid))
        Next
        m_isOpen = True
        m_events.OnOpened()
    End Sub

    ''' <summary>
    ''' SaveFirst is ignored and nothing is written to disk, whereas Visual Studio saves the
    ''' solution before closing it when SaveFirst is True.
    ''' </summary>
    Public Sub Close(Optional ByVal SaveFirst As Boolean = False) Implements EnvDTE._Solution.Close
        If Not m_isOpen Then
            Return
        End If
        m_events.OnBeforeClosing()
        m_projects.Clear()
        m_allProjects.Clear()
        m_fullName = ""
        m_isOpen = False
        m_events.OnAfterClosing()
    End Sub

    Public Sub Remove(ByVal proj As EnvDTE.Project) Implements EnvDTE._Solution.Remove
        Throw New NotImplementedException()
    End Sub

    Public Sub Create(ByVal Destination As String, ByVal Name As String) Implements EnvDTE._Solution.Create
        Throw New NotImplementedException()
    End Sub

    Public Function FindProjectItem(ByVal FileName As String) As EnvDTE.ProjectItem Implements EnvDTE._Solution.FindProjectItem
        Throw New NotImplementedException()
    End Function

    Public Function ProjectItemsTemplatePath(ByVal ProjectKind As String) As String Implements EnvDTE._Solution.ProjectItemsTemplatePath
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE._Solution.DTE
        Get
            Return m_dte
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.DTE Implements EnvDTE._Solution.Parent
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Count As Integer Implements EnvDTE._Solution.Count
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property FileName As String Implements EnvDTE._Solution.FileName
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Properties As EnvDTE.Properties Implements EnvDTE._Solution.Properties
        Get
            ' The solution's properties hold only Name and Path here, whereas Visual Studio's
            ' solution exposes many more properties.
            Return New Properties(Me, New Dictionary(Of String, Object) From {{"Name", Path.GetFileNameWithoutExtension(m_fullName)}, {"Path", m_fullName}})
        End Get
    End Property

    Public Property IsDirty As Boolean Implements EnvDTE._Solution.IsDirty
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property TemplatePath(ByVal ProjectType As String) As String Implements EnvDTE._Solution.TemplatePath
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property FullName As String Implements EnvDTE._Solution.FullName
        Get
            Return m_fullName
        End Get
    End Property

    Public Property Saved As Boolean Implements EnvDTE._Solution.Saved
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Globals As EnvDTE.Globals Implements EnvDTE._Solution.Globals
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property AddIns As EnvDTE.AddIns Implements EnvDTE._Solution.AddIns
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE._Solution.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object Implements EnvDTE._Solution.ExtenderNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID As String Implements EnvDTE._Solution.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsOpen As Boolean Implements EnvDTE._Solution.IsOpen
        Get
            Return m_isOpen
        End Get
    End Property

    Public ReadOnly Property SolutionBuild As EnvDTE.SolutionBuild Implements EnvDTE._Solution.SolutionBuild
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Projects As EnvDTE.Projects Implements EnvDTE._Solution.Projects
        Get
            Return New Projects(m_dte, m_projects)
        End Get
    End Property

End Class

''' <summary>
''' The projects at the top of the solution, 1-based or found by their unique name or name.
''' </summary>
Public Class Projects
    Implements EnvDTE.Projects

    Private ReadOnly m_dte As DTEBase
    Private ReadOnly m_projects As List(Of Project)

    Friend Sub New(ByVal dte As DTEBase, ByVal projects As List(Of Project))
        m_dte = dte
        m_projects = projects
    End Sub

    Public Function Item(ByVal index As Object) As EnvDTE.Project Implements EnvDTE.Projects.Item
        If TypeOf index Is String Then
            Dim found As Project = m_projects.Find(Function(p) String.Equals(p.UniqueName, CStr(index), StringComparison.OrdinalIgnoreCase) OrElse String.Equals(p.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
            If found Is Nothing Then
                Throw New ArgumentException("There is no project " & CStr(index) & " in the solution.")
            End If
            Return found
        End If
        Return m_projects(CInt(index) - 1)
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.Projects.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return m_projects.GetEnumerator()
    End Function

    Public ReadOnly Property Parent As EnvDTE.DTE Implements EnvDTE.Projects.Parent
        Get
            Return m_dte
        End Get
    End Property

    Public ReadOnly Property Count As Integer Implements EnvDTE.Projects.Count
        Get
            Return m_projects.Count
        End Get
    End Property

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.Projects.DTE
        Get
            Return m_dte
        End Get
    End Property

    Public ReadOnly Property Properties As EnvDTE.Properties Implements EnvDTE.Projects.Properties
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Kind As String Implements EnvDTE.Projects.Kind
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class
