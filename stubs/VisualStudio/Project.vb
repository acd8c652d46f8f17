' Stand-in for Visual Studio: a project of the solution, read from its project file (.vbproj,
' .csproj): its properties, its files as project items, and its references and imports. A solution
' folder is a project too, whose items are the projects nested in it. Only the members that the
' project calls do work; every other member throws NotImplementedException.
Imports System.IO
Imports System.Xml.Linq

Public Class Project
    Implements EnvDTE.Project

    ' The item types whose files Solution Explorer shows under a project.
    Private Shared ReadOnly FileItemTypes() As String = {"Compile", "None", "Content", "EmbeddedResource"}

    Private ReadOnly m_solution As Solution
    Private ReadOnly m_name As String
    Private ReadOnly m_fullName As String
    Private ReadOnly m_uniqueName As String
    Private ReadOnly m_kind As String
    Private ReadOnly m_properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly m_projectItems As ProjectItems
    Private ReadOnly m_object As VSProject = Nothing
    Private ReadOnly m_outputPath As String = ""
    Private m_compilation As ProjectCompilation = Nothing

    ''' <summary>
    ''' A solution folder. It has no file, and the projects nested in it are its items.
    ''' </summary>
    Friend Sub New(ByVal solution As Solution, ByVal name As String)
        m_solution = solution
        m_name = name
        m_fullName = ""
        m_uniqueName = name
        ' Visual Studio gives a solution folder the kind
        ' EnvDTE80.ProjectKinds.vsProjectKindSolutionFolder, but this stub gives it the Solution
        ' Items kind, so a test for the solution-folder kind finds no solution folder here.
        m_kind = EnvDTE.Constants.vsProjectKindSolutionItems
        m_projectItems = New ProjectItems(Me, Me)
    End Sub

    ''' <summary>
    ''' A project read from its project file. A property keeps the first value that the file's
    ''' property groups give it, so the Debug configuration, which comes first, wins. An SDK-style
    ''' project also holds the source files under its folder that it doesn't list.
    ''' </summary>
    Friend Sub New(ByVal solution As Solution, ByVal name As String, ByVal fullName As String, ByVal uniqueName As String)
        m_solution = solution
        m_name = name
        m_fullName = fullName
        m_uniqueName = uniqueName
        Select Case Path.GetExtension(fullName).ToLowerInvariant()
            Case ".vbproj"
                m_kind = VSLangProj.PrjKind.prjKindVBProject
            Case ".csproj"
                m_kind = VSLangProj.PrjKind.prjKindCSharpProject
            Case Else
                m_kind = EnvDTE.Constants.vsProjectKindUnmodeled
        End Select

        Dim folder As String = Path.GetDirectoryName(fullName)
        Dim root As XElement = XDocument.Load(fullName).Root
        Dim sdkStyle As Boolean = root.Attribute("Sdk") IsNot Nothing
        ' Every PropertyGroup counts here whatever its Condition, and imports and $(...)
        ' references are not evaluated, unlike Visual Studio, whose values come from MSBuild
        ' evaluation for the active configuration.
        For Each element As XElement In Children(root, "PropertyGroup").SelectMany(Function(group) group.Elements())
            If Not m_properties.ContainsKey(element.Name.LocalName) Then
                m_properties.Add(element.Name.LocalName, element.Value)
            End If
        Next
        If Not m_properties.ContainsKey("AssemblyName") Then
            m_properties.Add("AssemblyName", Path.GetFileNameWithoutExtension(fullName))
        End If
        If Not m_properties.ContainsKey("RootNamespace") Then
            m_properties.Add("RootNamespace", Path.GetFileNameWithoutExtension(fullName))
        End If
        Dim isLibrary As Boolean = Not m_properties.ContainsKey("OutputType") OrElse String.Equals(CStr(m_properties("OutputType")), "Library", StringComparison.OrdinalIgnoreCase)
        m_properties("OutputFileName") = CStr(m_properties("AssemblyName")) & If(isLibrary, ".dll", ".exe")
        m_properties("FullPath") = folder & Path.DirectorySeparatorChar
        If m_properties.ContainsKey("OutputPath") Then
            m_outputPath = CStr(m_properties("OutputPath"))
        Else
            m_outputPath = "bin\Debug\" & If(sdkStyle AndAlso m_properties.ContainsKey("TargetFramework"), CStr(m_properties("TargetFramework")) & "\", "")
        End If

        Dim items As List(Of XElement) = Children(root, "ItemGroup").SelectMany(Function(group) group.Elements()).ToList()
        m_projectItems = New ProjectItems(Me, Me)
        Dim defaultCompileItems As Object = Nothing
        m_properties.TryGetValue("EnableDefaultCompileItems", defaultCompileItems)
        If sdkStyle AndAlso Not String.Equals(CStr(defaultCompileItems), "false", StringComparison.OrdinalIgnoreCase) Then
            ' A Remove path is compared here as one exact full path, so a Remove with wildcards
            ' excludes nothing, unlike MSBuild, which expands the pattern.
            Dim removed As List(Of String) = items.Where(Function(item) item.Name.LocalName = "Compile" AndAlso item.Attribute("Remove") IsNot Nothing) _
                .Select(Function(item) Path.GetFullPath(Path.Combine(folder, LocalPath(item.Attribute("Remove").Value)))).ToList()
            For Each file As String In Directory.GetFiles(folder, If(m_kind = VSLangProj.PrjKind.prjKindCSharpProject, "*.cs", "*.vb"), SearchOption.AllDirectories).OrderBy(Function(f) f)
                Dim relativePath As String = file.Substring(folder.Length + 1)
                If Not relativePath.StartsWith("bin" & Path.DirectorySeparatorChar) AndAlso Not relativePath.StartsWith("obj" & Path.DirectorySeparatorChar) AndAlso Not removed.Contains(file) Then
                    m_projectItems.AddFile(relativePath, "")
                End If
            Next
        End If

        ' A listed file that depends on another (DependentUpon) is shown under that file.
        Dim listed As List(Of XElement) = items.Where(Function(item) FileItemTypes.Contains(item.Name.LocalName) AndAlso item.Attribute("Include") IsNot Nothing).ToList()
        Dim files As New Dictionary(Of String, ProjectItem)(StringComparer.OrdinalIgnoreCase)
        For Each item As XElement In listed.Where(Function(i) Metadata(i, "DependentUpon") = "")
            ' An Include with wildcards becomes one item named by the pattern itself in this stub,
            ' whereas Visual Studio lists each matching file.
            For Each relativePath As String In Includes(item)
                files(Path.Combine(folder, relativePath)) = m_projectItems.AddFile(relativePath, Metadata(item, "SubType"))
            Next
        Next
        For Each item As XElement In listed.Where(Function(i) Metadata(i, "DependentUpon") <> "")
            ' Only the first path of a multi-path Include is kept for a dependent item. MSBuild
            ' adds an item for each path.
            Dim relativePath As String = Includes(item)(0)
            Dim fileName As String = Path.Combine(folder, relativePath)
            Dim parent As ProjectItem = Nothing
            If files.TryGetValue(Path.Combine(Path.GetDirectoryName(fileName), LocalPath(Metadata(item, "DependentUpon"))), parent) Then
                DirectCast(parent.ProjectItems, ProjectItems).AddItem(Path.GetFileName(fileName), fileName, EnvDTE.Constants.vsProjectItemKindPhysicalFile, Metadata(item, "SubType"))
            Else
                m_projectItems.AddFile(relativePath, Metadata(item, "SubType"))
            End If
        Next

        m_object = New VSProject(Me, items, folder)
    End Sub

    Friend ReadOnly Property ParentSolution As Solution
        Get
            Return m_solution
        End Get
    End Property

    ''' <summary>
    ''' The assembly that the project's build makes (Debug configuration).
    ''' </summary>
    Friend ReadOnly Property OutputFile As String
        Get
            Return Path.Combine(Path.GetDirectoryName(m_fullName), LocalPath(m_outputPath), CStr(m_properties("OutputFileName")))
        End Get
    End Property

    ''' <summary>
    ''' The compilation of the project's source files, on which their code models stand.
    ''' </summary>
    Friend ReadOnly Property CodeCompilation As ProjectCompilation
        Get
            If m_compilation Is Nothing Then
                m_compilation = New ProjectCompilation(Me)
            End If
            Return m_compilation
        End Get
    End Property

    Friend Sub AddSubProject(ByVal project As Project)
        m_projectItems.AddItem(project.Name, project.FullName, EnvDTE.Constants.vsProjectItemKindSolutionItems, "", project)
    End Sub

    Public Sub SaveAs(ByVal NewFileName As String) Implements EnvDTE.Project.SaveAs
        Throw New NotImplementedException()
    End Sub

    Public Sub Save(Optional ByVal FileName As String = "") Implements EnvDTE.Project.Save
        Throw New NotImplementedException()
    End Sub

    Public Sub Delete() Implements EnvDTE.Project.Delete
        Throw New NotImplementedException()
    End Sub

    Public Property Name As String Implements EnvDTE.Project.Name
        Get
            Return m_name
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FileName As String Implements EnvDTE.Project.FileName
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property IsDirty As Boolean Implements EnvDTE.Project.IsDirty
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Collection As EnvDTE.Projects Implements EnvDTE.Project.Collection
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.Project.DTE
        Get
            Return m_solution.DTE
        End Get
    End Property

    Public ReadOnly Property Kind As String Implements EnvDTE.Project.Kind
        Get
            Return m_kind
        End Get
    End Property

    Public ReadOnly Property ProjectItems As EnvDTE.ProjectItems Implements EnvDTE.Project.ProjectItems
        Get
            Return m_projectItems
        End Get
    End Property

    Public ReadOnly Property Properties As EnvDTE.Properties Implements EnvDTE.Project.Properties
        Get
            ' Only the project file's own properties and the few set in the constructor are here,
            ' whereas Visual Studio's project Properties has its own larger fixed set. A name that
            ' the file doesn't give is missing.
            Return New Properties(Me, m_properties)
        End Get
    End Property

    Public ReadOnly Property UniqueName As String Implements EnvDTE.Project.UniqueName
        Get
            Return m_uniqueName
        End Get
    End Property

    ''' <summary>
    ''' A solution folder's Object is Nothing in this stub, whereas in Visual Studio it is an
    ''' EnvDTE80.SolutionFolder.
    ''' </summary>
    Public ReadOnly Property [Object] As Object Implements EnvDTE.Project.Object
        Get
            Return m_object
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE.Project.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object Implements EnvDTE.Project.ExtenderNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID As String Implements EnvDTE.Project.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property FullName As String Implements EnvDTE.Project.FullName
        Get
            Return m_fullName
        End Get
    End Property

    Public Property Saved As Boolean Implements EnvDTE.Project.Saved
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property ConfigurationManager As EnvDTE.ConfigurationManager Implements EnvDTE.Project.ConfigurationManager
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Globals As EnvDTE.Globals Implements EnvDTE.Project.Globals
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ParentProjectItem As EnvDTE.ProjectItem Implements EnvDTE.Project.ParentProjectItem
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property CodeModel As EnvDTE.CodeModel Implements EnvDTE.Project.CodeModel
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class
''' <summary>
''' Reading project files: paths written with backslashes, and item metadata.
''' </summary>
Friend Module ProjectFile

    Friend Function LocalPath(ByVal value As String) As String
        Return value.Replace("\"c, Path.DirectorySeparatorChar)
    End Function

    ''' <summary>
    ''' What an item includes: one or more names or paths, separated by semicolons.
    ''' </summary>
    Friend Function Includes(ByVal item As XElement) As String()
        Return LocalPath(item.Attribute("Include").Value).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Friend Function Children(ByVal parent As XElement, ByVal localName As String) As IEnumerable(Of XElement)
        Return parent.Elements().Where(Function(element) element.Name.LocalName = localName)
    End Function

    ''' <summary>
    ''' An item's metadata, written as a child element or as an attribute, or "" if it has none.
    ''' </summary>
    Friend Function Metadata(ByVal item As XElement, ByVal name As String) As String
        Dim element As XElement = Children(item, name).FirstOrDefault()
        If element IsNot Nothing Then
            Return element.Value
        End If
        Dim attribute As XAttribute = item.Attribute(name)
        Return If(attribute Is Nothing, "", attribute.Value)
    End Function

End Module
