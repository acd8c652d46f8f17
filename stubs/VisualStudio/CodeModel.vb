' Stand-in for Visual Studio: the code model of the VB and C# files of a project (FileCodeModel,
' CodeElements, CodeTypeRef), built with Roslyn from the files' current text in a compilation of
' the project, whose framework types come from the reference assemblies of the runtime (Mono's
' 4.8-api folder where there is one). A code element follows the text of its document: after an
' edit it is found again, at the same place among its siblings, in the file's new syntax tree.
' Only the members that the project calls do work; every other member throws
' NotImplementedException.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.CodeAnalysis
Imports VB = Microsoft.CodeAnalysis.VisualBasic
Imports CS = Microsoft.CodeAnalysis.CSharp

''' <summary>
''' The compilation of a VB or C# project's source files, as their documents read now: a file
''' whose text changed is parsed again, and the compilation takes its new syntax tree.
''' </summary>
Friend Class ProjectCompilation

    ' The assemblies that every project of the .NET Framework references, and the namespaces that
    ' a VB project imports when its project file names none (as the SDK does).
    Private Shared ReadOnly FrameworkAssemblies() As String = {"mscorlib", "System", "System.Core", "System.Data", "System.Drawing", "System.Windows.Forms", "System.Xml", "System.Xml.Linq"}
    Private Shared ReadOnly DefaultVbImports() As String = {"Microsoft.VisualBasic", "System", "System.Collections", "System.Collections.Generic", "System.Data", "System.Diagnostics", "System.Linq", "System.Xml.Linq", "System.Threading.Tasks"}

    Private ReadOnly m_project As Project
    Private ReadOnly m_isVisualBasic As Boolean
    Private ReadOnly m_trees As New Dictionary(Of ProjectItem, SyntaxTree)
    Private ReadOnly m_versions As New Dictionary(Of ProjectItem, Integer)
    Private ReadOnly m_models As New Dictionary(Of SyntaxTree, SemanticModel)
    Private m_compilation As Compilation = Nothing
    Private m_creating As Boolean = False

    Friend Sub New(ByVal project As Project)
        m_project = project
        m_isVisualBasic = (project.Kind = VSLangProj.PrjKind.prjKindVBProject)
    End Sub

    Friend ReadOnly Property IsVisualBasic As Boolean
        Get
            Return m_isVisualBasic
        End Get
    End Property

    Friend Function GetCompilation() As Compilation
        If m_compilation Is Nothing Then
            ' A project whose references lead back to itself gets no compilation of itself from them.
            If m_creating Then
                Return Nothing
            End If
            m_creating = True
            Try
                For Each item As ProjectItem In SourceItems(m_project.ProjectItems)
                    m_trees(item) = Parse(item)
                Next
                If m_isVisualBasic Then
                    Dim names As List(Of String) = DirectCast(m_project.Object, VSProject).Imports.Cast(Of String)().ToList()
                    Dim options As New VB.VisualBasicCompilationOptions(OutputKind.DynamicallyLinkedLibrary, rootNamespace:=CStr(m_project.Properties.Item("RootNamespace").Value), _
                        globalImports:=VB.GlobalImport.Parse(If(names.Count = 0, DefaultVbImports, names.ToArray())))
                    m_compilation = VB.VisualBasicCompilation.Create(m_project.Name, m_trees.Values, References(), options)
                Else
                    m_compilation = CS.CSharpCompilation.Create(m_project.Name, m_trees.Values, References(), New CS.CSharpCompilationOptions(OutputKind.DynamicallyLinkedLibrary))
                End If
            Finally
                m_creating = False
            End Try
        Else
            For Each item As ProjectItem In m_trees.Keys.ToList()
                If item.GetDocument().TextDocument.Buffer.Version <> m_versions(item) Then
                    Dim tree As SyntaxTree = Parse(item)
                    m_compilation = m_compilation.ReplaceSyntaxTree(m_trees(item), tree)
                    m_trees(item) = tree
                    m_models.Clear()
                End If
            Next
        End If
        Return m_compilation
    End Function

    Private Function Parse(ByVal item As ProjectItem) As SyntaxTree
        Dim buffer As TextBuffer = item.GetDocument().TextDocument.Buffer
        m_versions(item) = buffer.Version
        If m_isVisualBasic Then
            Return VB.VisualBasicSyntaxTree.ParseText(buffer.Text, path:=item.FileNames(1))
        End If
        Return CS.CSharpSyntaxTree.ParseText(buffer.Text, path:=item.FileNames(1))
    End Function

    ''' <summary>
    ''' The project's source files: those of its items, and of the items under them, that have a
    ''' code model.
    ''' </summary>
    Private Shared Function SourceItems(ByVal items As EnvDTE.ProjectItems) As List(Of ProjectItem)
        Dim result As New List(Of ProjectItem)
        For Each item As ProjectItem In items
            If item.FileCodeModel IsNot Nothing Then
                result.Add(item)
            End If
            result.AddRange(SourceItems(item.ProjectItems))
        Next
        Return result
    End Function

    ''' <summary>
    ''' The framework's assemblies, and the project's references: a framework assembly by its
    ''' name, another assembly by its path, a project of the solution by its compilation (as
    ''' built in memory when it is of the other language).
    ''' </summary>
    Private Function References() As List(Of MetadataReference)
        Dim runtimeFolder As String = RuntimeEnvironment.GetRuntimeDirectory()
        Dim referenceFolder As String = Path.Combine(Path.GetDirectoryName(runtimeFolder.TrimEnd(Path.DirectorySeparatorChar)), "4.8-api")
        Dim frameworkFolder As String = If(Directory.Exists(referenceFolder), referenceFolder, runtimeFolder)
        Dim files As New List(Of String)
        Dim result As New List(Of MetadataReference)
        For Each name As String In FrameworkAssemblies.Concat(If(m_isVisualBasic, {"Microsoft.VisualBasic"}, New String() {}))
            files.Add(Path.Combine(frameworkFolder, name & ".dll"))
        Next
        For Each reference As Reference In DirectCast(m_project.Object, VSProject).References
            Dim source As Project = DirectCast(reference.SourceProject, Project)
            If source IsNot Nothing Then
                Dim compilation As Compilation = source.CodeCompilation.GetCompilation()
                If compilation Is Nothing Then
                    Continue For
                ElseIf compilation.Language = If(m_isVisualBasic, LanguageNames.VisualBasic, LanguageNames.CSharp) Then
                    result.Add(compilation.ToMetadataReference())
                Else
                    Using image As New MemoryStream()
                        If compilation.Emit(image).Success Then
                            result.Add(MetadataReference.CreateFromImage(image.ToArray()))
                        End If
                    End Using
                End If
            ElseIf File.Exists(Path.Combine(frameworkFolder, reference.Name & ".dll")) Then
                files.Add(Path.Combine(frameworkFolder, reference.Name & ".dll"))
            ElseIf reference.Path <> "" AndAlso File.Exists(reference.Path) Then
                files.Add(reference.Path)
            End If
        Next
        For Each file As String In files.Distinct(StringComparer.OrdinalIgnoreCase)
            If IO.File.Exists(file) Then
                result.Add(MetadataReference.CreateFromFile(file))
            End If
        Next
        Return result
    End Function

    Friend Function GetTree(ByVal item As ProjectItem) As SyntaxTree
        GetCompilation()
        Return m_trees(item)
    End Function

    Friend Function GetModel(ByVal item As ProjectItem) As SemanticModel
        Dim tree As SyntaxTree = GetTree(item)
        Dim model As SemanticModel = Nothing
        If Not m_models.TryGetValue(tree, model) Then
            model = m_compilation.GetSemanticModel(tree)
            m_models.Add(tree, model)
        End If
        Return model
    End Function

    ''' <summary>
    ''' The project item whose file a syntax tree is, or Nothing if it isn't this project's.
    ''' </summary>
    Friend Function ItemOf(ByVal tree As SyntaxTree) As ProjectItem
        Return m_trees.Where(Function(pair) pair.Value Is tree).Select(Function(pair) pair.Key).FirstOrDefault()
    End Function

End Class

''' <summary>
''' The code model of one VB or C# file of a project.
''' </summary>
Public Class FileCodeModel
    Implements EnvDTE80.FileCodeModel2

    Private ReadOnly m_item As ProjectItem
    Private ReadOnly m_isVisualBasic As Boolean

    Friend Sub New(ByVal item As ProjectItem)
        m_item = item
        m_isVisualBasic = (item.ContainingProject.Kind = VSLangProj.PrjKind.prjKindVBProject)
    End Sub

    Friend ReadOnly Property ProjectItem As ProjectItem
        Get
            Return m_item
        End Get
    End Property

    Friend ReadOnly Property IsVisualBasic As Boolean
        Get
            Return m_isVisualBasic
        End Get
    End Property

    ''' <summary>
    ''' The document whose text the model stands on.
    ''' </summary>
    Friend ReadOnly Property TextDocument As TextDocument
        Get
            Return m_item.GetDocument().TextDocument
        End Get
    End Property

    ''' <summary>
    ''' Changes with every edit of the file's text.
    ''' </summary>
    Friend ReadOnly Property Version As Integer
        Get
            Return TextDocument.Buffer.Version
        End Get
    End Property

    Private ReadOnly Property Compilation As ProjectCompilation
        Get
            Return DirectCast(m_item.ContainingProject, Project).CodeCompilation
        End Get
    End Property

    Friend ReadOnly Property Root As SyntaxNode
        Get
            Return Compilation.GetTree(m_item).GetRoot()
        End Get
    End Property

    Friend ReadOnly Property Model As SemanticModel
        Get
            Return Compilation.GetModel(m_item)
        End Get
    End Property

    Public Function CodeElementFromPoint(ByVal Point As EnvDTE.TextPoint, ByVal Scope As EnvDTE.vsCMElement) As EnvDTE.CodeElement Implements EnvDTE80.FileCodeModel2.CodeElementFromPoint, EnvDTE.FileCodeModel.CodeElementFromPoint
        ' The innermost element of that kind whose lines hold the point.
        Dim offset As Integer = Point.AbsoluteCharOffset - 1
        Dim node As SyntaxNode = Root.FindToken(Math.Min(Math.Max(offset, 0), Root.FullSpan.End)).Parent
        While node IsNot Nothing
            If SyntaxModel.KindOf(node) = Scope AndAlso Root.SyntaxTree.GetText().Lines.GetLineFromPosition(SyntaxModel.StartWithAttributesOffset(node)).Start <= offset AndAlso offset <= SyntaxModel.EndOffset(node) Then
                Dim element As CodeElementBase = ElementFor(node)
                If element IsNot Nothing AndAlso element.ElementKind = Scope Then
                    Return element
                End If
            End If
            node = node.Parent
        End While
        Return Nothing
    End Function

    Public Function AddNamespace(ByVal Name As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeNamespace Implements EnvDTE80.FileCodeModel2.AddNamespace, EnvDTE.FileCodeModel.AddNamespace
        Throw New NotImplementedException()
    End Function

    Public Function AddClass(ByVal Name As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal ImplementedInterfaces As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeClass Implements EnvDTE80.FileCodeModel2.AddClass, EnvDTE.FileCodeModel.AddClass
        Throw New NotImplementedException()
    End Function

    Public Function AddInterface(ByVal Name As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeInterface Implements EnvDTE80.FileCodeModel2.AddInterface, EnvDTE.FileCodeModel.AddInterface
        Throw New NotImplementedException()
    End Function

    Public Function AddFunction(ByVal Name As String, ByVal Kind As EnvDTE.vsCMFunction, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeFunction Implements EnvDTE80.FileCodeModel2.AddFunction, EnvDTE.FileCodeModel.AddFunction
        Throw New NotImplementedException()
    End Function

    Public Function AddVariable(ByVal Name As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeVariable Implements EnvDTE80.FileCodeModel2.AddVariable, EnvDTE.FileCodeModel.AddVariable
        Throw New NotImplementedException()
    End Function

    Public Function AddAttribute(ByVal Name As String, ByVal Value As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeAttribute Implements EnvDTE80.FileCodeModel2.AddAttribute, EnvDTE.FileCodeModel.AddAttribute
        Throw New NotImplementedException()
    End Function

    Public Function AddStruct(ByVal Name As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal ImplementedInterfaces As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeStruct Implements EnvDTE80.FileCodeModel2.AddStruct, EnvDTE.FileCodeModel.AddStruct
        Throw New NotImplementedException()
    End Function

    Public Function AddEnum(ByVal Name As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeEnum Implements EnvDTE80.FileCodeModel2.AddEnum, EnvDTE.FileCodeModel.AddEnum
        Throw New NotImplementedException()
    End Function

    Public Function AddDelegate(ByVal Name As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeDelegate Implements EnvDTE80.FileCodeModel2.AddDelegate, EnvDTE.FileCodeModel.AddDelegate
        Throw New NotImplementedException()
    End Function

    Public Sub Remove(ByVal Element As Object) Implements EnvDTE80.FileCodeModel2.Remove, EnvDTE.FileCodeModel.Remove
        Throw New NotImplementedException()
    End Sub

    Public Sub Synchronize() Implements EnvDTE80.FileCodeModel2.Synchronize
        Throw New NotImplementedException()
    End Sub

    Public Function AddImport(ByVal Name As String, Optional ByVal Position As Object = Nothing, Optional ByVal [Alias] As String = "") As EnvDTE80.CodeImport Implements EnvDTE80.FileCodeModel2.AddImport
        Throw New NotImplementedException()
    End Function

    Public Sub BeginBatch() Implements EnvDTE80.FileCodeModel2.BeginBatch
        Throw New NotImplementedException()
    End Sub

    Public Sub EndBatch() Implements EnvDTE80.FileCodeModel2.EndBatch
        Throw New NotImplementedException()
    End Sub

    Public Function ElementFromID(ByVal ID As String) As EnvDTE.CodeElement Implements EnvDTE80.FileCodeModel2.ElementFromID
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE80.FileCodeModel2.DTE, EnvDTE.FileCodeModel.DTE
        Get
            Return m_item.DTE
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.ProjectItem Implements EnvDTE80.FileCodeModel2.Parent, EnvDTE.FileCodeModel.Parent
        Get
            Return m_item
        End Get
    End Property

    Public ReadOnly Property Language As String Implements EnvDTE80.FileCodeModel2.Language, EnvDTE.FileCodeModel.Language
        Get
            Return If(m_isVisualBasic, EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB, EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp)
        End Get
    End Property

    Public ReadOnly Property CodeElements As EnvDTE.CodeElements Implements EnvDTE80.FileCodeModel2.CodeElements, EnvDTE.FileCodeModel.CodeElements
        Get
            Return Elements(Nothing, ElementList.Members)
        End Get
    End Property

    Public ReadOnly Property ParseStatus As EnvDTE80.vsCMParseStatus Implements EnvDTE80.FileCodeModel2.ParseStatus
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsBatchOpen As Boolean Implements EnvDTE80.FileCodeModel2.IsBatchOpen
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    ''' <summary>
    ''' The elements of one list of an element's children, or of the file's own elements.
    ''' </summary>
    Friend Function Elements(ByVal owner As CodeElementBase, ByVal list As ElementList) As CodeElements
        Dim nodes As List(Of SyntaxNode) = SyntaxModel.ElementNodes(If(owner Is Nothing, Root, owner.Node), list)
        Dim result As New List(Of CodeElementBase)
        For index As Integer = 0 To nodes.Count - 1
            result.Add(CodeElementFactory.Create(Me, owner, list, index, nodes(index)))
        Next
        Return New CodeElements(If(owner, CObj(Me)), DTE, result)
    End Function

    ''' <summary>
    ''' The element that a node of the file's syntax tree is, or that it lies in: the node that
    ''' stands in a list of children, with the elements that it lies in as its parents. A field
    ''' declaration stands for its first variable.
    ''' </summary>
    Friend Function ElementFor(ByVal node As SyntaxNode) As CodeElementBase
        node = SyntaxModel.VariableOf(node)
        Dim kind As EnvDTE.vsCMElement = SyntaxModel.KindOf(node)
        If kind = EnvDTE.vsCMElement.vsCMElementParameter OrElse (kind = EnvDTE.vsCMElement.vsCMElementAttribute AndAlso SyntaxModel.OwnerOf(node) IsNot Nothing) Then
            Dim owner As CodeElementBase = ElementFor(SyntaxModel.OwnerOf(node))
            Dim list As ElementList = If(kind = EnvDTE.vsCMElement.vsCMElementParameter, ElementList.Parameters, ElementList.Attributes)
            Dim index As Integer = SyntaxModel.ElementNodes(owner.Node, list).FindIndex(Function(child) child.Span = node.Span)
            Return CodeElementFactory.Create(Me, owner, list, index, node)
        End If
        While node IsNot Nothing
            Dim container As SyntaxNode = node.Parent
            While container IsNot Nothing AndAlso Not SyntaxModel.IsContainer(container)
                container = container.Parent
            End While
            If container Is Nothing Then
                Return Nothing
            End If
            Dim current As SyntaxNode = node
            Dim index As Integer = SyntaxModel.ElementNodes(container, ElementList.Members).FindIndex(Function(child) child.Span = current.Span AndAlso child.RawKind = current.RawKind)
            If index >= 0 Then
                Dim parent As CodeElementBase = If(container.Parent Is Nothing, Nothing, ElementFor(container))
                Return CodeElementFactory.Create(Me, parent, ElementList.Members, index, node)
            End If
            node = node.Parent
        End While
        Return Nothing
    End Function

    ''' <summary>
    ''' The element of a symbol declared in this project's source, or Nothing.
    ''' </summary>
    Friend Function ElementForSymbol(ByVal symbol As ISymbol) As CodeElementBase
        For Each reference As SyntaxReference In symbol.DeclaringSyntaxReferences
            Dim item As ProjectItem = Compilation.ItemOf(reference.SyntaxTree)
            If item IsNot Nothing Then
                Return DirectCast(item.FileCodeModel, FileCodeModel).ElementFor(reference.GetSyntax())
            End If
        Next
        Return Nothing
    End Function

End Class

''' <summary>
''' Code elements, 1-based or found by name.
''' </summary>
Public Class CodeElements
    Implements EnvDTE.CodeElements

    Private ReadOnly m_parent As Object
    Private ReadOnly m_dte As EnvDTE.DTE
    Private ReadOnly m_elements As List(Of CodeElementBase)

    Friend Sub New(ByVal parent As Object, ByVal dte As EnvDTE.DTE, ByVal elements As List(Of CodeElementBase))
        m_parent = parent
        m_dte = dte
        m_elements = elements
        For Each element As CodeElementBase In elements
            element.OwnerCollection = Me
        Next
    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.CodeElements.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return m_elements.GetEnumerator()
    End Function

    Public Function Item(ByVal index As Object) As EnvDTE.CodeElement Implements EnvDTE.CodeElements.Item
        If TypeOf index Is String Then
            Dim found As CodeElementBase = m_elements.Find(Function(e) e.ElementName = CStr(index))
            If found Is Nothing Then
                Throw New ArgumentException("There is no element " & CStr(index) & ".")
            End If
            Return CType(found, EnvDTE.CodeElement)
        End If
        Return CType(m_elements(CInt(index) - 1), EnvDTE.CodeElement)
    End Function

    Public Sub Reserved1(ByVal Element As Object) Implements EnvDTE.CodeElements.Reserved1
        Throw New NotImplementedException()
    End Sub

    Public Function CreateUniqueID(ByVal Prefix As String, ByRef NewName As String) As Boolean Implements EnvDTE.CodeElements.CreateUniqueID
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.CodeElements.DTE
        Get
            Return m_dte
        End Get
    End Property

    Public ReadOnly Property Parent As Object Implements EnvDTE.CodeElements.Parent
        Get
            Return m_parent
        End Get
    End Property

    Public ReadOnly Property Count As Integer Implements EnvDTE.CodeElements.Count
        Get
            Return m_elements.Count
        End Get
    End Property

End Class

''' <summary>
''' The type of a function, property, variable, event, parameter or delegate.
''' </summary>
Public Class CodeTypeRef
    Implements EnvDTE80.CodeTypeRef2

    Private ReadOnly m_parent As CodeElementBase
    Private ReadOnly m_type As ITypeSymbol

    Friend Sub New(ByVal parent As CodeElementBase, ByVal type As ITypeSymbol)
        m_parent = parent
        m_type = type
    End Sub

    Public Function CreateArrayType(Optional ByVal Rank As Integer = 1) As EnvDTE.CodeTypeRef Implements EnvDTE80.CodeTypeRef2.CreateArrayType, EnvDTE.CodeTypeRef.CreateArrayType
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE80.CodeTypeRef2.DTE, EnvDTE.CodeTypeRef.DTE
        Get
            Return m_parent.ElementDTE
        End Get
    End Property

    Public ReadOnly Property Parent As Object Implements EnvDTE80.CodeTypeRef2.Parent, EnvDTE.CodeTypeRef.Parent
        Get
            Return m_parent
        End Get
    End Property

    Public ReadOnly Property TypeKind As EnvDTE.vsCMTypeRef Implements EnvDTE80.CodeTypeRef2.TypeKind, EnvDTE.CodeTypeRef.TypeKind
        Get
            Select Case True
                Case TypeOf m_type Is IArrayTypeSymbol
                    Return EnvDTE.vsCMTypeRef.vsCMTypeRefArray
                Case TypeOf m_type Is IPointerTypeSymbol
                    Return EnvDTE.vsCMTypeRef.vsCMTypeRefPointer
            End Select
            Select Case m_type.SpecialType
                Case SpecialType.System_Void
                    Return EnvDTE.vsCMTypeRef.vsCMTypeRefVoid
                Case SpecialType.System_String
                    Return EnvDTE.vsCMTypeRef.vsCMTypeRefString
                Case SpecialType.System_Object
                    Return EnvDTE.vsCMTypeRef.vsCMTypeRefObject
                Case SpecialType.System_Byte, SpecialType.System_SByte
                    Return EnvDTE.vsCMTypeRef.vsCMTypeRefByte
                Case SpecialType.System_Char
                    Return EnvDTE.vsCMTypeRef.vsCMTypeRefChar
                Case SpecialType.System_Int16, SpecialType.System_UInt16
                    Return EnvDTE.vsCMTypeRef.vsCMTypeRefShort
                Case SpecialType.System_Int32, SpecialType.System_UInt32
                    Return EnvDTE.vsCMTypeRef.vsCMTypeRefInt
                Case SpecialType.System_Int64, SpecialType.System_UInt64
                    Return EnvDTE.vsCMTypeRef.vsCMTypeRefLong
                Case SpecialType.System_Single
                    Return EnvDTE.vsCMTypeRef.vsCMTypeRefFloat
                Case SpecialType.System_Double
                    Return EnvDTE.vsCMTypeRef.vsCMTypeRefDouble
                Case SpecialType.System_Decimal
                    Return EnvDTE.vsCMTypeRef.vsCMTypeRefDecimal
                Case SpecialType.System_Boolean
                    Return EnvDTE.vsCMTypeRef.vsCMTypeRefBool
            End Select
            If TypeOf m_type Is INamedTypeSymbol AndAlso m_type.TypeKind <> Microsoft.CodeAnalysis.TypeKind.Error Then
                Return EnvDTE.vsCMTypeRef.vsCMTypeRefCodeType
            End If
            Return EnvDTE.vsCMTypeRef.vsCMTypeRefOther
        End Get
    End Property

    Public Property CodeType As EnvDTE.CodeType Implements EnvDTE80.CodeTypeRef2.CodeType, EnvDTE.CodeTypeRef.CodeType
        Get
            ' Only a type of the kind CodeType has its code element: a class, structure, interface,
            ' enumeration or delegate, in the project's source or outside it.
            If TypeKind <> EnvDTE.vsCMTypeRef.vsCMTypeRefCodeType Then
                Return Nothing
            End If
            ' Only a type declared in this project's own source files gets an element here. A
            ' framework type, or a type from a referenced assembly or another project, gives
            ' Nothing in this stub. Visual Studio instead returns an external code element for
            ' such a type.
            Return CType(m_parent.ElementForSymbol(m_type.OriginalDefinition), EnvDTE.CodeType)
        End Get
        Set(value As EnvDTE.CodeType)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property ElementType As EnvDTE.CodeTypeRef Implements EnvDTE80.CodeTypeRef2.ElementType, EnvDTE.CodeTypeRef.ElementType
        Get
            If TypeOf m_type Is IArrayTypeSymbol Then
                Return New CodeTypeRef(m_parent, DirectCast(m_type, IArrayTypeSymbol).ElementType)
            End If
            Return Nothing
        End Get
        Set(value As EnvDTE.CodeTypeRef)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property AsString As String Implements EnvDTE80.CodeTypeRef2.AsString, EnvDTE.CodeTypeRef.AsString
        Get
            Return m_type.ToDisplayString(SymbolDisplayFormat.MinimallyQualifiedFormat)
        End Get
    End Property

    Public ReadOnly Property AsFullName As String Implements EnvDTE80.CodeTypeRef2.AsFullName, EnvDTE.CodeTypeRef.AsFullName
        Get
            Return m_type.ToDisplayString(CodeElementBase.FullNameFormat)
        End Get
    End Property

    Public Property Rank As Integer Implements EnvDTE80.CodeTypeRef2.Rank, EnvDTE.CodeTypeRef.Rank
        Get
            If TypeOf m_type Is IArrayTypeSymbol Then
                Return DirectCast(m_type, IArrayTypeSymbol).Rank
            End If
            Return 0
        End Get
        Set(value As Integer)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property IsGeneric As Boolean Implements EnvDTE80.CodeTypeRef2.IsGeneric
        Get
            Return TypeOf m_type Is INamedTypeSymbol AndAlso DirectCast(m_type, INamedTypeSymbol).IsGenericType
        End Get
    End Property

End Class

''' <summary>
''' The lists of children that a code element has.
''' </summary>
Friend Enum ElementList
    Members
    Attributes
    Parameters
    Getter
    Setter
End Enum

''' <summary>
''' What the code model reads from the syntax of VB and C# files: which nodes are code elements, of
''' which kind, in which lists, and where they start and end.
''' </summary>
Friend Module SyntaxModel

    ''' <summary>
    ''' The nodes of one list of an element's children, in the order of the source.
    ''' </summary>
    Friend Function ElementNodes(ByVal node As SyntaxNode, ByVal list As ElementList) As List(Of SyntaxNode)
        Dim result As New List(Of SyntaxNode)
        If node Is Nothing Then
            Return result
        End If
        Select Case list
            Case ElementList.Members
                AddMembers(node, result)
            Case ElementList.Attributes
                For Each attributeList As SyntaxNode In AttributeLists(node)
                    result.AddRange(attributeList.ChildNodes().Where(Function(child) TypeOf child Is VB.Syntax.AttributeSyntax OrElse TypeOf child Is CS.Syntax.AttributeSyntax))
                Next
            Case ElementList.Parameters
                Dim parameters As SyntaxNode = ParameterList(node)
                If parameters IsNot Nothing Then
                    result.AddRange(parameters.ChildNodes().Where(Function(child) TypeOf child Is VB.Syntax.ParameterSyntax OrElse TypeOf child Is CS.Syntax.ParameterSyntax))
                End If
            Case ElementList.Getter, ElementList.Setter
                Dim getter As Boolean = (list = ElementList.Getter)
                If TypeOf node Is VB.Syntax.PropertyBlockSyntax Then
                    Dim kind As VB.SyntaxKind = If(getter, VB.SyntaxKind.GetAccessorBlock, VB.SyntaxKind.SetAccessorBlock)
                    result.AddRange(DirectCast(node, VB.Syntax.PropertyBlockSyntax).Accessors.Where(Function(a) a.RawKind = kind).Take(1))
                ElseIf TypeOf node Is CS.Syntax.BasePropertyDeclarationSyntax AndAlso DirectCast(node, CS.Syntax.BasePropertyDeclarationSyntax).AccessorList IsNot Nothing Then
                    Dim kinds() As CS.SyntaxKind = If(getter, {CS.SyntaxKind.GetAccessorDeclaration}, {CS.SyntaxKind.SetAccessorDeclaration, CS.SyntaxKind.InitAccessorDeclaration})
                    result.AddRange(DirectCast(node, CS.Syntax.BasePropertyDeclarationSyntax).AccessorList.Accessors.Where(Function(a) kinds.Contains(CType(a.RawKind, CS.SyntaxKind))).Take(1))
                End If
        End Select
        Return result
    End Function

    ''' <summary>
    ''' The members of a file, namespace or type: its imports, its attributes when it is a file,
    ''' and its declarations, a field declaration giving each of its variables.
    ''' </summary>
    Private Sub AddMembers(ByVal node As SyntaxNode, ByVal result As List(Of SyntaxNode))
        If TypeOf node Is VB.Syntax.CompilationUnitSyntax Then
            Dim unit As VB.Syntax.CompilationUnitSyntax = DirectCast(node, VB.Syntax.CompilationUnitSyntax)
            result.AddRange(unit.Imports.SelectMany(Function(statement) statement.ImportsClauses).OfType(Of VB.Syntax.SimpleImportsClauseSyntax)())
            result.AddRange(unit.Attributes.SelectMany(Function(statement) statement.AttributeLists).SelectMany(Function(attributeList) attributeList.Attributes))
            AddDeclarations(unit.Members, result)
        ElseIf TypeOf node Is VB.Syntax.NamespaceBlockSyntax Then
            AddDeclarations(DirectCast(node, VB.Syntax.NamespaceBlockSyntax).Members, result)
        ElseIf TypeOf node Is VB.Syntax.TypeBlockSyntax Then
            AddDeclarations(DirectCast(node, VB.Syntax.TypeBlockSyntax).Members, result)
        ElseIf TypeOf node Is VB.Syntax.EnumBlockSyntax Then
            result.AddRange(DirectCast(node, VB.Syntax.EnumBlockSyntax).Members.OfType(Of VB.Syntax.EnumMemberDeclarationSyntax)())
        ElseIf TypeOf node Is CS.Syntax.CompilationUnitSyntax Then
            Dim unit As CS.Syntax.CompilationUnitSyntax = DirectCast(node, CS.Syntax.CompilationUnitSyntax)
            result.AddRange(unit.Usings)
            result.AddRange(unit.AttributeLists.SelectMany(Function(attributeList) attributeList.Attributes))
            AddDeclarations(unit.Members, result)
        ElseIf TypeOf node Is CS.Syntax.BaseNamespaceDeclarationSyntax Then
            result.AddRange(DirectCast(node, CS.Syntax.BaseNamespaceDeclarationSyntax).Usings)
            AddDeclarations(DirectCast(node, CS.Syntax.BaseNamespaceDeclarationSyntax).Members, result)
        ElseIf TypeOf node Is CS.Syntax.TypeDeclarationSyntax Then
            AddDeclarations(DirectCast(node, CS.Syntax.TypeDeclarationSyntax).Members, result)
        ElseIf TypeOf node Is CS.Syntax.EnumDeclarationSyntax Then
            result.AddRange(DirectCast(node, CS.Syntax.EnumDeclarationSyntax).Members)
        End If
    End Sub

    Private Sub AddDeclarations(ByVal members As IEnumerable(Of SyntaxNode), ByVal result As List(Of SyntaxNode))
        For Each member As SyntaxNode In members
            If TypeOf member Is VB.Syntax.FieldDeclarationSyntax Then
                result.AddRange(DirectCast(member, VB.Syntax.FieldDeclarationSyntax).Declarators.SelectMany(Function(declarator) declarator.Names))
            ElseIf TypeOf member Is CS.Syntax.BaseFieldDeclarationSyntax Then
                result.AddRange(DirectCast(member, CS.Syntax.BaseFieldDeclarationSyntax).Declaration.Variables)
            ElseIf KindOf(member) <> EnvDTE.vsCMElement.vsCMElementOther Then
                result.Add(member)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The kind of code element that a node is, or vsCMElementOther.
    ''' </summary>
    Friend Function KindOf(ByVal node As SyntaxNode) As EnvDTE.vsCMElement
        Select Case True
            Case TypeOf node Is VB.Syntax.NamespaceBlockSyntax, TypeOf node Is CS.Syntax.BaseNamespaceDeclarationSyntax
                Return EnvDTE.vsCMElement.vsCMElementNamespace
            Case TypeOf node Is VB.Syntax.ModuleBlockSyntax
                Return EnvDTE.vsCMElement.vsCMElementModule
            Case TypeOf node Is VB.Syntax.ClassBlockSyntax, TypeOf node Is CS.Syntax.ClassDeclarationSyntax, TypeOf node Is CS.Syntax.RecordDeclarationSyntax
                Return EnvDTE.vsCMElement.vsCMElementClass
            Case TypeOf node Is VB.Syntax.StructureBlockSyntax, TypeOf node Is CS.Syntax.StructDeclarationSyntax
                Return EnvDTE.vsCMElement.vsCMElementStruct
            Case TypeOf node Is VB.Syntax.InterfaceBlockSyntax, TypeOf node Is CS.Syntax.InterfaceDeclarationSyntax
                Return EnvDTE.vsCMElement.vsCMElementInterface
            Case TypeOf node Is VB.Syntax.EnumBlockSyntax, TypeOf node Is CS.Syntax.EnumDeclarationSyntax
                Return EnvDTE.vsCMElement.vsCMElementEnum
            Case TypeOf node Is VB.Syntax.DelegateStatementSyntax, TypeOf node Is CS.Syntax.DelegateDeclarationSyntax
                Return EnvDTE.vsCMElement.vsCMElementDelegate
            Case TypeOf node Is VB.Syntax.DeclareStatementSyntax
                Return EnvDTE.vsCMElement.vsCMElementDeclareDecl
            Case TypeOf node Is VB.Syntax.MethodBlockBaseSyntax, TypeOf node Is VB.Syntax.MethodStatementSyntax, TypeOf node Is VB.Syntax.SubNewStatementSyntax, _
                 TypeOf node Is VB.Syntax.OperatorStatementSyntax, TypeOf node Is CS.Syntax.BaseMethodDeclarationSyntax, TypeOf node Is CS.Syntax.AccessorDeclarationSyntax
                Return EnvDTE.vsCMElement.vsCMElementFunction
            Case TypeOf node Is VB.Syntax.PropertyBlockSyntax, TypeOf node Is VB.Syntax.PropertyStatementSyntax, TypeOf node Is CS.Syntax.PropertyDeclarationSyntax, TypeOf node Is CS.Syntax.IndexerDeclarationSyntax
                Return EnvDTE.vsCMElement.vsCMElementProperty
            Case TypeOf node Is VB.Syntax.EventBlockSyntax, TypeOf node Is VB.Syntax.EventStatementSyntax, TypeOf node Is CS.Syntax.EventDeclarationSyntax, TypeOf node Is CS.Syntax.EventFieldDeclarationSyntax
                Return EnvDTE.vsCMElement.vsCMElementEvent
            Case TypeOf node Is CS.Syntax.VariableDeclaratorSyntax AndAlso TypeOf node.Parent?.Parent Is CS.Syntax.EventFieldDeclarationSyntax
                Return EnvDTE.vsCMElement.vsCMElementEvent
            Case TypeOf node Is VB.Syntax.FieldDeclarationSyntax, TypeOf node Is CS.Syntax.FieldDeclarationSyntax, TypeOf node Is VB.Syntax.EnumMemberDeclarationSyntax, TypeOf node Is CS.Syntax.EnumMemberDeclarationSyntax
                Return EnvDTE.vsCMElement.vsCMElementVariable
            Case TypeOf node Is VB.Syntax.ModifiedIdentifierSyntax AndAlso TypeOf node.Parent?.Parent Is VB.Syntax.FieldDeclarationSyntax, _
                 TypeOf node Is CS.Syntax.VariableDeclaratorSyntax AndAlso TypeOf node.Parent?.Parent Is CS.Syntax.FieldDeclarationSyntax
                Return EnvDTE.vsCMElement.vsCMElementVariable
            Case TypeOf node Is VB.Syntax.SimpleImportsClauseSyntax, TypeOf node Is CS.Syntax.UsingDirectiveSyntax
                Return EnvDTE.vsCMElement.vsCMElementImportStmt
            Case TypeOf node Is VB.Syntax.AttributeSyntax, TypeOf node Is CS.Syntax.AttributeSyntax
                Return EnvDTE.vsCMElement.vsCMElementAttribute
            Case TypeOf node Is VB.Syntax.ParameterSyntax, TypeOf node Is CS.Syntax.ParameterSyntax
                Return EnvDTE.vsCMElement.vsCMElementParameter
        End Select
        Return EnvDTE.vsCMElement.vsCMElementOther
    End Function

    Friend Function IsContainer(ByVal node As SyntaxNode) As Boolean
        Return TypeOf node Is VB.Syntax.CompilationUnitSyntax OrElse TypeOf node Is VB.Syntax.NamespaceBlockSyntax OrElse _
            TypeOf node Is VB.Syntax.TypeBlockSyntax OrElse TypeOf node Is VB.Syntax.EnumBlockSyntax OrElse _
            TypeOf node Is CS.Syntax.CompilationUnitSyntax OrElse TypeOf node Is CS.Syntax.BaseNamespaceDeclarationSyntax OrElse _
            TypeOf node Is CS.Syntax.TypeDeclarationSyntax OrElse TypeOf node Is CS.Syntax.EnumDeclarationSyntax
    End Function

    ''' <summary>
    ''' The statement that declares a block, or a field declaration for its variables; else the
    ''' node itself.
    ''' </summary>
    Friend Function DeclarationOf(ByVal node As SyntaxNode) As SyntaxNode
        Select Case True
            Case TypeOf node Is VB.Syntax.TypeBlockSyntax
                Return DirectCast(node, VB.Syntax.TypeBlockSyntax).BlockStatement
            Case TypeOf node Is VB.Syntax.EnumBlockSyntax
                Return DirectCast(node, VB.Syntax.EnumBlockSyntax).EnumStatement
            Case TypeOf node Is VB.Syntax.NamespaceBlockSyntax
                Return DirectCast(node, VB.Syntax.NamespaceBlockSyntax).NamespaceStatement
            Case TypeOf node Is VB.Syntax.MethodBlockBaseSyntax
                Return DirectCast(node, VB.Syntax.MethodBlockBaseSyntax).BlockStatement
            Case TypeOf node Is VB.Syntax.PropertyBlockSyntax
                Return DirectCast(node, VB.Syntax.PropertyBlockSyntax).PropertyStatement
            Case TypeOf node Is VB.Syntax.EventBlockSyntax
                Return DirectCast(node, VB.Syntax.EventBlockSyntax).EventStatement
        End Select
        Return FieldOf(node)
    End Function

    ''' <summary>
    ''' The field declaration of a variable; else the node itself.
    ''' </summary>
    Friend Function FieldOf(ByVal node As SyntaxNode) As SyntaxNode
        If (TypeOf node Is VB.Syntax.ModifiedIdentifierSyntax AndAlso TypeOf node.Parent?.Parent Is VB.Syntax.FieldDeclarationSyntax) OrElse _
           (TypeOf node Is CS.Syntax.VariableDeclaratorSyntax AndAlso TypeOf node.Parent?.Parent Is CS.Syntax.BaseFieldDeclarationSyntax) Then
            Return node.Parent.Parent
        End If
        Return node
    End Function

    ''' <summary>
    ''' The first variable of a field declaration; else the node itself.
    ''' </summary>
    Friend Function VariableOf(ByVal node As SyntaxNode) As SyntaxNode
        If TypeOf node Is VB.Syntax.FieldDeclarationSyntax Then
            Return DirectCast(node, VB.Syntax.FieldDeclarationSyntax).Declarators.First().Names.First()
        ElseIf TypeOf node Is CS.Syntax.BaseFieldDeclarationSyntax Then
            Return DirectCast(node, CS.Syntax.BaseFieldDeclarationSyntax).Declaration.Variables.First()
        End If
        Return node
    End Function

    Friend Function DeclaredSymbol(ByVal model As SemanticModel, ByVal node As SyntaxNode) As ISymbol
        If TypeOf node Is VB.Syntax.ModifiedIdentifierSyntax OrElse TypeOf node Is CS.Syntax.VariableDeclaratorSyntax Then
            Return model.GetDeclaredSymbol(node)
        End If
        Return model.GetDeclaredSymbol(DeclarationOf(node))
    End Function

    Private Function AttributeLists(ByVal node As SyntaxNode) As IEnumerable(Of SyntaxNode)
        Dim declaration As SyntaxNode = DeclarationOf(node)
        Select Case True
            Case TypeOf declaration Is VB.Syntax.TypeStatementSyntax
                Return DirectCast(declaration, VB.Syntax.TypeStatementSyntax).AttributeLists
            Case TypeOf declaration Is VB.Syntax.MethodBaseSyntax
                Return DirectCast(declaration, VB.Syntax.MethodBaseSyntax).AttributeLists
            Case TypeOf declaration Is VB.Syntax.EnumStatementSyntax
                Return DirectCast(declaration, VB.Syntax.EnumStatementSyntax).AttributeLists
            Case TypeOf declaration Is VB.Syntax.FieldDeclarationSyntax
                Return DirectCast(declaration, VB.Syntax.FieldDeclarationSyntax).AttributeLists
            Case TypeOf declaration Is VB.Syntax.EnumMemberDeclarationSyntax
                Return DirectCast(declaration, VB.Syntax.EnumMemberDeclarationSyntax).AttributeLists
            Case TypeOf declaration Is VB.Syntax.ParameterSyntax
                Return DirectCast(declaration, VB.Syntax.ParameterSyntax).AttributeLists
            Case TypeOf declaration Is CS.Syntax.MemberDeclarationSyntax
                Return DirectCast(declaration, CS.Syntax.MemberDeclarationSyntax).AttributeLists
            Case TypeOf declaration Is CS.Syntax.BaseParameterSyntax
                Return DirectCast(declaration, CS.Syntax.BaseParameterSyntax).AttributeLists
            Case TypeOf declaration Is CS.Syntax.AccessorDeclarationSyntax
                Return DirectCast(declaration, CS.Syntax.AccessorDeclarationSyntax).AttributeLists
        End Select
        Return New SyntaxNode() {}
    End Function

    Private Function ParameterList(ByVal node As SyntaxNode) As SyntaxNode
        Dim declaration As SyntaxNode = DeclarationOf(node)
        Select Case True
            Case TypeOf declaration Is VB.Syntax.MethodBaseSyntax
                Return DirectCast(declaration, VB.Syntax.MethodBaseSyntax).ParameterList
            Case TypeOf declaration Is CS.Syntax.BaseMethodDeclarationSyntax
                Return DirectCast(declaration, CS.Syntax.BaseMethodDeclarationSyntax).ParameterList
            Case TypeOf declaration Is CS.Syntax.DelegateDeclarationSyntax
                Return DirectCast(declaration, CS.Syntax.DelegateDeclarationSyntax).ParameterList
            Case TypeOf declaration Is CS.Syntax.IndexerDeclarationSyntax
                Return DirectCast(declaration, CS.Syntax.IndexerDeclarationSyntax).ParameterList
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' The declaration that an attribute or a parameter belongs to, or Nothing for an attribute
    ''' of the assembly.
    ''' </summary>
    Friend Function OwnerOf(ByVal node As SyntaxNode) As SyntaxNode
        Dim owner As SyntaxNode = node.Parent.Parent
        If TypeOf owner Is VB.Syntax.AttributesStatementSyntax OrElse TypeOf owner Is CS.Syntax.CompilationUnitSyntax Then
            Return Nothing
        End If
        Return owner
    End Function

    ''' <summary>
    ''' Where an element starts: after its attributes.
    ''' </summary>
    Friend Function StartOffset(ByVal node As SyntaxNode) As Integer
        Dim lists As List(Of SyntaxNode) = AttributeLists(node).ToList()
        If lists.Count > 0 Then
            Return lists.Last().GetLastToken().GetNextToken().SpanStart
        End If
        Return FieldOf(node).SpanStart
    End Function

    ''' <summary>
    ''' Where an element starts with its attributes.
    ''' </summary>
    Friend Function StartWithAttributesOffset(ByVal node As SyntaxNode) As Integer
        Return FieldOf(node).SpanStart
    End Function

    Friend Function EndOffset(ByVal node As SyntaxNode) As Integer
        Return FieldOf(node).Span.End
    End Function

    ''' <summary>
    ''' The documentation comment before a declaration: its trivia, in order.
    ''' </summary>
    Friend Function DocCommentTrivia(ByVal node As SyntaxNode) As List(Of SyntaxTrivia)
        Return FieldOf(node).GetFirstToken().LeadingTrivia.Where(Function(trivia) If(trivia.Language = LanguageNames.VisualBasic, _
            trivia.RawKind = VB.SyntaxKind.DocumentationCommentTrivia, trivia.RawKind = CS.SyntaxKind.SingleLineDocumentationCommentTrivia)).ToList()
    End Function

    ''' <summary>
    ''' The lines of a declaration's documentation comment, each without its prefix (''' or ///)
    ''' and the blank after it.
    ''' </summary>
    Friend Function DocCommentLines(ByVal node As SyntaxNode) As List(Of String)
        Dim lines As New List(Of String)
        For Each trivia As SyntaxTrivia In DocCommentTrivia(node)
            For Each line As String In TextBuffer.Normalize(trivia.ToFullString()).Split(ControlChars.Lf)
                line = line.TrimStart()
                If line.StartsWith("'''") OrElse line.StartsWith("///") Then
                    line = line.Substring(3)
                    lines.Add(If(line.StartsWith(" "), line.Substring(1), line))
                End If
            Next
        Next
        Return lines
    End Function

    ''' <summary>
    ''' Whether a declaration has a modifier, compared as the language compares names.
    ''' </summary>
    Friend Function HasModifier(ByVal node As SyntaxNode, ByVal vbModifier As String, ByVal csModifier As String) As Boolean
        Dim declaration As SyntaxNode = DeclarationOf(node)
        Dim modifiers As IEnumerable(Of SyntaxToken) = New SyntaxToken() {}
        Select Case True
            Case TypeOf declaration Is VB.Syntax.TypeStatementSyntax
                modifiers = DirectCast(declaration, VB.Syntax.TypeStatementSyntax).Modifiers
            Case TypeOf declaration Is VB.Syntax.MethodBaseSyntax
                modifiers = DirectCast(declaration, VB.Syntax.MethodBaseSyntax).Modifiers
            Case TypeOf declaration Is VB.Syntax.FieldDeclarationSyntax
                modifiers = DirectCast(declaration, VB.Syntax.FieldDeclarationSyntax).Modifiers
            Case TypeOf declaration Is VB.Syntax.EnumStatementSyntax
                modifiers = DirectCast(declaration, VB.Syntax.EnumStatementSyntax).Modifiers
            Case TypeOf declaration Is CS.Syntax.MemberDeclarationSyntax
                modifiers = DirectCast(declaration, CS.Syntax.MemberDeclarationSyntax).Modifiers
        End Select
        Dim isVisualBasic As Boolean = (declaration.Language = LanguageNames.VisualBasic)
        Return modifiers.Any(Function(token) If(isVisualBasic, String.Equals(token.Text, vbModifier, StringComparison.OrdinalIgnoreCase), token.Text = csModifier))
    End Function

End Module
