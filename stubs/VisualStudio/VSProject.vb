' Stand-in for Visual Studio: the language-project view of a VB or C# project (VSLangProj), with
' the references and the project-wide imports that its project file lists. Only the members that
' the project calls do work; every other member throws NotImplementedException.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Public Class VSProject
    Implements VSLangProj.VSProject

    Private ReadOnly m_project As Project
    Private ReadOnly m_references As References
    Private ReadOnly m_imports As [Imports]

    Friend Sub New(ByVal project As Project, ByVal items As IEnumerable(Of XElement), ByVal folder As String)
        m_project = project
        m_references = New References(Me, project)
        Dim importNames As New List(Of String)
        For Each item As XElement In items.Where(Function(i) i.Attribute("Include") IsNot Nothing)
            For Each include As String In Includes(item)
                ' Only Reference, ProjectReference and Import items are read here. Visual Studio
                ' also lists a project's COMReference items in References, as ActiveX references,
                ' but this stub drops them.
                Select Case item.Name.LocalName
                    Case "Reference"
                        Dim name As String = include.Split(","c)(0).Trim()
                        m_references.Items.Add(New Reference(m_references, name, AssemblyFile(item, name, folder), Nothing))
                    Case "ProjectReference"
                        Dim projectFile As String = Path.GetFullPath(Path.Combine(folder, include))
                        m_references.Items.Add(New Reference(m_references, Path.GetFileNameWithoutExtension(projectFile), "", projectFile))
                    Case "Import"
                        importNames.Add(include)
                End Select
            Next
        Next
        m_imports = New [Imports](Me, project, importNames)
    End Sub

    ''' <summary>
    ''' The file of a referenced assembly: its HintPath, else the framework's assembly of that
    ''' name, else "" as for a reference that Visual Studio can't resolve.
    ''' </summary>
    Private Shared Function AssemblyFile(ByVal item As XElement, ByVal name As String, ByVal folder As String) As String
        Dim hintPath As String = Metadata(item, "HintPath")
        If hintPath <> "" Then
            Return Path.GetFullPath(Path.Combine(folder, LocalPath(hintPath)))
        End If
        ' Without a HintPath, Visual Studio resolves a reference through MSBuild's search of
        ' several locations. This stub looks only in the directory of the runtime this process
        ' runs on, not in the project's target framework. An assembly that exists only elsewhere
        ' therefore gets no file here.
        Dim frameworkFile As String = Path.Combine(RuntimeEnvironment.GetRuntimeDirectory(), name & ".dll")
        Return If(File.Exists(frameworkFile), frameworkFile, "")
    End Function

    Public Function CreateWebReferencesFolder() As EnvDTE.ProjectItem Implements VSLangProj.VSProject.CreateWebReferencesFolder
        Throw New NotImplementedException()
    End Function

    Public Function AddWebReference(ByVal bstrUrl As String) As EnvDTE.ProjectItem Implements VSLangProj.VSProject.AddWebReference
        Throw New NotImplementedException()
    End Function

    Public Sub Refresh() Implements VSLangProj.VSProject.Refresh
        Throw New NotImplementedException()
    End Sub

    Public Sub CopyProject(ByVal bstrDestFolder As String, ByVal bstrDestUNCPath As String, ByVal copyProjectOption As VSLangProj.prjCopyProjectOption, ByVal bstrUsername As String, ByVal bstrPassword As String) Implements VSLangProj.VSProject.CopyProject
        Throw New NotImplementedException()
    End Sub

    Public Sub Exec(ByVal command As VSLangProj.prjExecCommand, ByVal bSuppressUI As Integer, ByVal varIn As Object, ByRef pVarOut As Object) Implements VSLangProj.VSProject.Exec
        Throw New NotImplementedException()
    End Sub

    Public Sub GenerateKeyPairFiles(ByVal strPublicPrivateFile As String, Optional ByVal strPublicOnlyFile As String = "0") Implements VSLangProj.VSProject.GenerateKeyPairFiles
        Throw New NotImplementedException()
    End Sub

    Public Function GetUniqueFilename(ByVal pDispatch As Object, ByVal bstrRoot As String, ByVal bstrDesiredExt As String) As String Implements VSLangProj.VSProject.GetUniqueFilename
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property References As VSLangProj.References Implements VSLangProj.VSProject.References
        Get
            Return m_references
        End Get
    End Property

    Public ReadOnly Property BuildManager As VSLangProj.BuildManager Implements VSLangProj.VSProject.BuildManager
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property DTE As EnvDTE.DTE Implements VSLangProj.VSProject.DTE
        Get
            Return m_project.DTE
        End Get
    End Property

    Public ReadOnly Property Project As EnvDTE.Project Implements VSLangProj.VSProject.Project
        Get
            Return m_project
        End Get
    End Property

    Public ReadOnly Property WebReferencesFolder As EnvDTE.ProjectItem Implements VSLangProj.VSProject.WebReferencesFolder
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property TemplatePath As String Implements VSLangProj.VSProject.TemplatePath
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property WorkOffline As Boolean Implements VSLangProj.VSProject.WorkOffline
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property [Imports] As VSLangProj.Imports Implements VSLangProj.VSProject.Imports
        Get
            Return m_imports
        End Get
    End Property

    Public ReadOnly Property Events As VSLangProj.VSProjectEvents Implements VSLangProj.VSProject.Events
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class References
    Implements VSLangProj.References

    Private ReadOnly m_parent As VSProject
    Private ReadOnly m_project As Project
    Private ReadOnly m_references As New List(Of Reference)

    Friend Sub New(ByVal parent As VSProject, ByVal project As Project)
        m_parent = parent
        m_project = project
    End Sub

    Friend ReadOnly Property Items As List(Of Reference)
        Get
            Return m_references
        End Get
    End Property

    Public Function Item(ByVal index As Object) As VSLangProj.Reference Implements VSLangProj.References.Item
        If TypeOf index Is String Then
            Dim found As Reference = m_references.Find(Function(r) String.Equals(r.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
            If found Is Nothing Then
                Throw New ArgumentException("There is no reference " & CStr(index) & ".")
            End If
            Return found
        End If
        Return m_references(CInt(index) - 1)
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements VSLangProj.References.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return m_references.GetEnumerator()
    End Function

    Public Function Find(ByVal bstrIdentity As String) As VSLangProj.Reference Implements VSLangProj.References.Find
        Throw New NotImplementedException()
    End Function

    Public Function Add(ByVal bstrPath As String) As VSLangProj.Reference Implements VSLangProj.References.Add
        Throw New NotImplementedException()
    End Function

    Public Function AddActiveX(ByVal bstrTypeLibGuid As String, Optional ByVal lMajorVer As Integer = 0, Optional ByVal lMinorVer As Integer = 0, Optional ByVal lLocaleId As Integer = 0, Optional ByVal bstrWrapperTool As String = "") As VSLangProj.Reference Implements VSLangProj.References.AddActiveX
        Throw New NotImplementedException()
    End Function

    Public Function AddProject(ByVal pProject As EnvDTE.Project) As VSLangProj.Reference Implements VSLangProj.References.AddProject
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements VSLangProj.References.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As Object Implements VSLangProj.References.Parent
        Get
            Return m_parent
        End Get
    End Property

    Public ReadOnly Property ContainingProject As EnvDTE.Project Implements VSLangProj.References.ContainingProject
        Get
            Return m_project
        End Get
    End Property

    Public ReadOnly Property Count As Integer Implements VSLangProj.References.Count
        Get
            Return m_references.Count
        End Get
    End Property

End Class

''' <summary>
''' A reference to an assembly, or to another project of the solution (SourceProject), whose path
''' is the assembly that project's build makes.
''' </summary>
Public Class Reference
    Implements VSLangProj.Reference

    Private ReadOnly m_collection As References
    Private ReadOnly m_name As String
    Private ReadOnly m_path As String
    Private ReadOnly m_projectFile As String

    Friend Sub New(ByVal collection As References, ByVal name As String, ByVal path As String, ByVal projectFile As String)
        m_collection = collection
        m_name = name
        m_path = path
        m_projectFile = projectFile
    End Sub

    Public Sub Remove() Implements VSLangProj.Reference.Remove
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE As EnvDTE.DTE Implements VSLangProj.Reference.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Collection As VSLangProj.References Implements VSLangProj.Reference.Collection
        Get
            Return m_collection
        End Get
    End Property

    Public ReadOnly Property ContainingProject As EnvDTE.Project Implements VSLangProj.Reference.ContainingProject
        Get
            Return m_collection.ContainingProject
        End Get
    End Property

    Public ReadOnly Property Name As String Implements VSLangProj.Reference.Name
        Get
            Return m_name
        End Get
    End Property

    Public ReadOnly Property [Type] As VSLangProj.prjReferenceType Implements VSLangProj.Reference.Type
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Identity As String Implements VSLangProj.Reference.Identity
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Path As String Implements VSLangProj.Reference.Path
        Get
            If m_projectFile Is Nothing Then
                Return m_path
            End If
            Dim source As Project = DirectCast(SourceProject, Project)
            Return If(source Is Nothing, "", source.OutputFile)
        End Get
    End Property

    Public ReadOnly Property Description As String Implements VSLangProj.Reference.Description
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Culture As String Implements VSLangProj.Reference.Culture
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property MajorVersion As Integer Implements VSLangProj.Reference.MajorVersion
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property MinorVersion As Integer Implements VSLangProj.Reference.MinorVersion
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property RevisionNumber As Integer Implements VSLangProj.Reference.RevisionNumber
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property BuildNumber As Integer Implements VSLangProj.Reference.BuildNumber
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property StrongName As Boolean Implements VSLangProj.Reference.StrongName
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property SourceProject As EnvDTE.Project Implements VSLangProj.Reference.SourceProject
        Get
            If m_projectFile Is Nothing Then
                Return Nothing
            End If
            Return DirectCast(m_collection.ContainingProject, Project).ParentSolution.FindProject(m_projectFile)
        End Get
    End Property

    Public Property CopyLocal As Boolean Implements VSLangProj.Reference.CopyLocal
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements VSLangProj.Reference.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object Implements VSLangProj.Reference.ExtenderNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID As String Implements VSLangProj.Reference.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property PublicKeyToken As String Implements VSLangProj.Reference.PublicKeyToken
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Version As String Implements VSLangProj.Reference.Version
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

''' <summary>
''' The namespaces a VB project imports for all its files, 1-based.
''' </summary>
Public Class [Imports]
    Implements VSLangProj.Imports

    Private ReadOnly m_parent As VSProject
    Private ReadOnly m_project As Project
    Private ReadOnly m_imports As List(Of String)

    Friend Sub New(ByVal parent As VSProject, ByVal project As Project, ByVal importNames As List(Of String))
        m_parent = parent
        m_project = project
        m_imports = importNames
    End Sub

    Public Function Item(ByVal lIndex As Integer) As String Implements VSLangProj.Imports.Item
        Return m_imports(lIndex - 1)
    End Function

    Public Sub Add(ByVal bstrImport As String) Implements VSLangProj.Imports.Add
        Throw New NotImplementedException()
    End Sub

    Public Sub Remove(ByVal index As Object) Implements VSLangProj.Imports.Remove
        Throw New NotImplementedException()
    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements VSLangProj.Imports.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return m_imports.GetEnumerator()
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements VSLangProj.Imports.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As Object Implements VSLangProj.Imports.Parent
        Get
            Return m_parent
        End Get
    End Property

    Public ReadOnly Property ContainingProject As EnvDTE.Project Implements VSLangProj.Imports.ContainingProject
        Get
            Return m_project
        End Get
    End Property

    Public ReadOnly Property Count As Integer Implements VSLangProj.Imports.Count
        Get
            Return m_imports.Count
        End Get
    End Property

End Class

''' <summary>
''' The language-project view of a project item (ProjectItem.Object).
''' </summary>
Public Class VSProjectItem
    Implements VSLangProj.VSProjectItem

    Private ReadOnly m_item As ProjectItem

    Friend Sub New(ByVal item As ProjectItem)
        m_item = item
    End Sub

    Public Sub RunCustomTool() Implements VSLangProj.VSProjectItem.RunCustomTool
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE As EnvDTE.DTE Implements VSLangProj.VSProjectItem.DTE
        Get
            Return m_item.DTE
        End Get
    End Property

    Public ReadOnly Property ProjectItem As EnvDTE.ProjectItem Implements VSLangProj.VSProjectItem.ProjectItem
        Get
            Return m_item
        End Get
    End Property

    Public ReadOnly Property ContainingProject As EnvDTE.Project Implements VSLangProj.VSProjectItem.ContainingProject
        Get
            Return m_item.ContainingProject
        End Get
    End Property

End Class
