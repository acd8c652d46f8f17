' Stand-in for Visual Studio: the items of a project as Solution Explorer shows them, its folders
' and files, each with its items under it, and the projects nested in a solution folder. An item
' knows its file; a VB or C# file of a VB or C# project has a code model, and its text is read
' into a document the first time it is wanted. Only the members that the project calls do work;
' every other member throws NotImplementedException.
Imports System.IO

''' <summary>
''' The items of a project, folder or file, 1-based or found by name.
''' </summary>
Public Class ProjectItems
    Implements EnvDTE.ProjectItems

    Private ReadOnly m_parent As Object
    Private ReadOnly m_containingProject As Project
    Private ReadOnly m_items As New List(Of ProjectItem)

    Friend Sub New(ByVal parent As Object, ByVal containingProject As Project)
        m_parent = parent
        m_containingProject = containingProject
    End Sub

    Friend Function AddItem(ByVal name As String, ByVal fullPath As String, ByVal kind As String, ByVal subType As String, Optional ByVal subProject As Project = Nothing) As ProjectItem
        Dim item As New ProjectItem(Me, name, fullPath, kind, subType, subProject)
        m_items.Add(item)
        Return item
    End Function

    ''' <summary>
    ''' Adds a file by its path relative to the project folder, under a folder item for each folder
    ''' of that path. A folder's full path ends with a separator.
    ''' </summary>
    Friend Function AddFile(ByVal relativePath As String, ByVal subType As String) As ProjectItem
        Dim names() As String = relativePath.Split(Path.DirectorySeparatorChar)
        Dim items As ProjectItems = Me
        Dim fullPath As String = Path.GetDirectoryName(m_containingProject.FullName)
        For i As Integer = 0 To names.Length - 2
            Dim folderName As String = names(i)
            fullPath = Path.Combine(fullPath, folderName)
            Dim folder As ProjectItem = items.m_items.Find(Function(item) item.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFolder AndAlso item.Name = folderName)
            If folder Is Nothing Then
                ' Folder items are made only along the paths of files, so an empty folder listed
                ' as a Folder item in the project file never appears, unlike in Visual Studio's
                ' Solution Explorer.
                folder = items.AddItem(folderName, fullPath & Path.DirectorySeparatorChar, EnvDTE.Constants.vsProjectItemKindPhysicalFolder, "")
            End If
            items = DirectCast(folder.ProjectItems, ProjectItems)
        Next
        Dim fileName As String = names(names.Length - 1)
        Return items.AddItem(fileName, Path.Combine(fullPath, fileName), EnvDTE.Constants.vsProjectItemKindPhysicalFile, subType)
    End Function

    ''' <summary>
    ''' The file item with this full path, here or under these items, or Nothing.
    ''' </summary>
    Friend Function FindFile(ByVal fullName As String) As ProjectItem
        For Each item As ProjectItem In m_items
            If item.SubProject Is Nothing Then
                If String.Equals(item.FileNames(1), fullName, StringComparison.OrdinalIgnoreCase) Then
                    Return item
                End If
                Dim found As ProjectItem = DirectCast(item.ProjectItems, ProjectItems).FindFile(fullName)
                If found IsNot Nothing Then
                    Return found
                End If
            End If
        Next
        Return Nothing
    End Function

    Public Function Item(ByVal index As Object) As EnvDTE.ProjectItem Implements EnvDTE.ProjectItems.Item
        If TypeOf index Is String Then
            Dim found As ProjectItem = m_items.Find(Function(p) String.Equals(p.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
            If found Is Nothing Then
                Throw New ArgumentException("There is no item " & CStr(index) & ".")
            End If
            Return found
        End If
        Return m_items(CInt(index) - 1)
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.ProjectItems.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return m_items.GetEnumerator()
    End Function

    Public Function AddFromFile(ByVal FileName As String) As EnvDTE.ProjectItem Implements EnvDTE.ProjectItems.AddFromFile
        Throw New NotImplementedException()
    End Function

    Public Function AddFromTemplate(ByVal FileName As String, ByVal Name As String) As EnvDTE.ProjectItem Implements EnvDTE.ProjectItems.AddFromTemplate
        Throw New NotImplementedException()
    End Function

    Public Function AddFromDirectory(ByVal Directory As String) As EnvDTE.ProjectItem Implements EnvDTE.ProjectItems.AddFromDirectory
        Throw New NotImplementedException()
    End Function

    Public Function AddFolder(ByVal Name As String, Optional ByVal Kind As String = "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}") As EnvDTE.ProjectItem Implements EnvDTE.ProjectItems.AddFolder
        Throw New NotImplementedException()
    End Function

    Public Function AddFromFileCopy(ByVal FilePath As String) As EnvDTE.ProjectItem Implements EnvDTE.ProjectItems.AddFromFileCopy
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property Parent As Object Implements EnvDTE.ProjectItems.Parent
        Get
            Return m_parent
        End Get
    End Property

    Public ReadOnly Property Count As Integer Implements EnvDTE.ProjectItems.Count
        Get
            Return m_items.Count
        End Get
    End Property

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.ProjectItems.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Kind As String Implements EnvDTE.ProjectItems.Kind
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ContainingProject As EnvDTE.Project Implements EnvDTE.ProjectItems.ContainingProject
        Get
            Return m_containingProject
        End Get
    End Property

End Class

''' <summary>
''' A folder, a file, or in a solution folder a nested project (SubProject). FileNames gives the
''' item's full path whatever the index.
''' </summary>
Public Class ProjectItem
    Implements EnvDTE.ProjectItem

    Private ReadOnly m_collection As ProjectItems
    Private ReadOnly m_name As String
    Private ReadOnly m_fullPath As String
    Private ReadOnly m_kind As String
    Private ReadOnly m_subType As String
    Private ReadOnly m_subProject As Project
    Private ReadOnly m_projectItems As ProjectItems
    Private m_document As Document = Nothing
    Private m_fileCodeModel As FileCodeModel = Nothing

    Friend Sub New(ByVal collection As ProjectItems, ByVal name As String, ByVal fullPath As String, ByVal kind As String, ByVal subType As String, ByVal subProject As Project)
        m_collection = collection
        m_name = name
        m_fullPath = fullPath
        m_kind = kind
        m_subType = subType
        m_subProject = subProject
        m_projectItems = New ProjectItems(Me, DirectCast(collection.ContainingProject, Project))
    End Sub

    ''' <summary>
    ''' The file's document, read the first time it is wanted, open or not.
    ''' </summary>
    Friend Function GetDocument() As Document
        If m_document Is Nothing Then
            m_document = New Document(DirectCast(DTE, DTEBase), Me, m_fullPath)
        End If
        Return m_document
    End Function

    ''' <summary>
    ''' Whether the item is a source file in the language of its project.
    ''' </summary>
    Private ReadOnly Property IsSourceFile As Boolean
        Get
            Dim projectKind As String = ContainingProject.Kind
            Dim extension As String = Path.GetExtension(m_name).ToLowerInvariant()
            Return m_kind = EnvDTE.Constants.vsProjectItemKindPhysicalFile AndAlso _
                ((extension = ".vb" AndAlso projectKind = VSLangProj.PrjKind.prjKindVBProject) OrElse _
                 (extension = ".cs" AndAlso projectKind = VSLangProj.PrjKind.prjKindCSharpProject))
        End Get
    End Property

    Public Function SaveAs(ByVal NewFileName As String) As Boolean Implements EnvDTE.ProjectItem.SaveAs
        Throw New NotImplementedException()
    End Function

    Public Function Open(Optional ByVal ViewKind As String = "{00000000-0000-0000-0000-000000000000}") As EnvDTE.Window Implements EnvDTE.ProjectItem.Open
        Throw New NotImplementedException()
    End Function

    Public Sub Remove() Implements EnvDTE.ProjectItem.Remove
        Throw New NotImplementedException()
    End Sub

    Public Sub ExpandView() Implements EnvDTE.ProjectItem.ExpandView
        Throw New NotImplementedException()
    End Sub

    Public Sub Save(Optional ByVal FileName As String = "") Implements EnvDTE.ProjectItem.Save
        Throw New NotImplementedException()
    End Sub

    Public Sub Delete() Implements EnvDTE.ProjectItem.Delete
        Throw New NotImplementedException()
    End Sub

    Public Property IsDirty As Boolean Implements EnvDTE.ProjectItem.IsDirty
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FileNames(ByVal index As Short) As String Implements EnvDTE.ProjectItem.FileNames
        Get
            Return m_fullPath
        End Get
    End Property

    Public ReadOnly Property FileCount As Short Implements EnvDTE.ProjectItem.FileCount
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property Name As String Implements EnvDTE.ProjectItem.Name
        Get
            Return m_name
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Collection As EnvDTE.ProjectItems Implements EnvDTE.ProjectItem.Collection
        Get
            Return m_collection
        End Get
    End Property

    Public ReadOnly Property Properties As EnvDTE.Properties Implements EnvDTE.ProjectItem.Properties
        Get
            ' Only SubType and FullPath are known here. Visual Studio's item Properties also has
            ' members such as FileName and LocalPath, which this stub lacks.
            Return New Properties(Me, New Dictionary(Of String, Object) From {{"SubType", m_subType}, {"FullPath", m_fullPath}})
        End Get
    End Property

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.ProjectItem.DTE
        Get
            Return m_collection.ContainingProject.DTE
        End Get
    End Property

    Public ReadOnly Property Kind As String Implements EnvDTE.ProjectItem.Kind
        Get
            Return m_kind
        End Get
    End Property

    Public ReadOnly Property ProjectItems As EnvDTE.ProjectItems Implements EnvDTE.ProjectItem.ProjectItems
        Get
            Return m_projectItems
        End Get
    End Property

    ''' <summary>
    ''' ViewKind is ignored here, so any open document counts, whereas Visual Studio checks for a
    ''' view of that kind.
    ''' </summary>
    Public ReadOnly Property IsOpen(Optional ByVal ViewKind As String = "{FFFFFFFF-FFFF-FFFF-FFFF-FFFFFFFFFFFF}") As Boolean Implements EnvDTE.ProjectItem.IsOpen
        Get
            Return m_document IsNot Nothing AndAlso m_document.IsOpen
        End Get
    End Property

    Public ReadOnly Property [Object] As Object Implements EnvDTE.ProjectItem.Object
        Get
            Return New VSProjectItem(Me)
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE.ProjectItem.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object Implements EnvDTE.ProjectItem.ExtenderNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID As String Implements EnvDTE.ProjectItem.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property Saved As Boolean Implements EnvDTE.ProjectItem.Saved
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property ConfigurationManager As EnvDTE.ConfigurationManager Implements EnvDTE.ProjectItem.ConfigurationManager
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property FileCodeModel As EnvDTE.FileCodeModel Implements EnvDTE.ProjectItem.FileCodeModel
        Get
            If m_fileCodeModel Is Nothing AndAlso IsSourceFile Then
                m_fileCodeModel = New FileCodeModel(Me)
            End If
            Return m_fileCodeModel
        End Get
    End Property

    Public ReadOnly Property Document As EnvDTE.Document Implements EnvDTE.ProjectItem.Document
        Get
            ' Nothing unless the document is open, as in Visual Studio.
            Return If(IsOpen(), m_document, Nothing)
        End Get
    End Property

    Public ReadOnly Property SubProject As EnvDTE.Project Implements EnvDTE.ProjectItem.SubProject
        Get
            Return m_subProject
        End Get
    End Property

    Public ReadOnly Property ContainingProject As EnvDTE.Project Implements EnvDTE.ProjectItem.ContainingProject
        Get
            Return m_collection.ContainingProject
        End Get
    End Property

End Class
