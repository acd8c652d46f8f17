' Stand-in for Visual Studio: the code elements of the code model: namespaces, classes and VB
' modules, structures, interfaces, enumerations, delegates, functions (methods, constructors,
' operators, Declare statements, property accessors), properties, variables (fields, constants,
' enumeration members), events, parameters, attributes and imports. Each reads the syntax and
' the symbols of its file in the project's compilation; an element outside the project's source
' (a type of a referenced assembly) reads its symbol alone. Only the members that the project
' calls do work; every other member throws NotImplementedException.
Imports Microsoft.CodeAnalysis
Imports VB = Microsoft.CodeAnalysis.VisualBasic
Imports CS = Microsoft.CodeAnalysis.CSharp

''' <summary>
''' What the code elements have in common. An element of the project's source is known by its
''' place: the element it lies in, the list of that element's children and its index there. Its
''' syntax node is found again there whenever its file's text has changed. An element outside the
''' source (a type of a referenced assembly, say) is known by its symbol alone.
''' </summary>
Public MustInherit Class CodeElementBase

    ''' <summary>
    ''' Full names as the code model gives them: with namespaces and containing types, type
    ''' parameters, and no language keywords for types.
    ''' </summary>
    Friend Shared ReadOnly FullNameFormat As New SymbolDisplayFormat( _
        globalNamespaceStyle:=SymbolDisplayGlobalNamespaceStyle.Omitted, _
        typeQualificationStyle:=SymbolDisplayTypeQualificationStyle.NameAndContainingTypesAndNamespaces, _
        genericsOptions:=SymbolDisplayGenericsOptions.IncludeTypeParameters, _
        memberOptions:=SymbolDisplayMemberOptions.IncludeContainingType)

    Private ReadOnly m_model As FileCodeModel
    Private ReadOnly m_owner As CodeElementBase
    Private ReadOnly m_list As ElementList
    Private ReadOnly m_index As Integer
    Private ReadOnly m_dte As EnvDTE.DTE
    Private m_node As SyntaxNode = Nothing
    Private m_version As Integer = -1
    Private m_symbol As ISymbol = Nothing
    Private m_collection As CodeElements = Nothing

    Friend Sub New(ByVal model As FileCodeModel, ByVal owner As CodeElementBase, ByVal list As ElementList, ByVal index As Integer)
        m_model = model
        m_owner = owner
        m_list = list
        m_index = index
        m_dte = model.DTE
    End Sub

    Friend Sub New(ByVal dte As EnvDTE.DTE, ByVal symbol As ISymbol)
        m_dte = dte
        m_symbol = symbol
    End Sub

    ''' <summary>
    ''' The element's syntax node in its file's current syntax tree; Nothing outside the source,
    ''' or when the element is no longer there.
    ''' </summary>
    Friend ReadOnly Property Node As SyntaxNode
        Get
            If m_model IsNot Nothing AndAlso m_model.Version <> m_version Then
                Dim version As Integer = m_model.Version
                Dim nodes As List(Of SyntaxNode) = SyntaxModel.ElementNodes(If(m_owner Is Nothing, m_model.Root, m_owner.Node), m_list)
                m_node = If(m_index < nodes.Count, nodes(m_index), Nothing)
                m_version = version
                m_symbol = Nothing
            End If
            Return m_node
        End Get
    End Property

    ''' <summary>
    ''' The symbol that the element declares; Nothing for an attribute or an import.
    ''' </summary>
    Friend ReadOnly Property Symbol As ISymbol
        Get
            If m_model IsNot Nothing Then
                Dim declaration As SyntaxNode = Node
                If m_symbol Is Nothing AndAlso declaration IsNot Nothing Then
                    m_symbol = SyntaxModel.DeclaredSymbol(m_model.Model, declaration)
                End If
            End If
            Return m_symbol
        End Get
    End Property

    Friend Property OwnerCollection As CodeElements
        Get
            If m_collection Is Nothing Then
                m_collection = If(m_owner IsNot Nothing, m_model.Elements(m_owner, m_list), If(m_model IsNot Nothing, m_model.Elements(Nothing, m_list), Nothing))
            End If
            Return m_collection
        End Get
        Set(value As CodeElements)
            m_collection = value
        End Set
    End Property

    Private ReadOnly Property IsVisualBasic As Boolean
        Get
            If m_model IsNot Nothing Then
                Return m_model.IsVisualBasic
            End If
            Return m_symbol.Language = LanguageNames.VisualBasic
        End Get
    End Property

    ''' <summary>
    ''' The document's text, for an element of the project's source.
    ''' </summary>
    Private ReadOnly Property SourceBuffer As TextBuffer
        Get
            If m_model Is Nothing Then
                Throw New System.Runtime.InteropServices.COMException("The element is not in the project's source.")
            End If
            Return m_model.TextDocument.Buffer
        End Get
    End Property

    Private Function PointAt(ByVal offset As Integer) As EnvDTE.TextPoint
        If m_model Is Nothing Then
            Throw New System.Runtime.InteropServices.COMException("The element is not in the project's source.")
        End If
        Return New EditPoint(m_model.TextDocument, offset)
    End Function

    ''' <summary>
    ''' The code element of a symbol: from the project's source where it is declared there,
    ''' else from outside.
    ''' </summary>
    Friend Function ElementForSymbol(ByVal target As ISymbol) As CodeElementBase
        If target Is Nothing Then
            Return Nothing
        End If
        If m_model IsNot Nothing Then
            Dim found As CodeElementBase = m_model.ElementForSymbol(target)
            If found IsNot Nothing Then
                Return found
            End If
        End If
        Return CodeElementFactory.CreateExternal(m_dte, target)
    End Function

    Private Function ElementsOf(ByVal symbols As IEnumerable(Of ISymbol)) As CodeElements
        Return New CodeElements(Me, m_dte, symbols.Select(Function(s) ElementForSymbol(s)).Where(Function(e) e IsNot Nothing).ToList())
    End Function

    Private Function Children(ByVal list As ElementList) As CodeElements
        If m_model IsNot Nothing Then
            Return m_model.Elements(Me, list)
        End If
        Select Case list
            Case ElementList.Members
                Dim members As IEnumerable(Of ISymbol) = DirectCast(m_symbol, INamespaceOrTypeSymbol).GetMembers()
                Return ElementsOf(members.Where(Function(member) Not member.IsImplicitlyDeclared AndAlso Not (TypeOf member Is IMethodSymbol AndAlso DirectCast(member, IMethodSymbol).AssociatedSymbol IsNot Nothing)))
            Case ElementList.Parameters
                Return ElementsOf(ParametersOf(m_symbol))
        End Select
        Return New CodeElements(Me, m_dte, New List(Of CodeElementBase))
    End Function

    Private Shared Function ParametersOf(ByVal symbol As ISymbol) As IEnumerable(Of IParameterSymbol)
        Select Case True
            Case TypeOf symbol Is IMethodSymbol
                Return DirectCast(symbol, IMethodSymbol).Parameters
            Case TypeOf symbol Is IPropertySymbol
                Return DirectCast(symbol, IPropertySymbol).Parameters
            Case TypeOf symbol Is IEventSymbol
                Return ParametersOf(DirectCast(symbol, IEventSymbol).Type)
            Case TypeOf symbol Is INamedTypeSymbol AndAlso DirectCast(symbol, INamedTypeSymbol).DelegateInvokeMethod IsNot Nothing
                Return DirectCast(symbol, INamedTypeSymbol).DelegateInvokeMethod.Parameters
        End Select
        Return New IParameterSymbol() {}
    End Function

    Friend ReadOnly Property ElementDTE As EnvDTE.DTE
        Get
            Return m_dte
        End Get
    End Property

    Friend ReadOnly Property ElementCollection As EnvDTE.CodeElements
        Get
            Return OwnerCollection
        End Get
    End Property

    ''' <summary>
    ''' The name as Visual Studio gives it: a namespace as written, a constructor New in VB and
    ''' its class's name in C#, a C# operator as "operator +" or "implicit operator int", a C#
    ''' indexer as this.
    ''' </summary>
    Friend ReadOnly Property ElementName As String
        Get
            Dim declaration As SyntaxNode = Node
            Select Case True
                Case TypeOf declaration Is VB.Syntax.NamespaceBlockSyntax
                    Return DirectCast(declaration, VB.Syntax.NamespaceBlockSyntax).NamespaceStatement.Name.ToString()
                Case TypeOf declaration Is CS.Syntax.BaseNamespaceDeclarationSyntax
                    Return DirectCast(declaration, CS.Syntax.BaseNamespaceDeclarationSyntax).Name.ToString()
                Case TypeOf declaration Is VB.Syntax.AttributeSyntax
                    Return DirectCast(declaration, VB.Syntax.AttributeSyntax).Name.ToString()
                Case TypeOf declaration Is CS.Syntax.AttributeSyntax
                    Return DirectCast(declaration, CS.Syntax.AttributeSyntax).Name.ToString()
                Case TypeOf declaration Is VB.Syntax.SimpleImportsClauseSyntax, TypeOf declaration Is CS.Syntax.UsingDirectiveSyntax
                    Return ImportNamespace
                Case TypeOf declaration Is CS.Syntax.OperatorDeclarationSyntax
                    Return "operator " & DirectCast(declaration, CS.Syntax.OperatorDeclarationSyntax).OperatorToken.Text
                Case TypeOf declaration Is CS.Syntax.ConversionOperatorDeclarationSyntax
                    Dim conversion As CS.Syntax.ConversionOperatorDeclarationSyntax = DirectCast(declaration, CS.Syntax.ConversionOperatorDeclarationSyntax)
                    Return conversion.ImplicitOrExplicitKeyword.Text & " operator " & conversion.Type.ToString()
            End Select
            Dim method As IMethodSymbol = TryCast(Symbol, IMethodSymbol)
            If method IsNot Nothing AndAlso (method.MethodKind = MethodKind.Constructor OrElse method.MethodKind = MethodKind.StaticConstructor) Then
                Return If(IsVisualBasic, "New", method.ContainingType.Name)
            End If
            If TypeOf Symbol Is IPropertySymbol AndAlso DirectCast(Symbol, IPropertySymbol).IsIndexer AndAlso Not IsVisualBasic Then
                Return "this"
            End If
            Return Symbol.Name
        End Get
    End Property

    Friend ReadOnly Property ElementFullName As String
        Get
            Select Case ElementKind
                Case EnvDTE.vsCMElement.vsCMElementAttribute
                    Dim type As ITypeSymbol = m_model.Model.GetTypeInfo(Node).Type
                    Return If(type Is Nothing OrElse type.TypeKind = TypeKind.Error, ElementName, type.ToDisplayString(FullNameFormat))
                Case EnvDTE.vsCMElement.vsCMElementImportStmt, EnvDTE.vsCMElement.vsCMElementParameter
                    Return ElementName
            End Select
            Return Symbol.ToDisplayString(FullNameFormat)
        End Get
    End Property

    Friend ReadOnly Property ElementKind As EnvDTE.vsCMElement
        Get
            If m_model IsNot Nothing Then
                Return SyntaxModel.KindOf(Node)
            End If
            Select Case True
                Case TypeOf m_symbol Is INamespaceSymbol
                    Return EnvDTE.vsCMElement.vsCMElementNamespace
                Case TypeOf m_symbol Is IMethodSymbol
                    Return EnvDTE.vsCMElement.vsCMElementFunction
                Case TypeOf m_symbol Is IPropertySymbol
                    Return EnvDTE.vsCMElement.vsCMElementProperty
                Case TypeOf m_symbol Is IFieldSymbol
                    Return EnvDTE.vsCMElement.vsCMElementVariable
                Case TypeOf m_symbol Is IEventSymbol
                    Return EnvDTE.vsCMElement.vsCMElementEvent
                Case TypeOf m_symbol Is IParameterSymbol
                    Return EnvDTE.vsCMElement.vsCMElementParameter
            End Select
            Select Case DirectCast(m_symbol, ITypeSymbol).TypeKind
                Case TypeKind.Module
                    Return EnvDTE.vsCMElement.vsCMElementModule
                Case TypeKind.Struct
                    Return EnvDTE.vsCMElement.vsCMElementStruct
                Case TypeKind.Interface
                    Return EnvDTE.vsCMElement.vsCMElementInterface
                Case TypeKind.Enum
                    Return EnvDTE.vsCMElement.vsCMElementEnum
                Case TypeKind.Delegate
                    Return EnvDTE.vsCMElement.vsCMElementDelegate
            End Select
            Return EnvDTE.vsCMElement.vsCMElementClass
        End Get
    End Property

    Friend ReadOnly Property ElementIsCodeType As Boolean
        Get
            Select Case ElementKind
                Case EnvDTE.vsCMElement.vsCMElementClass, EnvDTE.vsCMElement.vsCMElementModule, EnvDTE.vsCMElement.vsCMElementStruct, _
                     EnvDTE.vsCMElement.vsCMElementInterface, EnvDTE.vsCMElement.vsCMElementEnum, EnvDTE.vsCMElement.vsCMElementDelegate
                    Return True
            End Select
            Return False
        End Get
    End Property

    Friend ReadOnly Property ElementInfoLocation As EnvDTE.vsCMInfoLocation
        Get
            Return If(m_model Is Nothing, EnvDTE.vsCMInfoLocation.vsCMInfoLocationExternal, EnvDTE.vsCMInfoLocation.vsCMInfoLocationProject)
        End Get
    End Property

    Friend ReadOnly Property ElementProjectItem As EnvDTE.ProjectItem
        Get
            Return If(m_model Is Nothing, Nothing, m_model.ProjectItem)
        End Get
    End Property

    Friend ReadOnly Property ElementLanguage As String
        Get
            Return If(IsVisualBasic, EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB, EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp)
        End Get
    End Property

    ''' <summary>
    ''' Where the element starts: after its attributes.
    ''' </summary>
    Friend ReadOnly Property ElementStartPoint As EnvDTE.TextPoint
        Get
            Return PointAt(SyntaxModel.StartOffset(Node))
        End Get
    End Property

    Friend ReadOnly Property ElementEndPoint As EnvDTE.TextPoint
        Get
            Return PointAt(SyntaxModel.EndOffset(Node))
        End Get
    End Property

    ''' <summary>
    ''' Where a part starts: with the attributes for the parts that have them, else as the
    ''' element starts.
    ''' </summary>
    Friend Function ElementGetStartPoint(ByVal part As EnvDTE.vsCMPart) As EnvDTE.TextPoint
        ' Only the three parts that include the attributes start elsewhere. Any other part, such
        ' as the body or the name, starts where the element starts. Visual Studio, by contrast,
        ' gives each part its own start.
        If part = EnvDTE.vsCMPart.vsCMPartWholeWithAttributes OrElse part = EnvDTE.vsCMPart.vsCMPartHeaderWithAttributes OrElse part = EnvDTE.vsCMPart.vsCMPartAttributes Then
            Return PointAt(SyntaxModel.StartWithAttributesOffset(Node))
        End If
        Return ElementStartPoint
    End Function

    ''' <summary>
    ''' The part is ignored here, so every part ends where the whole element ends. Visual Studio
    ''' ends the header, the name or the body where that part ends.
    ''' </summary>
    Friend Function ElementGetEndPoint(ByVal part As EnvDTE.vsCMPart) As EnvDTE.TextPoint
        Return ElementEndPoint
    End Function

    ''' <summary>
    ''' The element it lies in, or the file's code model for an element at the top of the file.
    ''' </summary>
    Friend ReadOnly Property ElementParent As Object
        Get
            If m_model IsNot Nothing Then
                Return If(m_owner, CObj(m_model))
            End If
            Return ElementForSymbol(If(CType(m_symbol.ContainingType, ISymbol), m_symbol.ContainingNamespace))
        End Get
    End Property

    ''' <summary>
    ''' The namespace that a type is declared in; Nothing for one outside any namespace.
    ''' </summary>
    Friend ReadOnly Property ElementNamespace As EnvDTE.CodeNamespace
        Get
            If m_model IsNot Nothing Then
                Dim owner As CodeElementBase = m_owner
                While owner IsNot Nothing AndAlso owner.ElementKind <> EnvDTE.vsCMElement.vsCMElementNamespace
                    owner = owner.m_owner
                End While
                Return CType(owner, EnvDTE.CodeNamespace)
            End If
            If m_symbol.ContainingNamespace Is Nothing OrElse m_symbol.ContainingNamespace.IsGlobalNamespace Then
                Return Nothing
            End If
            Return CType(ElementForSymbol(m_symbol.ContainingNamespace), EnvDTE.CodeNamespace)
        End Get
    End Property

    Friend ReadOnly Property ElementMembers As EnvDTE.CodeElements
        Get
            Return Children(ElementList.Members)
        End Get
    End Property

    Friend ReadOnly Property ElementAttributes As EnvDTE.CodeElements
        Get
            Return Children(ElementList.Attributes)
        End Get
    End Property

    Friend ReadOnly Property ElementParameters As EnvDTE.CodeElements
        Get
            Return Children(ElementList.Parameters)
        End Get
    End Property

    ''' <summary>
    ''' A class's base class, an interface's base interfaces.
    ''' </summary>
    Friend ReadOnly Property ElementBases As EnvDTE.CodeElements
        Get
            Dim type As INamedTypeSymbol = DirectCast(Symbol, INamedTypeSymbol)
            If type.TypeKind = TypeKind.Interface Then
                Return ElementsOf(type.Interfaces)
            End If
            Return ElementsOf(If(type.BaseType Is Nothing, New ISymbol() {}, New ISymbol() {type.BaseType}))
        End Get
    End Property

    Friend ReadOnly Property ElementImplementedInterfaces As EnvDTE.CodeElements
        Get
            Return ElementsOf(DirectCast(Symbol, INamedTypeSymbol).Interfaces)
        End Get
    End Property

    Friend ReadOnly Property ElementAccess As EnvDTE.vsCMAccess
        Get
            Select Case Symbol.DeclaredAccessibility
                Case Accessibility.Public
                    Return EnvDTE.vsCMAccess.vsCMAccessPublic
                Case Accessibility.Private
                    Return EnvDTE.vsCMAccess.vsCMAccessPrivate
                Case Accessibility.Internal
                    Return EnvDTE.vsCMAccess.vsCMAccessProject
                Case Accessibility.Protected
                    Return EnvDTE.vsCMAccess.vsCMAccessProtected
                Case Accessibility.ProtectedOrInternal
                    Return EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected
                Case Accessibility.ProtectedAndInternal
                    Return EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily
            End Select
            ' A namespace has no access of its own and is open to all.
            Return If(TypeOf Symbol Is INamespaceSymbol, EnvDTE.vsCMAccess.vsCMAccessPublic, EnvDTE.vsCMAccess.vsCMAccessDefault)
        End Get
    End Property

    ''' <summary>
    ''' The documentation comment, without its ''' or /// prefixes; in C# within a doc element, as
    ''' Visual Studio gives it there. Setting it replaces the comment lines above the element
    ''' (its attributes included), indented as the element; an empty comment removes them.
    ''' </summary>
    Friend Property ElementDocComment As String
        Get
            If m_model Is Nothing Then
                Return ""
            End If
            Dim lines As List(Of String) = SyntaxModel.DocCommentLines(Node)
            If lines.Count = 0 Then
                Return ""
            End If
            Dim text As String = String.Join(vbCrLf, lines)
            Return If(IsVisualBasic, text, "<doc>" & vbCrLf & text & vbCrLf & "</doc>")
        End Get
        Set(value As String)
            Dim text As String = TextBuffer.Normalize(value).Trim(ControlChars.Lf)
            If text.StartsWith("<doc>") AndAlso text.EndsWith("</doc>") Then
                text = text.Substring(5, text.Length - 11).Trim(ControlChars.Lf)
            End If
            Dim buffer As TextBuffer = SourceBuffer
            Dim declarationStart As Integer = SyntaxModel.StartWithAttributesOffset(Node)
            Dim lineStart As Integer = buffer.LineStart(buffer.LineOf(declarationStart))
            Dim indent As String = buffer.Text.Substring(lineStart, declarationStart - lineStart)
            Dim prefix As String = If(IsVisualBasic, "'''", "///")
            Dim comment As New System.Text.StringBuilder()
            If text.Length > 0 Then
                For Each line As String In text.Split(ControlChars.Lf)
                    comment.Append(indent & prefix & If(line.Length = 0, "", " " & line) & vbLf)
                Next
            End If
            Dim trivia As List(Of SyntaxTrivia) = SyntaxModel.DocCommentTrivia(Node)
            Dim first As Integer = If(trivia.Count = 0, lineStart, buffer.LineStart(buffer.LineOf(trivia(0).SpanStart)))
            buffer.Delete(first, lineStart)
            buffer.Insert(first, comment.ToString())
        End Set
    End Property

    Friend ReadOnly Property ElementType As EnvDTE.CodeTypeRef
        Get
            Dim type As ITypeSymbol = Nothing
            Select Case True
                Case TypeOf Symbol Is IMethodSymbol
                    type = DirectCast(Symbol, IMethodSymbol).ReturnType
                Case TypeOf Symbol Is IPropertySymbol
                    type = DirectCast(Symbol, IPropertySymbol).Type
                Case TypeOf Symbol Is IFieldSymbol
                    type = DirectCast(Symbol, IFieldSymbol).Type
                Case TypeOf Symbol Is IEventSymbol
                    type = DirectCast(Symbol, IEventSymbol).Type
                Case TypeOf Symbol Is IParameterSymbol
                    type = DirectCast(Symbol, IParameterSymbol).Type
                Case TypeOf Symbol Is INamedTypeSymbol AndAlso DirectCast(Symbol, INamedTypeSymbol).DelegateInvokeMethod IsNot Nothing
                    type = DirectCast(Symbol, INamedTypeSymbol).DelegateInvokeMethod.ReturnType
            End Select
            Return New CodeTypeRef(Me, type)
        End Get
    End Property

    ''' <summary>
    ''' Whether the element is declared Shared (static in C#), as written.
    ''' </summary>
    Friend ReadOnly Property ElementIsShared As Boolean
        Get
            If m_model Is Nothing Then
                Return m_symbol.IsStatic
            End If
            Return SyntaxModel.HasModifier(Node, "Shared", "static")
        End Get
    End Property

    Friend ReadOnly Property ElementIsAbstract As Boolean
        Get
            Return Symbol.IsAbstract
        End Get
    End Property

    Friend ReadOnly Property ElementMustImplement As Boolean
        Get
            Return Symbol.IsAbstract
        End Get
    End Property

    Friend ReadOnly Property ElementCanOverride As Boolean
        Get
            Return (Symbol.IsVirtual OrElse Symbol.IsAbstract OrElse Symbol.IsOverride) AndAlso Not Symbol.IsSealed
        End Get
    End Property

    Friend ReadOnly Property ElementOverrideKind As EnvDTE80.vsCMOverrideKind
        Get
            Dim kind As EnvDTE80.vsCMOverrideKind = EnvDTE80.vsCMOverrideKind.vsCMOverrideKindNone
            If Symbol.IsAbstract Then kind = kind Or EnvDTE80.vsCMOverrideKind.vsCMOverrideKindAbstract
            If Symbol.IsVirtual Then kind = kind Or EnvDTE80.vsCMOverrideKind.vsCMOverrideKindVirtual
            If Symbol.IsOverride Then kind = kind Or EnvDTE80.vsCMOverrideKind.vsCMOverrideKindOverride
            If Symbol.IsSealed Then kind = kind Or EnvDTE80.vsCMOverrideKind.vsCMOverrideKindSealed
            If m_model IsNot Nothing AndAlso SyntaxModel.HasModifier(Node, "Shadows", "new") Then kind = kind Or EnvDTE80.vsCMOverrideKind.vsCMOverrideKindNew
            Return kind
        End Get
    End Property

    Friend ReadOnly Property ElementIsGeneric As Boolean
        Get
            Select Case True
                Case TypeOf Symbol Is INamedTypeSymbol
                    Return DirectCast(Symbol, INamedTypeSymbol).IsGenericType
                Case TypeOf Symbol Is IMethodSymbol
                    Return DirectCast(Symbol, IMethodSymbol).IsGenericMethod
            End Select
            Return False
        End Get
    End Property

    Friend ReadOnly Property ElementFunctionKind As EnvDTE.vsCMFunction
        Get
            Dim method As IMethodSymbol = DirectCast(Symbol, IMethodSymbol)
            Select Case method.MethodKind
                Case MethodKind.Constructor, MethodKind.StaticConstructor
                    Return EnvDTE.vsCMFunction.vsCMFunctionConstructor
                Case MethodKind.Destructor
                    Return EnvDTE.vsCMFunction.vsCMFunctionDestructor
                Case MethodKind.UserDefinedOperator, MethodKind.Conversion
                    Return EnvDTE.vsCMFunction.vsCMFunctionOperator
                Case MethodKind.PropertyGet
                    Return EnvDTE.vsCMFunction.vsCMFunctionPropertyGet
                Case MethodKind.PropertySet
                    Return EnvDTE.vsCMFunction.vsCMFunctionPropertySet
            End Select
            Return If(IsVisualBasic AndAlso method.ReturnsVoid, EnvDTE.vsCMFunction.vsCMFunctionSub, EnvDTE.vsCMFunction.vsCMFunctionFunction)
        End Get
    End Property

    ''' <summary>
    ''' The prototype that the flags ask for: with the unique signature flag the documentation
    ''' ID, else the name, full or with its class, the parameters' types, names and default
    ''' values, and the type, as the element's language writes them.
    ''' </summary>
    Friend Function ElementPrototype(ByVal flags As Integer) As String
        If (flags And EnvDTE.vsCMPrototype.vsCMPrototypeUniqueSignature) <> 0 Then
            Return Symbol.GetDocumentationCommentId()
        End If
        Dim prototype As New System.Text.StringBuilder()
        Dim type As String = ""
        If (flags And EnvDTE.vsCMPrototype.vsCMPrototypeType) <> 0 Then
            type = ElementType.AsString
        End If
        If type <> "" AndAlso Not IsVisualBasic Then
            prototype.Append(type & " ")
        End If
        If (flags And EnvDTE.vsCMPrototype.vsCMPrototypeNoName) = 0 Then
            If (flags And EnvDTE.vsCMPrototype.vsCMPrototypeFullname) <> 0 Then
                prototype.Append(ElementFullName)
            ElseIf (flags And EnvDTE.vsCMPrototype.vsCMPrototypeClassName) <> 0 AndAlso Symbol.ContainingType IsNot Nothing Then
                prototype.Append(Symbol.ContainingType.Name & "." & ElementName)
            Else
                prototype.Append(ElementName)
            End If
        End If
        Dim parameterFlags As Integer = EnvDTE.vsCMPrototype.vsCMPrototypeParamTypes Or EnvDTE.vsCMPrototype.vsCMPrototypeParamNames Or EnvDTE.vsCMPrototype.vsCMPrototypeParamDefaultValues
        If (flags And parameterFlags) <> 0 Then
            Dim parameters As New List(Of String)
            For Each parameter As IParameterSymbol In ParametersOf(Symbol)
                Dim parameterType As String = If((flags And EnvDTE.vsCMPrototype.vsCMPrototypeParamTypes) <> 0, parameter.Type.ToDisplayString(SymbolDisplayFormat.MinimallyQualifiedFormat), "")
                Dim text As String = parameterType
                If (flags And EnvDTE.vsCMPrototype.vsCMPrototypeParamNames) <> 0 Then
                    text = If(parameterType = "", parameter.Name, If(IsVisualBasic, parameter.Name & " As " & parameterType, parameterType & " " & parameter.Name))
                End If
                If (flags And EnvDTE.vsCMPrototype.vsCMPrototypeParamDefaultValues) <> 0 AndAlso parameter.HasExplicitDefaultValue Then
                    text &= " = " & If(parameter.ExplicitDefaultValue, If(IsVisualBasic, "Nothing", "null")).ToString()
                End If
                parameters.Add(text)
            Next
            prototype.Append("(" & String.Join(", ", parameters) & ")")
        End If
        If type <> "" AndAlso IsVisualBasic AndAlso ElementType.TypeKind <> EnvDTE.vsCMTypeRef.vsCMTypeRefVoid Then
            prototype.Append(" As " & type)
        End If
        Return prototype.ToString()
    End Function

    ''' <summary>
    ''' The value that a variable or an enumeration member is given where it is declared, as
    ''' written; empty when it is given none.
    ''' </summary>
    Friend ReadOnly Property ElementInitExpression As Object
        Get
            Dim declaration As SyntaxNode = Node
            Dim value As SyntaxNode = Nothing
            Select Case True
                Case TypeOf declaration Is VB.Syntax.ModifiedIdentifierSyntax
                    Dim declarator As VB.Syntax.VariableDeclaratorSyntax = DirectCast(declaration.Parent, VB.Syntax.VariableDeclaratorSyntax)
                    value = If(declarator.Initializer Is Nothing, Nothing, declarator.Initializer.Value)
                Case TypeOf declaration Is VB.Syntax.EnumMemberDeclarationSyntax
                    Dim member As VB.Syntax.EnumMemberDeclarationSyntax = DirectCast(declaration, VB.Syntax.EnumMemberDeclarationSyntax)
                    value = If(member.Initializer Is Nothing, Nothing, member.Initializer.Value)
                Case TypeOf declaration Is CS.Syntax.VariableDeclaratorSyntax
                    Dim declarator As CS.Syntax.VariableDeclaratorSyntax = DirectCast(declaration, CS.Syntax.VariableDeclaratorSyntax)
                    value = If(declarator.Initializer Is Nothing, Nothing, declarator.Initializer.Value)
                Case TypeOf declaration Is CS.Syntax.EnumMemberDeclarationSyntax
                    Dim member As CS.Syntax.EnumMemberDeclarationSyntax = DirectCast(declaration, CS.Syntax.EnumMemberDeclarationSyntax)
                    value = If(member.EqualsValue Is Nothing, Nothing, member.EqualsValue.Value)
            End Select
            Return If(value Is Nothing, "", value.ToString())
        End Get
    End Property

    Friend ReadOnly Property ElementConstKind As EnvDTE80.vsCMConstKind
        Get
            Dim field As IFieldSymbol = DirectCast(Symbol, IFieldSymbol)
            If field.IsConst Then
                Return EnvDTE80.vsCMConstKind.vsCMConstKindConst
            End If
            Return If(field.IsReadOnly, EnvDTE80.vsCMConstKind.vsCMConstKindReadOnly, EnvDTE80.vsCMConstKind.vsCMConstKindNone)
        End Get
    End Property

    Friend ReadOnly Property ElementParameterKind As EnvDTE80.vsCMParameterKind
        Get
            Dim parameter As IParameterSymbol = DirectCast(Symbol, IParameterSymbol)
            Dim kind As EnvDTE80.vsCMParameterKind = EnvDTE80.vsCMParameterKind.vsCMParameterKindNone
            If parameter.RefKind = RefKind.Ref Then kind = kind Or EnvDTE80.vsCMParameterKind.vsCMParameterKindRef
            If parameter.RefKind = RefKind.Out Then kind = kind Or EnvDTE80.vsCMParameterKind.vsCMParameterKindOut
            If parameter.IsOptional Then kind = kind Or EnvDTE80.vsCMParameterKind.vsCMParameterKindOptional
            If parameter.IsParams Then kind = kind Or EnvDTE80.vsCMParameterKind.vsCMParameterKindParamArray
            Return kind
        End Get
    End Property

    Friend ReadOnly Property ElementReadWrite As EnvDTE80.vsCMPropertyKind
        Get
            Dim [property] As IPropertySymbol = DirectCast(Symbol, IPropertySymbol)
            If [property].IsReadOnly Then
                Return EnvDTE80.vsCMPropertyKind.vsCMPropertyKindReadOnly
            End If
            Return If([property].IsWriteOnly, EnvDTE80.vsCMPropertyKind.vsCMPropertyKindWriteOnly, EnvDTE80.vsCMPropertyKind.vsCMPropertyKindReadWrite)
        End Get
    End Property

    ''' <summary>
    ''' A property's Get or Set accessor, or Nothing when it has none written.
    ''' </summary>
    Friend Function ElementAccessor(ByVal getter As Boolean) As EnvDTE.CodeFunction
        If m_model Is Nothing Then
            Dim [property] As IPropertySymbol = DirectCast(m_symbol, IPropertySymbol)
            Return CType(ElementForSymbol(If(getter, [property].GetMethod, [property].SetMethod)), EnvDTE.CodeFunction)
        End If
        Dim list As ElementList = If(getter, ElementList.Getter, ElementList.Setter)
        If SyntaxModel.ElementNodes(Node, list).Count = 0 Then
            Return Nothing
        End If
        Return CType(CodeElementFactory.Create(m_model, Me, list, 0, SyntaxModel.ElementNodes(Node, list)(0)), EnvDTE.CodeFunction)
    End Function

    ''' <summary>
    ''' An attribute's arguments as written, without the parentheses.
    ''' </summary>
    Friend ReadOnly Property AttributeValue As String
        Get
            Dim declaration As SyntaxNode = Node
            If TypeOf declaration Is VB.Syntax.AttributeSyntax Then
                Dim arguments As VB.Syntax.ArgumentListSyntax = DirectCast(declaration, VB.Syntax.AttributeSyntax).ArgumentList
                Return If(arguments Is Nothing, "", arguments.Arguments.ToString())
            End If
            Dim csArguments As CS.Syntax.AttributeArgumentListSyntax = DirectCast(declaration, CS.Syntax.AttributeSyntax).ArgumentList
            Return If(csArguments Is Nothing, "", csArguments.Arguments.ToString())
        End Get
    End Property

    ''' <summary>
    ''' What an attribute is written for, such as Assembly; empty for its declaration.
    ''' </summary>
    Friend ReadOnly Property AttributeTarget As String
        Get
            Dim declaration As SyntaxNode = Node
            If TypeOf declaration Is VB.Syntax.AttributeSyntax Then
                Dim target As VB.Syntax.AttributeTargetSyntax = DirectCast(declaration, VB.Syntax.AttributeSyntax).Target
                Return If(target Is Nothing, "", target.AttributeModifier.Text)
            End If
            Dim csTarget As CS.Syntax.AttributeTargetSpecifierSyntax = DirectCast(declaration.Parent, CS.Syntax.AttributeListSyntax).Target
            Return If(csTarget Is Nothing, "", csTarget.Identifier.Text)
        End Get
    End Property

    Friend ReadOnly Property ImportNamespace As String
        Get
            Dim declaration As SyntaxNode = Node
            If TypeOf declaration Is VB.Syntax.SimpleImportsClauseSyntax Then
                Return DirectCast(declaration, VB.Syntax.SimpleImportsClauseSyntax).Name.ToString()
            End If
            Return DirectCast(declaration, CS.Syntax.UsingDirectiveSyntax).NamespaceOrType.ToString()
        End Get
    End Property

    ''' <summary>
    ''' The alias that an import gives its namespace, or Nothing.
    ''' </summary>
    Friend ReadOnly Property ImportAlias As String
        Get
            Dim declaration As SyntaxNode = Node
            If TypeOf declaration Is VB.Syntax.SimpleImportsClauseSyntax Then
                Dim [alias] As VB.Syntax.ImportAliasClauseSyntax = DirectCast(declaration, VB.Syntax.SimpleImportsClauseSyntax).Alias
                Return If([alias] Is Nothing, Nothing, [alias].Identifier.Text)
            End If
            Dim csAlias As CS.Syntax.NameEqualsSyntax = DirectCast(declaration, CS.Syntax.UsingDirectiveSyntax).Alias
            Return If(csAlias Is Nothing, Nothing, csAlias.Name.ToString())
        End Get
    End Property

End Class

''' <summary>
''' Creates the code element of each kind.
''' </summary>
Friend Module CodeElementFactory

    Friend Function Create(ByVal model As FileCodeModel, ByVal owner As CodeElementBase, ByVal list As ElementList, ByVal index As Integer, ByVal node As SyntaxNode) As CodeElementBase
        Select Case SyntaxModel.KindOf(node)
            Case EnvDTE.vsCMElement.vsCMElementNamespace
                Return New CodeNamespace(model, owner, list, index)
            Case EnvDTE.vsCMElement.vsCMElementClass, EnvDTE.vsCMElement.vsCMElementModule
                Return New CodeClass(model, owner, list, index)
            Case EnvDTE.vsCMElement.vsCMElementStruct
                Return New CodeStruct(model, owner, list, index)
            Case EnvDTE.vsCMElement.vsCMElementInterface
                Return New CodeInterface(model, owner, list, index)
            Case EnvDTE.vsCMElement.vsCMElementEnum
                Return New CodeEnum(model, owner, list, index)
            Case EnvDTE.vsCMElement.vsCMElementDelegate
                Return New CodeDelegate(model, owner, list, index)
            Case EnvDTE.vsCMElement.vsCMElementFunction, EnvDTE.vsCMElement.vsCMElementDeclareDecl
                Return New CodeFunction(model, owner, list, index)
            Case EnvDTE.vsCMElement.vsCMElementProperty
                Return New CodeProperty(model, owner, list, index)
            Case EnvDTE.vsCMElement.vsCMElementVariable
                Return New CodeVariable(model, owner, list, index)
            Case EnvDTE.vsCMElement.vsCMElementEvent
                Return New CodeEvent(model, owner, list, index)
            Case EnvDTE.vsCMElement.vsCMElementParameter
                Return New CodeParameter(model, owner, list, index)
            Case EnvDTE.vsCMElement.vsCMElementAttribute
                Return New CodeAttribute(model, owner, list, index)
            Case EnvDTE.vsCMElement.vsCMElementImportStmt
                Return New CodeImport(model, owner, list, index)
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' The element of a symbol outside the project's source.
    ''' </summary>
    Friend Function CreateExternal(ByVal dte As EnvDTE.DTE, ByVal symbol As ISymbol) As CodeElementBase
        Select Case True
            Case TypeOf symbol Is INamespaceSymbol
                Return New CodeNamespace(dte, symbol)
            Case TypeOf symbol Is IMethodSymbol
                Return New CodeFunction(dte, symbol)
            Case TypeOf symbol Is IPropertySymbol
                Return New CodeProperty(dte, symbol)
            Case TypeOf symbol Is IFieldSymbol
                Return New CodeVariable(dte, symbol)
            Case TypeOf symbol Is IEventSymbol
                Return New CodeEvent(dte, symbol)
            Case TypeOf symbol Is IParameterSymbol
                Return New CodeParameter(dte, symbol)
            Case TypeOf symbol Is INamedTypeSymbol
                Select Case DirectCast(symbol, INamedTypeSymbol).TypeKind
                    Case TypeKind.Struct
                        Return New CodeStruct(dte, symbol)
                    Case TypeKind.Interface
                        Return New CodeInterface(dte, symbol)
                    Case TypeKind.Enum
                        Return New CodeEnum(dte, symbol)
                    Case TypeKind.Delegate
                        Return New CodeDelegate(dte, symbol)
                End Select
                Return New CodeClass(dte, symbol)
        End Select
        Return Nothing
    End Function

End Module

''' <summary>
''' A namespace.
''' </summary>
Public Class CodeNamespace
    Inherits CodeElementBase
    Implements EnvDTE.CodeNamespace
    Implements EnvDTE.CodeElement

    Friend Sub New(ByVal model As FileCodeModel, ByVal owner As CodeElementBase, ByVal list As ElementList, ByVal index As Integer)
        MyBase.New(model, owner, list, index)
    End Sub

    Friend Sub New(ByVal dte As EnvDTE.DTE, ByVal symbol As ISymbol)
        MyBase.New(dte, symbol)
    End Sub

    Public Function GetStartPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE.CodeNamespace.GetStartPoint, EnvDTE.CodeElement.GetStartPoint
        Return ElementGetStartPoint(Part)
    End Function

    Public Function GetEndPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE.CodeNamespace.GetEndPoint, EnvDTE.CodeElement.GetEndPoint
        Return ElementGetEndPoint(Part)
    End Function

    ''' <summary>
    ''' AddNamespace throws here, as do the other Add members and Remove below. Visual Studio writes
    ''' the new element into the file or deletes the given one.
    ''' </summary>
    Public Function AddNamespace(ByVal Name As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeNamespace Implements EnvDTE.CodeNamespace.AddNamespace
        Throw New NotImplementedException()
    End Function

    Public Function AddClass(ByVal Name As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal ImplementedInterfaces As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeClass Implements EnvDTE.CodeNamespace.AddClass
        Throw New NotImplementedException()
    End Function

    Public Function AddInterface(ByVal Name As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeInterface Implements EnvDTE.CodeNamespace.AddInterface
        Throw New NotImplementedException()
    End Function

    Public Function AddStruct(ByVal Name As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal ImplementedInterfaces As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeStruct Implements EnvDTE.CodeNamespace.AddStruct
        Throw New NotImplementedException()
    End Function

    Public Function AddEnum(ByVal Name As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeEnum Implements EnvDTE.CodeNamespace.AddEnum
        Throw New NotImplementedException()
    End Function

    Public Function AddDelegate(ByVal Name As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeDelegate Implements EnvDTE.CodeNamespace.AddDelegate
        Throw New NotImplementedException()
    End Function

    Public Sub Remove(ByVal Element As Object) Implements EnvDTE.CodeNamespace.Remove
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.CodeNamespace.DTE, EnvDTE.CodeElement.DTE
        Get
            Return ElementDTE
        End Get
    End Property

    Public ReadOnly Property Collection As EnvDTE.CodeElements Implements EnvDTE.CodeNamespace.Collection, EnvDTE.CodeElement.Collection
        Get
            Return ElementCollection
        End Get
    End Property

    Public Property Name As String Implements EnvDTE.CodeNamespace.Name, EnvDTE.CodeElement.Name
        Get
            Return ElementName
        End Get
        Set(value As String)
            ' Renaming throws here, unlike Visual Studio, which renames the namespace in the
            ' source. In this class only the DocComment setter writes anything.
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FullName As String Implements EnvDTE.CodeNamespace.FullName, EnvDTE.CodeElement.FullName
        Get
            Return ElementFullName
        End Get
    End Property

    Public ReadOnly Property ProjectItem As EnvDTE.ProjectItem Implements EnvDTE.CodeNamespace.ProjectItem, EnvDTE.CodeElement.ProjectItem
        Get
            Return ElementProjectItem
        End Get
    End Property

    Public ReadOnly Property Kind As EnvDTE.vsCMElement Implements EnvDTE.CodeNamespace.Kind, EnvDTE.CodeElement.Kind
        Get
            Return ElementKind
        End Get
    End Property

    Public ReadOnly Property IsCodeType As Boolean Implements EnvDTE.CodeNamespace.IsCodeType, EnvDTE.CodeElement.IsCodeType
        Get
            Return ElementIsCodeType
        End Get
    End Property

    Public ReadOnly Property InfoLocation As EnvDTE.vsCMInfoLocation Implements EnvDTE.CodeNamespace.InfoLocation, EnvDTE.CodeElement.InfoLocation
        Get
            Return ElementInfoLocation
        End Get
    End Property

    Public ReadOnly Property Children As EnvDTE.CodeElements Implements EnvDTE.CodeNamespace.Children, EnvDTE.CodeElement.Children
        Get
            ' Children throws here, whereas Visual Studio gives the elements declared in the
            ' namespace. Members below does give them.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Language As String Implements EnvDTE.CodeNamespace.Language, EnvDTE.CodeElement.Language
        Get
            Return ElementLanguage
        End Get
    End Property

    Public ReadOnly Property StartPoint As EnvDTE.TextPoint Implements EnvDTE.CodeNamespace.StartPoint, EnvDTE.CodeElement.StartPoint
        Get
            Return ElementStartPoint
        End Get
    End Property

    Public ReadOnly Property EndPoint As EnvDTE.TextPoint Implements EnvDTE.CodeNamespace.EndPoint, EnvDTE.CodeElement.EndPoint
        Get
            Return ElementEndPoint
        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object Implements EnvDTE.CodeNamespace.ExtenderNames, EnvDTE.CodeElement.ExtenderNames
        Get
            ' ExtenderNames throws here, as do Extender and ExtenderCATID below. Visual Studio
            ' gives the element's automation extenders through them.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE.CodeNamespace.Extender, EnvDTE.CodeElement.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID As String Implements EnvDTE.CodeNamespace.ExtenderCATID, EnvDTE.CodeElement.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As Object Implements EnvDTE.CodeNamespace.Parent
        Get
            Return ElementParent
        End Get
    End Property

    Public ReadOnly Property Members As EnvDTE.CodeElements Implements EnvDTE.CodeNamespace.Members
        Get
            Return ElementMembers
        End Get
    End Property

    Public Property DocComment As String Implements EnvDTE.CodeNamespace.DocComment
        Get
            Return ElementDocComment
        End Get
        Set(value As String)
            ElementDocComment = value
        End Set
    End Property

    Public Property Comment As String Implements EnvDTE.CodeNamespace.Comment
        Get
            ' Comment throws when read or set, unlike Visual Studio, which gives and replaces the
            ' plain comment above the element.
            Throw New NotImplementedException()
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

End Class

''' <summary>
''' A class, or a VB module.
''' </summary>
Public Class CodeClass
    Inherits CodeElementBase
    Implements EnvDTE80.CodeClass2
    Implements EnvDTE.CodeType
    Implements EnvDTE.CodeElement

    Friend Sub New(ByVal model As FileCodeModel, ByVal owner As CodeElementBase, ByVal list As ElementList, ByVal index As Integer)
        MyBase.New(model, owner, list, index)
    End Sub

    Friend Sub New(ByVal dte As EnvDTE.DTE, ByVal symbol As ISymbol)
        MyBase.New(dte, symbol)
    End Sub

    Public Function GetStartPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeClass2.GetStartPoint, EnvDTE.CodeClass.GetStartPoint, EnvDTE.CodeType.GetStartPoint, EnvDTE.CodeElement.GetStartPoint
        Return ElementGetStartPoint(Part)
    End Function

    Public Function GetEndPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeClass2.GetEndPoint, EnvDTE.CodeClass.GetEndPoint, EnvDTE.CodeType.GetEndPoint, EnvDTE.CodeElement.GetEndPoint
        Return ElementGetEndPoint(Part)
    End Function

    ''' <summary>
    ''' AddBase throws here, as does every other Add and Remove member of the class. Visual Studio
    ''' edits the declaration in the source.
    ''' </summary>
    Public Function AddBase(ByVal Base As Object, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeElement Implements EnvDTE80.CodeClass2.AddBase, EnvDTE.CodeClass.AddBase, EnvDTE.CodeType.AddBase
        Throw New NotImplementedException()
    End Function

    Public Function AddAttribute(ByVal Name As String, ByVal Value As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeAttribute Implements EnvDTE80.CodeClass2.AddAttribute, EnvDTE.CodeClass.AddAttribute, EnvDTE.CodeType.AddAttribute
        Throw New NotImplementedException()
    End Function

    Public Sub RemoveBase(ByVal Element As Object) Implements EnvDTE80.CodeClass2.RemoveBase, EnvDTE.CodeClass.RemoveBase, EnvDTE.CodeType.RemoveBase
        Throw New NotImplementedException()
    End Sub

    Public Sub RemoveMember(ByVal Element As Object) Implements EnvDTE80.CodeClass2.RemoveMember, EnvDTE.CodeClass.RemoveMember, EnvDTE.CodeType.RemoveMember
        Throw New NotImplementedException()
    End Sub

    Public Function AddImplementedInterface(ByVal Base As Object, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeInterface Implements EnvDTE80.CodeClass2.AddImplementedInterface, EnvDTE.CodeClass.AddImplementedInterface
        Throw New NotImplementedException()
    End Function

    Public Function AddFunction(ByVal Name As String, ByVal Kind As EnvDTE.vsCMFunction, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess), Optional ByVal Location As Object = Nothing) As EnvDTE.CodeFunction Implements EnvDTE80.CodeClass2.AddFunction, EnvDTE.CodeClass.AddFunction
        Throw New NotImplementedException()
    End Function

    Public Function AddVariable(ByVal Name As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess), Optional ByVal Location As Object = Nothing) As EnvDTE.CodeVariable Implements EnvDTE80.CodeClass2.AddVariable, EnvDTE.CodeClass.AddVariable
        Throw New NotImplementedException()
    End Function

    Public Function AddProperty(ByVal GetterName As String, ByVal PutterName As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess), Optional ByVal Location As Object = Nothing) As EnvDTE.CodeProperty Implements EnvDTE80.CodeClass2.AddProperty, EnvDTE.CodeClass.AddProperty
        Throw New NotImplementedException()
    End Function

    Public Function AddClass(ByVal Name As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal ImplementedInterfaces As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeClass Implements EnvDTE80.CodeClass2.AddClass, EnvDTE.CodeClass.AddClass
        Throw New NotImplementedException()
    End Function

    Public Function AddStruct(ByVal Name As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal ImplementedInterfaces As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeStruct Implements EnvDTE80.CodeClass2.AddStruct, EnvDTE.CodeClass.AddStruct
        Throw New NotImplementedException()
    End Function

    Public Function AddEnum(ByVal Name As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeEnum Implements EnvDTE80.CodeClass2.AddEnum, EnvDTE.CodeClass.AddEnum
        Throw New NotImplementedException()
    End Function

    Public Function AddDelegate(ByVal Name As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeDelegate Implements EnvDTE80.CodeClass2.AddDelegate, EnvDTE.CodeClass.AddDelegate
        Throw New NotImplementedException()
    End Function

    Public Sub RemoveInterface(ByVal Element As Object) Implements EnvDTE80.CodeClass2.RemoveInterface, EnvDTE.CodeClass.RemoveInterface
        Throw New NotImplementedException()
    End Sub

    Public Function AddEvent(ByVal Name As String, ByVal FullDelegateName As String, Optional ByVal CreatePropertyStyleEvent As Boolean = False, Optional ByVal Location As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE80.CodeEvent Implements EnvDTE80.CodeClass2.AddEvent
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE80.CodeClass2.DTE, EnvDTE.CodeClass.DTE, EnvDTE.CodeType.DTE, EnvDTE.CodeElement.DTE
        Get
            Return ElementDTE
        End Get
    End Property

    Public ReadOnly Property Collection As EnvDTE.CodeElements Implements EnvDTE80.CodeClass2.Collection, EnvDTE.CodeClass.Collection, EnvDTE.CodeType.Collection, EnvDTE.CodeElement.Collection
        Get
            Return ElementCollection
        End Get
    End Property

    Public Property Name As String Implements EnvDTE80.CodeClass2.Name, EnvDTE.CodeClass.Name, EnvDTE.CodeType.Name, EnvDTE.CodeElement.Name
        Get
            Return ElementName
        End Get
        Set(value As String)
            ' Renaming throws, as does each setter of this class except DocComment's. Visual
            ' Studio writes such changes into the source.
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FullName As String Implements EnvDTE80.CodeClass2.FullName, EnvDTE.CodeClass.FullName, EnvDTE.CodeType.FullName, EnvDTE.CodeElement.FullName
        Get
            Return ElementFullName
        End Get
    End Property

    Public ReadOnly Property ProjectItem As EnvDTE.ProjectItem Implements EnvDTE80.CodeClass2.ProjectItem, EnvDTE.CodeClass.ProjectItem, EnvDTE.CodeType.ProjectItem, EnvDTE.CodeElement.ProjectItem
        Get
            Return ElementProjectItem
        End Get
    End Property

    Public ReadOnly Property Kind As EnvDTE.vsCMElement Implements EnvDTE80.CodeClass2.Kind, EnvDTE.CodeClass.Kind, EnvDTE.CodeType.Kind, EnvDTE.CodeElement.Kind
        Get
            Return ElementKind
        End Get
    End Property

    Public ReadOnly Property IsCodeType As Boolean Implements EnvDTE80.CodeClass2.IsCodeType, EnvDTE.CodeClass.IsCodeType, EnvDTE.CodeType.IsCodeType, EnvDTE.CodeElement.IsCodeType
        Get
            Return ElementIsCodeType
        End Get
    End Property

    Public ReadOnly Property InfoLocation As EnvDTE.vsCMInfoLocation Implements EnvDTE80.CodeClass2.InfoLocation, EnvDTE.CodeClass.InfoLocation, EnvDTE.CodeType.InfoLocation, EnvDTE.CodeElement.InfoLocation
        Get
            Return ElementInfoLocation
        End Get
    End Property

    Public ReadOnly Property Children As EnvDTE.CodeElements Implements EnvDTE80.CodeClass2.Children, EnvDTE.CodeClass.Children, EnvDTE.CodeType.Children, EnvDTE.CodeElement.Children
        Get
            ' Children throws here, whereas Visual Studio gives the elements inside the class's
            ' declaration. Members below gives the members.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Language As String Implements EnvDTE80.CodeClass2.Language, EnvDTE.CodeClass.Language, EnvDTE.CodeType.Language, EnvDTE.CodeElement.Language
        Get
            Return ElementLanguage
        End Get
    End Property

    Public ReadOnly Property StartPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeClass2.StartPoint, EnvDTE.CodeClass.StartPoint, EnvDTE.CodeType.StartPoint, EnvDTE.CodeElement.StartPoint
        Get
            Return ElementStartPoint
        End Get
    End Property

    Public ReadOnly Property EndPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeClass2.EndPoint, EnvDTE.CodeClass.EndPoint, EnvDTE.CodeType.EndPoint, EnvDTE.CodeElement.EndPoint
        Get
            Return ElementEndPoint
        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object Implements EnvDTE80.CodeClass2.ExtenderNames, EnvDTE.CodeClass.ExtenderNames, EnvDTE.CodeType.ExtenderNames, EnvDTE.CodeElement.ExtenderNames
        Get
            ' ExtenderNames, Extender and ExtenderCATID all throw here, where Visual Studio gives
            ' the element's automation extenders.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE80.CodeClass2.Extender, EnvDTE.CodeClass.Extender, EnvDTE.CodeType.Extender, EnvDTE.CodeElement.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID As String Implements EnvDTE80.CodeClass2.ExtenderCATID, EnvDTE.CodeClass.ExtenderCATID, EnvDTE.CodeType.ExtenderCATID, EnvDTE.CodeElement.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As Object Implements EnvDTE80.CodeClass2.Parent, EnvDTE.CodeClass.Parent, EnvDTE.CodeType.Parent
        Get
            Return ElementParent
        End Get
    End Property

    Public ReadOnly Property [Namespace] As EnvDTE.CodeNamespace Implements EnvDTE80.CodeClass2.Namespace, EnvDTE.CodeClass.Namespace, EnvDTE.CodeType.Namespace
        Get
            Return ElementNamespace
        End Get
    End Property

    Public ReadOnly Property Bases As EnvDTE.CodeElements Implements EnvDTE80.CodeClass2.Bases, EnvDTE.CodeClass.Bases, EnvDTE.CodeType.Bases
        Get
            Return ElementBases
        End Get
    End Property

    Public ReadOnly Property Members As EnvDTE.CodeElements Implements EnvDTE80.CodeClass2.Members, EnvDTE.CodeClass.Members, EnvDTE.CodeType.Members
        Get
            Return ElementMembers
        End Get
    End Property

    Public Property Access As EnvDTE.vsCMAccess Implements EnvDTE80.CodeClass2.Access, EnvDTE.CodeClass.Access, EnvDTE.CodeType.Access
        Get
            Return ElementAccess
        End Get
        Set(value As EnvDTE.vsCMAccess)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Attributes As EnvDTE.CodeElements Implements EnvDTE80.CodeClass2.Attributes, EnvDTE.CodeClass.Attributes, EnvDTE.CodeType.Attributes
        Get
            Return ElementAttributes
        End Get
    End Property

    Public Property DocComment As String Implements EnvDTE80.CodeClass2.DocComment, EnvDTE.CodeClass.DocComment, EnvDTE.CodeType.DocComment
        Get
            Return ElementDocComment
        End Get
        Set(value As String)
            ElementDocComment = value
        End Set
    End Property

    Public Property Comment As String Implements EnvDTE80.CodeClass2.Comment, EnvDTE.CodeClass.Comment, EnvDTE.CodeType.Comment
        Get
            ' Comment throws when read or set, unlike Visual Studio, which gives and replaces the
            ' plain comment above the class.
            Throw New NotImplementedException()
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property IsDerivedFrom(ByVal FullName As String) As Boolean Implements EnvDTE80.CodeClass2.IsDerivedFrom, EnvDTE.CodeClass.IsDerivedFrom, EnvDTE.CodeType.IsDerivedFrom
        Get
            ' IsDerivedFrom throws here, unlike Visual Studio, which tells whether the class
            ' derives from the type with the given full name.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property DerivedTypes As EnvDTE.CodeElements Implements EnvDTE80.CodeClass2.DerivedTypes, EnvDTE.CodeClass.DerivedTypes, EnvDTE.CodeType.DerivedTypes
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ImplementedInterfaces As EnvDTE.CodeElements Implements EnvDTE80.CodeClass2.ImplementedInterfaces, EnvDTE.CodeClass.ImplementedInterfaces
        Get
            Return ElementImplementedInterfaces
        End Get
    End Property

    Public Property IsAbstract As Boolean Implements EnvDTE80.CodeClass2.IsAbstract, EnvDTE.CodeClass.IsAbstract
        Get
            Return ElementIsAbstract
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property ClassKind As EnvDTE80.vsCMClassKind Implements EnvDTE80.CodeClass2.ClassKind
        Get
            ' ClassKind throws when read or set, whereas Visual Studio gives and changes the kind
            ' of class, such as a partial one.
            Throw New NotImplementedException()
        End Get
        Set(value As EnvDTE80.vsCMClassKind)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property PartialClasses As EnvDTE.CodeElements Implements EnvDTE80.CodeClass2.PartialClasses
        Get
            ' PartialClasses throws, whereas Visual Studio gives the partial declarations of the
            ' class. Parts below throws too.
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property DataTypeKind As EnvDTE80.vsCMDataTypeKind Implements EnvDTE80.CodeClass2.DataTypeKind
        Get
            ' DataTypeKind throws when read or set, unlike Visual Studio, which tells whether the
            ' type is a main, partial or module type.
            Throw New NotImplementedException()
        End Get
        Set(value As EnvDTE80.vsCMDataTypeKind)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Parts As EnvDTE.CodeElements Implements EnvDTE80.CodeClass2.Parts
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property InheritanceKind As EnvDTE80.vsCMInheritanceKind Implements EnvDTE80.CodeClass2.InheritanceKind
        Get
            ' InheritanceKind throws when read or set, whereas Visual Studio tells whether the
            ' class is abstract, sealed or declared new.
            Throw New NotImplementedException()
        End Get
        Set(value As EnvDTE80.vsCMInheritanceKind)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property IsGeneric As Boolean Implements EnvDTE80.CodeClass2.IsGeneric
        Get
            Return ElementIsGeneric
        End Get
    End Property

    Public Property IsShared As Boolean Implements EnvDTE80.CodeClass2.IsShared
        Get
            Return ElementIsShared
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

End Class

''' <summary>
''' A structure.
''' </summary>
Public Class CodeStruct
    Inherits CodeElementBase
    Implements EnvDTE80.CodeStruct2
    Implements EnvDTE.CodeType
    Implements EnvDTE.CodeElement

    Friend Sub New(ByVal model As FileCodeModel, ByVal owner As CodeElementBase, ByVal list As ElementList, ByVal index As Integer)
        MyBase.New(model, owner, list, index)
    End Sub

    Friend Sub New(ByVal dte As EnvDTE.DTE, ByVal symbol As ISymbol)
        MyBase.New(dte, symbol)
    End Sub

    Public Function GetStartPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeStruct2.GetStartPoint, EnvDTE.CodeStruct.GetStartPoint, EnvDTE.CodeType.GetStartPoint, EnvDTE.CodeElement.GetStartPoint
        Return ElementGetStartPoint(Part)
    End Function

    Public Function GetEndPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeStruct2.GetEndPoint, EnvDTE.CodeStruct.GetEndPoint, EnvDTE.CodeType.GetEndPoint, EnvDTE.CodeElement.GetEndPoint
        Return ElementGetEndPoint(Part)
    End Function

    ''' <summary>
    ''' AddBase throws here, as does every other Add and Remove member of the structure. Visual
    ''' Studio edits the source.
    ''' </summary>
    Public Function AddBase(ByVal Base As Object, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeElement Implements EnvDTE80.CodeStruct2.AddBase, EnvDTE.CodeStruct.AddBase, EnvDTE.CodeType.AddBase
        Throw New NotImplementedException()
    End Function

    Public Function AddAttribute(ByVal Name As String, ByVal Value As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeAttribute Implements EnvDTE80.CodeStruct2.AddAttribute, EnvDTE.CodeStruct.AddAttribute, EnvDTE.CodeType.AddAttribute
        Throw New NotImplementedException()
    End Function

    Public Sub RemoveBase(ByVal Element As Object) Implements EnvDTE80.CodeStruct2.RemoveBase, EnvDTE.CodeStruct.RemoveBase, EnvDTE.CodeType.RemoveBase
        Throw New NotImplementedException()
    End Sub

    Public Sub RemoveMember(ByVal Element As Object) Implements EnvDTE80.CodeStruct2.RemoveMember, EnvDTE.CodeStruct.RemoveMember, EnvDTE.CodeType.RemoveMember
        Throw New NotImplementedException()
    End Sub

    Public Function AddImplementedInterface(ByVal Base As Object, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeInterface Implements EnvDTE80.CodeStruct2.AddImplementedInterface, EnvDTE.CodeStruct.AddImplementedInterface
        Throw New NotImplementedException()
    End Function

    Public Function AddFunction(ByVal Name As String, ByVal Kind As EnvDTE.vsCMFunction, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess), Optional ByVal Location As Object = Nothing) As EnvDTE.CodeFunction Implements EnvDTE80.CodeStruct2.AddFunction, EnvDTE.CodeStruct.AddFunction
        Throw New NotImplementedException()
    End Function

    Public Function AddVariable(ByVal Name As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess), Optional ByVal Location As Object = Nothing) As EnvDTE.CodeVariable Implements EnvDTE80.CodeStruct2.AddVariable, EnvDTE.CodeStruct.AddVariable
        Throw New NotImplementedException()
    End Function

    Public Function AddProperty(ByVal GetterName As String, ByVal PutterName As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess), Optional ByVal Location As Object = Nothing) As EnvDTE.CodeProperty Implements EnvDTE80.CodeStruct2.AddProperty, EnvDTE.CodeStruct.AddProperty
        Throw New NotImplementedException()
    End Function

    Public Function AddClass(ByVal Name As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal ImplementedInterfaces As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeClass Implements EnvDTE80.CodeStruct2.AddClass, EnvDTE.CodeStruct.AddClass
        Throw New NotImplementedException()
    End Function

    Public Function AddStruct(ByVal Name As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal ImplementedInterfaces As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeStruct Implements EnvDTE80.CodeStruct2.AddStruct, EnvDTE.CodeStruct.AddStruct
        Throw New NotImplementedException()
    End Function

    Public Function AddEnum(ByVal Name As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeEnum Implements EnvDTE80.CodeStruct2.AddEnum, EnvDTE.CodeStruct.AddEnum
        Throw New NotImplementedException()
    End Function

    Public Function AddDelegate(ByVal Name As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeDelegate Implements EnvDTE80.CodeStruct2.AddDelegate, EnvDTE.CodeStruct.AddDelegate
        Throw New NotImplementedException()
    End Function

    Public Sub RemoveInterface(ByVal Element As Object) Implements EnvDTE80.CodeStruct2.RemoveInterface, EnvDTE.CodeStruct.RemoveInterface
        Throw New NotImplementedException()
    End Sub

    Public Function AddEvent(ByVal Name As String, ByVal FullDelegateName As String, Optional ByVal CreatePropertyStyleEvent As Boolean = False, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE80.CodeEvent Implements EnvDTE80.CodeStruct2.AddEvent
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE80.CodeStruct2.DTE, EnvDTE.CodeStruct.DTE, EnvDTE.CodeType.DTE, EnvDTE.CodeElement.DTE
        Get
            Return ElementDTE
        End Get
    End Property

    Public ReadOnly Property Collection As EnvDTE.CodeElements Implements EnvDTE80.CodeStruct2.Collection, EnvDTE.CodeStruct.Collection, EnvDTE.CodeType.Collection, EnvDTE.CodeElement.Collection
        Get
            Return ElementCollection
        End Get
    End Property

    Public Property Name As String Implements EnvDTE80.CodeStruct2.Name, EnvDTE.CodeStruct.Name, EnvDTE.CodeType.Name, EnvDTE.CodeElement.Name
        Get
            Return ElementName
        End Get
        Set(value As String)
            ' Renaming throws, as does each setter of this class except DocComment's. Visual
            ' Studio writes such changes into the source.
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FullName As String Implements EnvDTE80.CodeStruct2.FullName, EnvDTE.CodeStruct.FullName, EnvDTE.CodeType.FullName, EnvDTE.CodeElement.FullName
        Get
            Return ElementFullName
        End Get
    End Property

    Public ReadOnly Property ProjectItem As EnvDTE.ProjectItem Implements EnvDTE80.CodeStruct2.ProjectItem, EnvDTE.CodeStruct.ProjectItem, EnvDTE.CodeType.ProjectItem, EnvDTE.CodeElement.ProjectItem
        Get
            Return ElementProjectItem
        End Get
    End Property

    Public ReadOnly Property Kind As EnvDTE.vsCMElement Implements EnvDTE80.CodeStruct2.Kind, EnvDTE.CodeStruct.Kind, EnvDTE.CodeType.Kind, EnvDTE.CodeElement.Kind
        Get
            Return ElementKind
        End Get
    End Property

    Public ReadOnly Property IsCodeType As Boolean Implements EnvDTE80.CodeStruct2.IsCodeType, EnvDTE.CodeStruct.IsCodeType, EnvDTE.CodeType.IsCodeType, EnvDTE.CodeElement.IsCodeType
        Get
            Return ElementIsCodeType
        End Get
    End Property

    Public ReadOnly Property InfoLocation As EnvDTE.vsCMInfoLocation Implements EnvDTE80.CodeStruct2.InfoLocation, EnvDTE.CodeStruct.InfoLocation, EnvDTE.CodeType.InfoLocation, EnvDTE.CodeElement.InfoLocation
        Get
            Return ElementInfoLocation
        End Get
    End Property

    Public ReadOnly Property Children As EnvDTE.CodeElements Implements EnvDTE80.CodeStruct2.Children, EnvDTE.CodeStruct.Children, EnvDTE.CodeType.Children, EnvDTE.CodeElement.Children
        Get
            ' Children throws here, whereas Visual Studio gives the elements inside the
            ' structure's declaration. Members gives the members.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Language As String Implements EnvDTE80.CodeStruct2.Language, EnvDTE.CodeStruct.Language, EnvDTE.CodeType.Language, EnvDTE.CodeElement.Language
        Get
            Return ElementLanguage
        End Get
    End Property

    Public ReadOnly Property StartPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeStruct2.StartPoint, EnvDTE.CodeStruct.StartPoint, EnvDTE.CodeType.StartPoint, EnvDTE.CodeElement.StartPoint
        Get
            Return ElementStartPoint
        End Get
    End Property

    Public ReadOnly Property EndPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeStruct2.EndPoint, EnvDTE.CodeStruct.EndPoint, EnvDTE.CodeType.EndPoint, EnvDTE.CodeElement.EndPoint
        Get
            Return ElementEndPoint
        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object Implements EnvDTE80.CodeStruct2.ExtenderNames, EnvDTE.CodeStruct.ExtenderNames, EnvDTE.CodeType.ExtenderNames, EnvDTE.CodeElement.ExtenderNames
        Get
            ' The three extender members throw here, where Visual Studio gives the element's
            ' automation extenders.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE80.CodeStruct2.Extender, EnvDTE.CodeStruct.Extender, EnvDTE.CodeType.Extender, EnvDTE.CodeElement.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID As String Implements EnvDTE80.CodeStruct2.ExtenderCATID, EnvDTE.CodeStruct.ExtenderCATID, EnvDTE.CodeType.ExtenderCATID, EnvDTE.CodeElement.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As Object Implements EnvDTE80.CodeStruct2.Parent, EnvDTE.CodeStruct.Parent, EnvDTE.CodeType.Parent
        Get
            Return ElementParent
        End Get
    End Property

    Public ReadOnly Property [Namespace] As EnvDTE.CodeNamespace Implements EnvDTE80.CodeStruct2.Namespace, EnvDTE.CodeStruct.Namespace, EnvDTE.CodeType.Namespace
        Get
            Return ElementNamespace
        End Get
    End Property

    Public ReadOnly Property Bases As EnvDTE.CodeElements Implements EnvDTE80.CodeStruct2.Bases, EnvDTE.CodeStruct.Bases, EnvDTE.CodeType.Bases
        Get
            Return ElementBases
        End Get
    End Property

    Public ReadOnly Property Members As EnvDTE.CodeElements Implements EnvDTE80.CodeStruct2.Members, EnvDTE.CodeStruct.Members, EnvDTE.CodeType.Members
        Get
            Return ElementMembers
        End Get
    End Property

    Public Property Access As EnvDTE.vsCMAccess Implements EnvDTE80.CodeStruct2.Access, EnvDTE.CodeStruct.Access, EnvDTE.CodeType.Access
        Get
            Return ElementAccess
        End Get
        Set(value As EnvDTE.vsCMAccess)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Attributes As EnvDTE.CodeElements Implements EnvDTE80.CodeStruct2.Attributes, EnvDTE.CodeStruct.Attributes, EnvDTE.CodeType.Attributes
        Get
            Return ElementAttributes
        End Get
    End Property

    Public Property DocComment As String Implements EnvDTE80.CodeStruct2.DocComment, EnvDTE.CodeStruct.DocComment, EnvDTE.CodeType.DocComment
        Get
            Return ElementDocComment
        End Get
        Set(value As String)
            ElementDocComment = value
        End Set
    End Property

    Public Property Comment As String Implements EnvDTE80.CodeStruct2.Comment, EnvDTE.CodeStruct.Comment, EnvDTE.CodeType.Comment
        Get
            ' Comment throws when read or set, unlike Visual Studio, which gives and replaces the
            ' plain comment above the structure.
            Throw New NotImplementedException()
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property IsDerivedFrom(ByVal FullName As String) As Boolean Implements EnvDTE80.CodeStruct2.IsDerivedFrom, EnvDTE.CodeStruct.IsDerivedFrom, EnvDTE.CodeType.IsDerivedFrom
        Get
            ' IsDerivedFrom throws here, unlike Visual Studio, which tells whether the structure
            ' derives from the named type.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property DerivedTypes As EnvDTE.CodeElements Implements EnvDTE80.CodeStruct2.DerivedTypes, EnvDTE.CodeStruct.DerivedTypes, EnvDTE.CodeType.DerivedTypes
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ImplementedInterfaces As EnvDTE.CodeElements Implements EnvDTE80.CodeStruct2.ImplementedInterfaces, EnvDTE.CodeStruct.ImplementedInterfaces
        Get
            Return ElementImplementedInterfaces
        End Get
    End Property

    Public Property IsAbstract As Boolean Implements EnvDTE80.CodeStruct2.IsAbstract, EnvDTE.CodeStruct.IsAbstract
        Get
            Return ElementIsAbstract
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property IsGeneric As Boolean Implements EnvDTE80.CodeStruct2.IsGeneric
        Get
            Return ElementIsGeneric
        End Get
    End Property

    Public Property DataTypeKind As EnvDTE80.vsCMDataTypeKind Implements EnvDTE80.CodeStruct2.DataTypeKind
        Get
            ' DataTypeKind throws when read or set, whereas Visual Studio tells whether the
            ' structure is a main or a partial type.
            Throw New NotImplementedException()
        End Get
        Set(value As EnvDTE80.vsCMDataTypeKind)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Parts As EnvDTE.CodeElements Implements EnvDTE80.CodeStruct2.Parts
        Get
            ' Parts throws here, whereas Visual Studio gives the partial declarations of the
            ' structure.
            Throw New NotImplementedException()
        End Get
    End Property

End Class

''' <summary>
''' An interface.
''' </summary>
Public Class CodeInterface
    Inherits CodeElementBase
    Implements EnvDTE80.CodeInterface2
    Implements EnvDTE.CodeType
    Implements EnvDTE.CodeElement

    Friend Sub New(ByVal model As FileCodeModel, ByVal owner As CodeElementBase, ByVal list As ElementList, ByVal index As Integer)
        MyBase.New(model, owner, list, index)
    End Sub

    Friend Sub New(ByVal dte As EnvDTE.DTE, ByVal symbol As ISymbol)
        MyBase.New(dte, symbol)
    End Sub

    Public Function GetStartPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeInterface2.GetStartPoint, EnvDTE.CodeInterface.GetStartPoint, EnvDTE.CodeType.GetStartPoint, EnvDTE.CodeElement.GetStartPoint
        Return ElementGetStartPoint(Part)
    End Function

    Public Function GetEndPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeInterface2.GetEndPoint, EnvDTE.CodeInterface.GetEndPoint, EnvDTE.CodeType.GetEndPoint, EnvDTE.CodeElement.GetEndPoint
        Return ElementGetEndPoint(Part)
    End Function

    Public Function AddBase(ByVal Base As Object, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeElement Implements EnvDTE80.CodeInterface2.AddBase, EnvDTE.CodeInterface.AddBase, EnvDTE.CodeType.AddBase
        ' AddBase throws here, as does every other Add and Remove member of the interface. Visual
        ' Studio edits the source.
        Throw New NotImplementedException()
    End Function

    Public Function AddAttribute(ByVal Name As String, ByVal Value As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeAttribute Implements EnvDTE80.CodeInterface2.AddAttribute, EnvDTE.CodeInterface.AddAttribute, EnvDTE.CodeType.AddAttribute
        Throw New NotImplementedException()
    End Function

    Public Sub RemoveBase(ByVal Element As Object) Implements EnvDTE80.CodeInterface2.RemoveBase, EnvDTE.CodeInterface.RemoveBase, EnvDTE.CodeType.RemoveBase
        Throw New NotImplementedException()
    End Sub

    Public Sub RemoveMember(ByVal Element As Object) Implements EnvDTE80.CodeInterface2.RemoveMember, EnvDTE.CodeInterface.RemoveMember, EnvDTE.CodeType.RemoveMember
        Throw New NotImplementedException()
    End Sub

    Public Function AddFunction(ByVal Name As String, ByVal Kind As EnvDTE.vsCMFunction, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE.CodeFunction Implements EnvDTE80.CodeInterface2.AddFunction, EnvDTE.CodeInterface.AddFunction
        Throw New NotImplementedException()
    End Function

    Public Function AddProperty(ByVal GetterName As String, ByVal PutterName As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess), Optional ByVal Location As Object = Nothing) As EnvDTE.CodeProperty Implements EnvDTE80.CodeInterface2.AddProperty, EnvDTE.CodeInterface.AddProperty
        Throw New NotImplementedException()
    End Function

    Public Function AddEvent(ByVal Name As String, ByVal FullDelegateName As String, Optional ByVal CreatePropertyStyleEvent As Boolean = False, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = CType(32, EnvDTE.vsCMAccess)) As EnvDTE80.CodeEvent Implements EnvDTE80.CodeInterface2.AddEvent
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE80.CodeInterface2.DTE, EnvDTE.CodeInterface.DTE, EnvDTE.CodeType.DTE, EnvDTE.CodeElement.DTE
        Get
            Return ElementDTE
        End Get
    End Property

    Public ReadOnly Property Collection As EnvDTE.CodeElements Implements EnvDTE80.CodeInterface2.Collection, EnvDTE.CodeInterface.Collection, EnvDTE.CodeType.Collection, EnvDTE.CodeElement.Collection
        Get
            Return ElementCollection
        End Get
    End Property

    Public Property Name As String Implements EnvDTE80.CodeInterface2.Name, EnvDTE.CodeInterface.Name, EnvDTE.CodeType.Name, EnvDTE.CodeElement.Name
        Get
            Return ElementName
        End Get
        Set(value As String)
            ' Renaming throws, as does each setter here except DocComment's. Visual Studio writes
            ' such changes into the source.
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FullName As String Implements EnvDTE80.CodeInterface2.FullName, EnvDTE.CodeInterface.FullName, EnvDTE.CodeType.FullName, EnvDTE.CodeElement.FullName
        Get
            Return ElementFullName
        End Get
    End Property

    Public ReadOnly Property ProjectItem As EnvDTE.ProjectItem Implements EnvDTE80.CodeInterface2.ProjectItem, EnvDTE.CodeInterface.ProjectItem, EnvDTE.CodeType.ProjectItem, EnvDTE.CodeElement.ProjectItem
        Get
            Return ElementProjectItem
        End Get
    End Property

    Public ReadOnly Property Kind As EnvDTE.vsCMElement Implements EnvDTE80.CodeInterface2.Kind, EnvDTE.CodeInterface.Kind, EnvDTE.CodeType.Kind, EnvDTE.CodeElement.Kind
        Get
            Return ElementKind
        End Get
    End Property

    Public ReadOnly Property IsCodeType As Boolean Implements EnvDTE80.CodeInterface2.IsCodeType, EnvDTE.CodeInterface.IsCodeType, EnvDTE.CodeType.IsCodeType, EnvDTE.CodeElement.IsCodeType
        Get
            Return ElementIsCodeType
        End Get
    End Property

    Public ReadOnly Property InfoLocation As EnvDTE.vsCMInfoLocation Implements EnvDTE80.CodeInterface2.InfoLocation, EnvDTE.CodeInterface.InfoLocation, EnvDTE.CodeType.InfoLocation, EnvDTE.CodeElement.InfoLocation
        Get
            Return ElementInfoLocation
        End Get
    End Property

    Public ReadOnly Property Children As EnvDTE.CodeElements Implements EnvDTE80.CodeInterface2.Children, EnvDTE.CodeInterface.Children, EnvDTE.CodeType.Children, EnvDTE.CodeElement.Children
        Get
            ' Children throws here, whereas Visual Studio gives the elements inside the
            ' interface's declaration. Members gives the members.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Language As String Implements EnvDTE80.CodeInterface2.Language, EnvDTE.CodeInterface.Language, EnvDTE.CodeType.Language, EnvDTE.CodeElement.Language
        Get
            Return ElementLanguage
        End Get
    End Property

    Public ReadOnly Property StartPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeInterface2.StartPoint, EnvDTE.CodeInterface.StartPoint, EnvDTE.CodeType.StartPoint, EnvDTE.CodeElement.StartPoint
        Get
            Return ElementStartPoint
        End Get
    End Property

    Public ReadOnly Property EndPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeInterface2.EndPoint, EnvDTE.CodeInterface.EndPoint, EnvDTE.CodeType.EndPoint, EnvDTE.CodeElement.EndPoint
        Get
            Return ElementEndPoint
        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object Implements EnvDTE80.CodeInterface2.ExtenderNames, EnvDTE.CodeInterface.ExtenderNames, EnvDTE.CodeType.ExtenderNames, EnvDTE.CodeElement.ExtenderNames
        Get
            ' ExtenderNames, Extender and ExtenderCATID throw here, where Visual Studio gives the
            ' element's automation extenders.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE80.CodeInterface2.Extender, EnvDTE.CodeInterface.Extender, EnvDTE.CodeType.Extender, EnvDTE.CodeElement.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID As String Implements EnvDTE80.CodeInterface2.ExtenderCATID, EnvDTE.CodeInterface.ExtenderCATID, EnvDTE.CodeType.ExtenderCATID, EnvDTE.CodeElement.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As Object Implements EnvDTE80.CodeInterface2.Parent, EnvDTE.CodeInterface.Parent, EnvDTE.CodeType.Parent
        Get
            Return ElementParent
        End Get
    End Property

    Public ReadOnly Property [Namespace] As EnvDTE.CodeNamespace Implements EnvDTE80.CodeInterface2.Namespace, EnvDTE.CodeInterface.Namespace, EnvDTE.CodeType.Namespace
        Get
            Return ElementNamespace
        End Get
    End Property

    Public ReadOnly Property Bases As EnvDTE.CodeElements Implements EnvDTE80.CodeInterface2.Bases, EnvDTE.CodeInterface.Bases, EnvDTE.CodeType.Bases
        Get
            Return ElementBases
        End Get
    End Property

    Public ReadOnly Property Members As EnvDTE.CodeElements Implements EnvDTE80.CodeInterface2.Members, EnvDTE.CodeInterface.Members, EnvDTE.CodeType.Members
        Get
            Return ElementMembers
        End Get
    End Property

    Public Property Access As EnvDTE.vsCMAccess Implements EnvDTE80.CodeInterface2.Access, EnvDTE.CodeInterface.Access, EnvDTE.CodeType.Access
        Get
            Return ElementAccess
        End Get
        Set(value As EnvDTE.vsCMAccess)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Attributes As EnvDTE.CodeElements Implements EnvDTE80.CodeInterface2.Attributes, EnvDTE.CodeInterface.Attributes, EnvDTE.CodeType.Attributes
        Get
            Return ElementAttributes
        End Get
    End Property

    Public Property DocComment As String Implements EnvDTE80.CodeInterface2.DocComment, EnvDTE.CodeInterface.DocComment, EnvDTE.CodeType.DocComment
        Get
            Return ElementDocComment
        End Get
        Set(value As String)
            ElementDocComment = value
        End Set
    End Property

    Public Property Comment As String Implements EnvDTE80.CodeInterface2.Comment, EnvDTE.CodeInterface.Comment, EnvDTE.CodeType.Comment
        Get
            ' Comment throws when read or set, unlike Visual Studio, which gives and replaces the
            ' plain comment above the interface.
            Throw New NotImplementedException()
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property IsDerivedFrom(ByVal FullName As String) As Boolean Implements EnvDTE80.CodeInterface2.IsDerivedFrom, EnvDTE.CodeInterface.IsDerivedFrom, EnvDTE.CodeType.IsDerivedFrom
        Get
            ' IsDerivedFrom throws here, unlike Visual Studio, which tells whether the interface
            ' inherits the named type.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property DerivedTypes As EnvDTE.CodeElements Implements EnvDTE80.CodeInterface2.DerivedTypes, EnvDTE.CodeInterface.DerivedTypes, EnvDTE.CodeType.DerivedTypes
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsGeneric As Boolean Implements EnvDTE80.CodeInterface2.IsGeneric
        Get
            Return ElementIsGeneric
        End Get
    End Property

    Public Property DataTypeKind As EnvDTE80.vsCMDataTypeKind Implements EnvDTE80.CodeInterface2.DataTypeKind
        Get
            ' DataTypeKind throws when read or set, whereas Visual Studio tells whether the
            ' interface is a main or a partial type.
            Throw New NotImplementedException()
        End Get
        Set(value As EnvDTE80.vsCMDataTypeKind)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Parts As EnvDTE.CodeElements Implements EnvDTE80.CodeInterface2.Parts
        Get
            ' Parts throws here, whereas Visual Studio gives the partial declarations of the
            ' interface.
            Throw New NotImplementedException()
        End Get
    End Property

End Class

''' <summary>
''' An enumeration; its members are variables.
''' </summary>
Public Class CodeEnum
    Inherits CodeElementBase
    Implements EnvDTE.CodeEnum
    Implements EnvDTE.CodeType
    Implements EnvDTE.CodeElement

    Friend Sub New(ByVal model As FileCodeModel, ByVal owner As CodeElementBase, ByVal list As ElementList, ByVal index As Integer)
        MyBase.New(model, owner, list, index)
    End Sub

    Friend Sub New(ByVal dte As EnvDTE.DTE, ByVal symbol As ISymbol)
        MyBase.New(dte, symbol)
    End Sub

    Public Function GetStartPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE.CodeEnum.GetStartPoint, EnvDTE.CodeType.GetStartPoint, EnvDTE.CodeElement.GetStartPoint
        Return ElementGetStartPoint(Part)
    End Function

    Public Function GetEndPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE.CodeEnum.GetEndPoint, EnvDTE.CodeType.GetEndPoint, EnvDTE.CodeElement.GetEndPoint
        Return ElementGetEndPoint(Part)
    End Function

    Public Function AddBase(ByVal Base As Object, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeElement Implements EnvDTE.CodeEnum.AddBase, EnvDTE.CodeType.AddBase
        ' AddBase throws here, as do AddAttribute, RemoveBase, RemoveMember and AddMember. Visual
        ' Studio edits the enumeration in the source, for instance by writing a new member.
        Throw New NotImplementedException()
    End Function

    Public Function AddAttribute(ByVal Name As String, ByVal Value As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeAttribute Implements EnvDTE.CodeEnum.AddAttribute, EnvDTE.CodeType.AddAttribute
        Throw New NotImplementedException()
    End Function

    Public Sub RemoveBase(ByVal Element As Object) Implements EnvDTE.CodeEnum.RemoveBase, EnvDTE.CodeType.RemoveBase
        Throw New NotImplementedException()
    End Sub

    Public Sub RemoveMember(ByVal Element As Object) Implements EnvDTE.CodeEnum.RemoveMember, EnvDTE.CodeType.RemoveMember
        Throw New NotImplementedException()
    End Sub

    Public Function AddMember(ByVal Name As String, Optional ByVal Value As Object = Nothing, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeVariable Implements EnvDTE.CodeEnum.AddMember
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.CodeEnum.DTE, EnvDTE.CodeType.DTE, EnvDTE.CodeElement.DTE
        Get
            Return ElementDTE
        End Get
    End Property

    Public ReadOnly Property Collection As EnvDTE.CodeElements Implements EnvDTE.CodeEnum.Collection, EnvDTE.CodeType.Collection, EnvDTE.CodeElement.Collection
        Get
            Return ElementCollection
        End Get
    End Property

    Public Property Name As String Implements EnvDTE.CodeEnum.Name, EnvDTE.CodeType.Name, EnvDTE.CodeElement.Name
        Get
            Return ElementName
        End Get
        Set(value As String)
            ' Renaming throws, as does each setter of this class except DocComment's. Visual
            ' Studio writes such changes into the source.
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FullName As String Implements EnvDTE.CodeEnum.FullName, EnvDTE.CodeType.FullName, EnvDTE.CodeElement.FullName
        Get
            Return ElementFullName
        End Get
    End Property

    Public ReadOnly Property ProjectItem As EnvDTE.ProjectItem Implements EnvDTE.CodeEnum.ProjectItem, EnvDTE.CodeType.ProjectItem, EnvDTE.CodeElement.ProjectItem
        Get
            Return ElementProjectItem
        End Get
    End Property

    Public ReadOnly Property Kind As EnvDTE.vsCMElement Implements EnvDTE.CodeEnum.Kind, EnvDTE.CodeType.Kind, EnvDTE.CodeElement.Kind
        Get
            Return ElementKind
        End Get
    End Property

    Public ReadOnly Property IsCodeType As Boolean Implements EnvDTE.CodeEnum.IsCodeType, EnvDTE.CodeType.IsCodeType, EnvDTE.CodeElement.IsCodeType
        Get
            Return ElementIsCodeType
        End Get
    End Property

    Public ReadOnly Property InfoLocation As EnvDTE.vsCMInfoLocation Implements EnvDTE.CodeEnum.InfoLocation, EnvDTE.CodeType.InfoLocation, EnvDTE.CodeElement.InfoLocation
        Get
            Return ElementInfoLocation
        End Get
    End Property

    Public ReadOnly Property Children As EnvDTE.CodeElements Implements EnvDTE.CodeEnum.Children, EnvDTE.CodeType.Children, EnvDTE.CodeElement.Children
        Get
            ' Children throws here, whereas Visual Studio gives the elements inside the
            ' enumeration. Members gives its members as variables.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Language As String Implements EnvDTE.CodeEnum.Language, EnvDTE.CodeType.Language, EnvDTE.CodeElement.Language
        Get
            Return ElementLanguage
        End Get
    End Property

    Public ReadOnly Property StartPoint As EnvDTE.TextPoint Implements EnvDTE.CodeEnum.StartPoint, EnvDTE.CodeType.StartPoint, EnvDTE.CodeElement.StartPoint
        Get
            Return ElementStartPoint
        End Get
    End Property

    Public ReadOnly Property EndPoint As EnvDTE.TextPoint Implements EnvDTE.CodeEnum.EndPoint, EnvDTE.CodeType.EndPoint, EnvDTE.CodeElement.EndPoint
        Get
            Return ElementEndPoint
        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object Implements EnvDTE.CodeEnum.ExtenderNames, EnvDTE.CodeType.ExtenderNames, EnvDTE.CodeElement.ExtenderNames
        Get
            ' The three extender members throw here, where Visual Studio gives the element's
            ' automation extenders.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE.CodeEnum.Extender, EnvDTE.CodeType.Extender, EnvDTE.CodeElement.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID As String Implements EnvDTE.CodeEnum.ExtenderCATID, EnvDTE.CodeType.ExtenderCATID, EnvDTE.CodeElement.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As Object Implements EnvDTE.CodeEnum.Parent, EnvDTE.CodeType.Parent
        Get
            Return ElementParent
        End Get
    End Property

    Public ReadOnly Property [Namespace] As EnvDTE.CodeNamespace Implements EnvDTE.CodeEnum.Namespace, EnvDTE.CodeType.Namespace
        Get
            Return ElementNamespace
        End Get
    End Property

    Public ReadOnly Property Bases As EnvDTE.CodeElements Implements EnvDTE.CodeEnum.Bases, EnvDTE.CodeType.Bases
        Get
            Return ElementBases
        End Get
    End Property

    Public ReadOnly Property Members As EnvDTE.CodeElements Implements EnvDTE.CodeEnum.Members, EnvDTE.CodeType.Members
        Get
            Return ElementMembers
        End Get
    End Property

    Public Property Access As EnvDTE.vsCMAccess Implements EnvDTE.CodeEnum.Access, EnvDTE.CodeType.Access
        Get
            Return ElementAccess
        End Get
        Set(value As EnvDTE.vsCMAccess)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Attributes As EnvDTE.CodeElements Implements EnvDTE.CodeEnum.Attributes, EnvDTE.CodeType.Attributes
        Get
            Return ElementAttributes
        End Get
    End Property

    Public Property DocComment As String Implements EnvDTE.CodeEnum.DocComment, EnvDTE.CodeType.DocComment
        Get
            Return ElementDocComment
        End Get
        Set(value As String)
            ElementDocComment = value
        End Set
    End Property

    Public Property Comment As String Implements EnvDTE.CodeEnum.Comment, EnvDTE.CodeType.Comment
        Get
            ' Comment throws when read or set, unlike Visual Studio, which gives and replaces the
            ' plain comment above the enumeration.
            Throw New NotImplementedException()
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property IsDerivedFrom(ByVal FullName As String) As Boolean Implements EnvDTE.CodeEnum.IsDerivedFrom, EnvDTE.CodeType.IsDerivedFrom
        Get
            ' IsDerivedFrom throws here, unlike Visual Studio, which tells whether the enumeration
            ' derives from the named type.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property DerivedTypes As EnvDTE.CodeElements Implements EnvDTE.CodeEnum.DerivedTypes, EnvDTE.CodeType.DerivedTypes
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

''' <summary>
''' A delegate.
''' </summary>
Public Class CodeDelegate
    Inherits CodeElementBase
    Implements EnvDTE80.CodeDelegate2
    Implements EnvDTE.CodeType
    Implements EnvDTE.CodeElement

    Friend Sub New(ByVal model As FileCodeModel, ByVal owner As CodeElementBase, ByVal list As ElementList, ByVal index As Integer)
        MyBase.New(model, owner, list, index)
    End Sub

    Friend Sub New(ByVal dte As EnvDTE.DTE, ByVal symbol As ISymbol)
        MyBase.New(dte, symbol)
    End Sub

    Public Function GetStartPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeDelegate2.GetStartPoint, EnvDTE.CodeDelegate.GetStartPoint, EnvDTE.CodeType.GetStartPoint, EnvDTE.CodeElement.GetStartPoint
        Return ElementGetStartPoint(Part)
    End Function

    Public Function GetEndPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeDelegate2.GetEndPoint, EnvDTE.CodeDelegate.GetEndPoint, EnvDTE.CodeType.GetEndPoint, EnvDTE.CodeElement.GetEndPoint
        Return ElementGetEndPoint(Part)
    End Function

    Public Function AddBase(ByVal Base As Object, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeElement Implements EnvDTE80.CodeDelegate2.AddBase, EnvDTE.CodeDelegate.AddBase, EnvDTE.CodeType.AddBase
        ' AddBase throws here, as does each Add and Remove member of the delegate, AddParameter
        ' and RemoveParameter among them. Visual Studio edits the source.
        Throw New NotImplementedException()
    End Function

    Public Function AddAttribute(ByVal Name As String, ByVal Value As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeAttribute Implements EnvDTE80.CodeDelegate2.AddAttribute, EnvDTE.CodeDelegate.AddAttribute, EnvDTE.CodeType.AddAttribute
        Throw New NotImplementedException()
    End Function

    Public Sub RemoveBase(ByVal Element As Object) Implements EnvDTE80.CodeDelegate2.RemoveBase, EnvDTE.CodeDelegate.RemoveBase, EnvDTE.CodeType.RemoveBase
        Throw New NotImplementedException()
    End Sub

    Public Sub RemoveMember(ByVal Element As Object) Implements EnvDTE80.CodeDelegate2.RemoveMember, EnvDTE.CodeDelegate.RemoveMember, EnvDTE.CodeType.RemoveMember
        Throw New NotImplementedException()
    End Sub

    Public Function AddParameter(ByVal Name As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeParameter Implements EnvDTE80.CodeDelegate2.AddParameter, EnvDTE.CodeDelegate.AddParameter
        Throw New NotImplementedException()
    End Function

    Public Sub RemoveParameter(ByVal Element As Object) Implements EnvDTE80.CodeDelegate2.RemoveParameter, EnvDTE.CodeDelegate.RemoveParameter
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE80.CodeDelegate2.DTE, EnvDTE.CodeDelegate.DTE, EnvDTE.CodeType.DTE, EnvDTE.CodeElement.DTE
        Get
            Return ElementDTE
        End Get
    End Property

    Public ReadOnly Property Collection As EnvDTE.CodeElements Implements EnvDTE80.CodeDelegate2.Collection, EnvDTE.CodeDelegate.Collection, EnvDTE.CodeType.Collection, EnvDTE.CodeElement.Collection
        Get
            Return ElementCollection
        End Get
    End Property

    Public Property Name As String Implements EnvDTE80.CodeDelegate2.Name, EnvDTE.CodeDelegate.Name, EnvDTE.CodeType.Name, EnvDTE.CodeElement.Name
        Get
            Return ElementName
        End Get
        Set(value As String)
            ' Renaming throws, as does each setter here except DocComment's, the Type setter
            ' included. Visual Studio writes such changes into the source.
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FullName As String Implements EnvDTE80.CodeDelegate2.FullName, EnvDTE.CodeDelegate.FullName, EnvDTE.CodeType.FullName, EnvDTE.CodeElement.FullName
        Get
            Return ElementFullName
        End Get
    End Property

    Public ReadOnly Property ProjectItem As EnvDTE.ProjectItem Implements EnvDTE80.CodeDelegate2.ProjectItem, EnvDTE.CodeDelegate.ProjectItem, EnvDTE.CodeType.ProjectItem, EnvDTE.CodeElement.ProjectItem
        Get
            Return ElementProjectItem
        End Get
    End Property

    Public ReadOnly Property Kind As EnvDTE.vsCMElement Implements EnvDTE80.CodeDelegate2.Kind, EnvDTE.CodeDelegate.Kind, EnvDTE.CodeType.Kind, EnvDTE.CodeElement.Kind
        Get
            Return ElementKind
        End Get
    End Property

    Public ReadOnly Property IsCodeType As Boolean Implements EnvDTE80.CodeDelegate2.IsCodeType, EnvDTE.CodeDelegate.IsCodeType, EnvDTE.CodeType.IsCodeType, EnvDTE.CodeElement.IsCodeType
        Get
            Return ElementIsCodeType
        End Get
    End Property

    Public ReadOnly Property InfoLocation As EnvDTE.vsCMInfoLocation Implements EnvDTE80.CodeDelegate2.InfoLocation, EnvDTE.CodeDelegate.InfoLocation, EnvDTE.CodeType.InfoLocation, EnvDTE.CodeElement.InfoLocation
        Get
            Return ElementInfoLocation
        End Get
    End Property

    Public ReadOnly Property Children As EnvDTE.CodeElements Implements EnvDTE80.CodeDelegate2.Children, EnvDTE.CodeDelegate.Children, EnvDTE.CodeType.Children, EnvDTE.CodeElement.Children
        Get
            ' Children throws here, whereas Visual Studio gives the elements inside the delegate's
            ' declaration. Parameters below gives its parameters.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Language As String Implements EnvDTE80.CodeDelegate2.Language, EnvDTE.CodeDelegate.Language, EnvDTE.CodeType.Language, EnvDTE.CodeElement.Language
        Get
            Return ElementLanguage
        End Get
    End Property

    Public ReadOnly Property StartPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeDelegate2.StartPoint, EnvDTE.CodeDelegate.StartPoint, EnvDTE.CodeType.StartPoint, EnvDTE.CodeElement.StartPoint
        Get
            Return ElementStartPoint
        End Get
    End Property

    Public ReadOnly Property EndPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeDelegate2.EndPoint, EnvDTE.CodeDelegate.EndPoint, EnvDTE.CodeType.EndPoint, EnvDTE.CodeElement.EndPoint
        Get
            Return ElementEndPoint
        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object Implements EnvDTE80.CodeDelegate2.ExtenderNames, EnvDTE.CodeDelegate.ExtenderNames, EnvDTE.CodeType.ExtenderNames, EnvDTE.CodeElement.ExtenderNames
        Get
            ' ExtenderNames, Extender and ExtenderCATID throw here, where Visual Studio gives the
            ' element's automation extenders.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE80.CodeDelegate2.Extender, EnvDTE.CodeDelegate.Extender, EnvDTE.CodeType.Extender, EnvDTE.CodeElement.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID As String Implements EnvDTE80.CodeDelegate2.ExtenderCATID, EnvDTE.CodeDelegate.ExtenderCATID, EnvDTE.CodeType.ExtenderCATID, EnvDTE.CodeElement.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As Object Implements EnvDTE80.CodeDelegate2.Parent, EnvDTE.CodeDelegate.Parent, EnvDTE.CodeType.Parent
        Get
            Return ElementParent
        End Get
    End Property

    Public ReadOnly Property [Namespace] As EnvDTE.CodeNamespace Implements EnvDTE80.CodeDelegate2.Namespace, EnvDTE.CodeDelegate.Namespace, EnvDTE.CodeType.Namespace
        Get
            Return ElementNamespace
        End Get
    End Property

    Public ReadOnly Property Bases As EnvDTE.CodeElements Implements EnvDTE80.CodeDelegate2.Bases, EnvDTE.CodeDelegate.Bases, EnvDTE.CodeType.Bases
        Get
            Return ElementBases
        End Get
    End Property

    Public ReadOnly Property Members As EnvDTE.CodeElements Implements EnvDTE80.CodeDelegate2.Members, EnvDTE.CodeDelegate.Members, EnvDTE.CodeType.Members
        Get
            Return ElementMembers
        End Get
    End Property

    Public Property Access As EnvDTE.vsCMAccess Implements EnvDTE80.CodeDelegate2.Access, EnvDTE.CodeDelegate.Access, EnvDTE.CodeType.Access
        Get
            Return ElementAccess
        End Get
        Set(value As EnvDTE.vsCMAccess)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Attributes As EnvDTE.CodeElements Implements EnvDTE80.CodeDelegate2.Attributes, EnvDTE.CodeDelegate.Attributes, EnvDTE.CodeType.Attributes
        Get
            Return ElementAttributes
        End Get
    End Property

    Public Property DocComment As String Implements EnvDTE80.CodeDelegate2.DocComment, EnvDTE.CodeDelegate.DocComment, EnvDTE.CodeType.DocComment
        Get
            Return ElementDocComment
        End Get
        Set(value As String)
            ElementDocComment = value
        End Set
    End Property

    Public Property Comment As String Implements EnvDTE80.CodeDelegate2.Comment, EnvDTE.CodeDelegate.Comment, EnvDTE.CodeType.Comment
        Get
            ' Comment throws when read or set, unlike Visual Studio, which gives and replaces the
            ' plain comment above the delegate.
            Throw New NotImplementedException()
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property IsDerivedFrom(ByVal FullName As String) As Boolean Implements EnvDTE80.CodeDelegate2.IsDerivedFrom, EnvDTE.CodeDelegate.IsDerivedFrom, EnvDTE.CodeType.IsDerivedFrom
        Get
            ' IsDerivedFrom throws here, unlike Visual Studio, which tells whether the delegate
            ' derives from the named type.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property DerivedTypes As EnvDTE.CodeElements Implements EnvDTE80.CodeDelegate2.DerivedTypes, EnvDTE.CodeDelegate.DerivedTypes, EnvDTE.CodeType.DerivedTypes
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property BaseClass As EnvDTE.CodeClass Implements EnvDTE80.CodeDelegate2.BaseClass, EnvDTE.CodeDelegate.BaseClass
        Get
            ' BaseClass throws here, whereas Visual Studio gives the class that the delegate type
            ' derives from.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Prototype(Optional ByVal Flags As Integer = 0) As String Implements EnvDTE80.CodeDelegate2.Prototype, EnvDTE.CodeDelegate.Prototype
        Get
            Return ElementPrototype(Flags)
        End Get
    End Property

    Public Property [Type] As EnvDTE.CodeTypeRef Implements EnvDTE80.CodeDelegate2.Type, EnvDTE.CodeDelegate.Type
        Get
            Return ElementType
        End Get
        Set(value As EnvDTE.CodeTypeRef)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Parameters As EnvDTE.CodeElements Implements EnvDTE80.CodeDelegate2.Parameters, EnvDTE.CodeDelegate.Parameters
        Get
            Return ElementParameters
        End Get
    End Property

    Public ReadOnly Property IsGeneric As Boolean Implements EnvDTE80.CodeDelegate2.IsGeneric
        Get
            Return ElementIsGeneric
        End Get
    End Property

End Class

''' <summary>
''' A method, constructor, operator, VB Declare statement or property accessor.
''' </summary>
Public Class CodeFunction
    Inherits CodeElementBase
    Implements EnvDTE80.CodeFunction2
    Implements EnvDTE.CodeElement

    Friend Sub New(ByVal model As FileCodeModel, ByVal owner As CodeElementBase, ByVal list As ElementList, ByVal index As Integer)
        MyBase.New(model, owner, list, index)
    End Sub

    Friend Sub New(ByVal dte As EnvDTE.DTE, ByVal symbol As ISymbol)
        MyBase.New(dte, symbol)
    End Sub

    Public Function GetStartPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeFunction2.GetStartPoint, EnvDTE.CodeFunction.GetStartPoint, EnvDTE.CodeElement.GetStartPoint
        Return ElementGetStartPoint(Part)
    End Function

    Public Function GetEndPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeFunction2.GetEndPoint, EnvDTE.CodeFunction.GetEndPoint, EnvDTE.CodeElement.GetEndPoint
        Return ElementGetEndPoint(Part)
    End Function

    Public Function AddParameter(ByVal Name As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeParameter Implements EnvDTE80.CodeFunction2.AddParameter, EnvDTE.CodeFunction.AddParameter
        ' AddParameter throws here, as do AddAttribute and RemoveParameter, where Visual Studio
        ' edits the function's declaration in the source.
        Throw New NotImplementedException()
    End Function

    Public Function AddAttribute(ByVal Name As String, ByVal Value As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeAttribute Implements EnvDTE80.CodeFunction2.AddAttribute, EnvDTE.CodeFunction.AddAttribute
        Throw New NotImplementedException()
    End Function

    Public Sub RemoveParameter(ByVal Element As Object) Implements EnvDTE80.CodeFunction2.RemoveParameter, EnvDTE.CodeFunction.RemoveParameter
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE80.CodeFunction2.DTE, EnvDTE.CodeFunction.DTE, EnvDTE.CodeElement.DTE
        Get
            Return ElementDTE
        End Get
    End Property

    Public ReadOnly Property Collection As EnvDTE.CodeElements Implements EnvDTE80.CodeFunction2.Collection, EnvDTE.CodeFunction.Collection, EnvDTE.CodeElement.Collection
        Get
            Return ElementCollection
        End Get
    End Property

    Public Property Name As String Implements EnvDTE80.CodeFunction2.Name, EnvDTE.CodeFunction.Name, EnvDTE.CodeElement.Name
        Get
            Return ElementName
        End Get
        Set(value As String)
            ' Renaming throws, as does every setter of this class except DocComment's, such as
            ' Access, Type or IsShared. Visual Studio writes such changes into the source.
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FullName As String Implements EnvDTE80.CodeFunction2.FullName, EnvDTE.CodeFunction.FullName, EnvDTE.CodeElement.FullName
        Get
            Return ElementFullName
        End Get
    End Property

    Public ReadOnly Property ProjectItem As EnvDTE.ProjectItem Implements EnvDTE80.CodeFunction2.ProjectItem, EnvDTE.CodeFunction.ProjectItem, EnvDTE.CodeElement.ProjectItem
        Get
            Return ElementProjectItem
        End Get
    End Property

    Public ReadOnly Property Kind As EnvDTE.vsCMElement Implements EnvDTE80.CodeFunction2.Kind, EnvDTE.CodeFunction.Kind, EnvDTE.CodeElement.Kind
        Get
            Return ElementKind
        End Get
    End Property

    Public ReadOnly Property IsCodeType As Boolean Implements EnvDTE80.CodeFunction2.IsCodeType, EnvDTE.CodeFunction.IsCodeType, EnvDTE.CodeElement.IsCodeType
        Get
            Return ElementIsCodeType
        End Get
    End Property

    Public ReadOnly Property InfoLocation As EnvDTE.vsCMInfoLocation Implements EnvDTE80.CodeFunction2.InfoLocation, EnvDTE.CodeFunction.InfoLocation, EnvDTE.CodeElement.InfoLocation
        Get
            Return ElementInfoLocation
        End Get
    End Property

    Public ReadOnly Property Children As EnvDTE.CodeElements Implements EnvDTE80.CodeFunction2.Children, EnvDTE.CodeFunction.Children, EnvDTE.CodeElement.Children
        Get
            ' Children throws here, whereas Visual Studio gives the elements inside the function's
            ' declaration. Parameters and Attributes give those parts.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Language As String Implements EnvDTE80.CodeFunction2.Language, EnvDTE.CodeFunction.Language, EnvDTE.CodeElement.Language
        Get
            Return ElementLanguage
        End Get
    End Property

    Public ReadOnly Property StartPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeFunction2.StartPoint, EnvDTE.CodeFunction.StartPoint, EnvDTE.CodeElement.StartPoint
        Get
            Return ElementStartPoint
        End Get
    End Property

    Public ReadOnly Property EndPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeFunction2.EndPoint, EnvDTE.CodeFunction.EndPoint, EnvDTE.CodeElement.EndPoint
        Get
            Return ElementEndPoint
        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object Implements EnvDTE80.CodeFunction2.ExtenderNames, EnvDTE.CodeFunction.ExtenderNames, EnvDTE.CodeElement.ExtenderNames
        Get
            ' The three extender members throw here, where Visual Studio gives the element's
            ' automation extenders.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE80.CodeFunction2.Extender, EnvDTE.CodeFunction.Extender, EnvDTE.CodeElement.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID As String Implements EnvDTE80.CodeFunction2.ExtenderCATID, EnvDTE.CodeFunction.ExtenderCATID, EnvDTE.CodeElement.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As Object Implements EnvDTE80.CodeFunction2.Parent, EnvDTE.CodeFunction.Parent
        Get
            Return ElementParent
        End Get
    End Property

    Public ReadOnly Property FunctionKind As EnvDTE.vsCMFunction Implements EnvDTE80.CodeFunction2.FunctionKind, EnvDTE.CodeFunction.FunctionKind
        Get
            Return ElementFunctionKind
        End Get
    End Property

    Public ReadOnly Property Prototype(Optional ByVal Flags As Integer = 0) As String Implements EnvDTE80.CodeFunction2.Prototype, EnvDTE.CodeFunction.Prototype
        Get
            Return ElementPrototype(Flags)
        End Get
    End Property

    Public Property [Type] As EnvDTE.CodeTypeRef Implements EnvDTE80.CodeFunction2.Type, EnvDTE.CodeFunction.Type
        Get
            Return ElementType
        End Get
        Set(value As EnvDTE.CodeTypeRef)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Parameters As EnvDTE.CodeElements Implements EnvDTE80.CodeFunction2.Parameters, EnvDTE.CodeFunction.Parameters
        Get
            Return ElementParameters
        End Get
    End Property

    Public Property Access As EnvDTE.vsCMAccess Implements EnvDTE80.CodeFunction2.Access, EnvDTE.CodeFunction.Access
        Get
            Return ElementAccess
        End Get
        Set(value As EnvDTE.vsCMAccess)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property IsOverloaded As Boolean Implements EnvDTE80.CodeFunction2.IsOverloaded, EnvDTE.CodeFunction.IsOverloaded
        Get
            ' IsOverloaded throws here, unlike Visual Studio, which tells whether other functions
            ' of the same name share the containing type.
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property IsShared As Boolean Implements EnvDTE80.CodeFunction2.IsShared, EnvDTE.CodeFunction.IsShared
        Get
            Return ElementIsShared
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property MustImplement As Boolean Implements EnvDTE80.CodeFunction2.MustImplement, EnvDTE.CodeFunction.MustImplement
        Get
            Return ElementMustImplement
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property [Overloads] As EnvDTE.CodeElements Implements EnvDTE80.CodeFunction2.Overloads, EnvDTE.CodeFunction.Overloads
        Get
            ' Overloads throws here, whereas Visual Studio gives the functions that overload this
            ' one.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Attributes As EnvDTE.CodeElements Implements EnvDTE80.CodeFunction2.Attributes, EnvDTE.CodeFunction.Attributes
        Get
            Return ElementAttributes
        End Get
    End Property

    Public Property DocComment As String Implements EnvDTE80.CodeFunction2.DocComment, EnvDTE.CodeFunction.DocComment
        Get
            Return ElementDocComment
        End Get
        Set(value As String)
            ElementDocComment = value
        End Set
    End Property

    Public Property Comment As String Implements EnvDTE80.CodeFunction2.Comment, EnvDTE.CodeFunction.Comment
        Get
            ' Comment throws when read or set, unlike Visual Studio, which gives and replaces the
            ' plain comment above the function.
            Throw New NotImplementedException()
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property CanOverride As Boolean Implements EnvDTE80.CodeFunction2.CanOverride, EnvDTE.CodeFunction.CanOverride
        Get
            Return ElementCanOverride
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property OverrideKind As EnvDTE80.vsCMOverrideKind Implements EnvDTE80.CodeFunction2.OverrideKind
        Get
            Return ElementOverrideKind
        End Get
        Set(value As EnvDTE80.vsCMOverrideKind)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property IsGeneric As Boolean Implements EnvDTE80.CodeFunction2.IsGeneric
        Get
            Return ElementIsGeneric
        End Get
    End Property

End Class

''' <summary>
''' A property or an indexer.
''' </summary>
Public Class CodeProperty
    Inherits CodeElementBase
    Implements EnvDTE80.CodeProperty2
    Implements EnvDTE.CodeElement

    Friend Sub New(ByVal model As FileCodeModel, ByVal owner As CodeElementBase, ByVal list As ElementList, ByVal index As Integer)
        MyBase.New(model, owner, list, index)
    End Sub

    Friend Sub New(ByVal dte As EnvDTE.DTE, ByVal symbol As ISymbol)
        MyBase.New(dte, symbol)
    End Sub

    Public Function GetStartPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeProperty2.GetStartPoint, EnvDTE.CodeProperty.GetStartPoint, EnvDTE.CodeElement.GetStartPoint
        Return ElementGetStartPoint(Part)
    End Function

    Public Function GetEndPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeProperty2.GetEndPoint, EnvDTE.CodeProperty.GetEndPoint, EnvDTE.CodeElement.GetEndPoint
        Return ElementGetEndPoint(Part)
    End Function

    Public Function AddAttribute(ByVal Name As String, ByVal Value As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeAttribute Implements EnvDTE80.CodeProperty2.AddAttribute, EnvDTE.CodeProperty.AddAttribute
        ' AddAttribute throws here, as do AddParameter and RemoveParameter, where Visual Studio
        ' edits the property's declaration in the source.
        Throw New NotImplementedException()
    End Function

    Public Function AddParameter(ByVal Name As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeParameter Implements EnvDTE80.CodeProperty2.AddParameter
        Throw New NotImplementedException()
    End Function

    Public Sub RemoveParameter(ByVal Element As Object) Implements EnvDTE80.CodeProperty2.RemoveParameter
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE80.CodeProperty2.DTE, EnvDTE.CodeProperty.DTE, EnvDTE.CodeElement.DTE
        Get
            Return ElementDTE
        End Get
    End Property

    Public ReadOnly Property Collection As EnvDTE.CodeElements Implements EnvDTE80.CodeProperty2.Collection, EnvDTE.CodeProperty.Collection, EnvDTE.CodeElement.Collection
        Get
            Return ElementCollection
        End Get
    End Property

    Public Property Name As String Implements EnvDTE80.CodeProperty2.Name, EnvDTE.CodeProperty.Name, EnvDTE.CodeElement.Name
        Get
            Return ElementName
        End Get
        Set(value As String)
            ' Renaming throws, as does each setter of this class except DocComment's, Getter and
            ' Setter included. Visual Studio writes such changes into the source.
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FullName As String Implements EnvDTE80.CodeProperty2.FullName, EnvDTE.CodeProperty.FullName, EnvDTE.CodeElement.FullName
        Get
            Return ElementFullName
        End Get
    End Property

    Public ReadOnly Property ProjectItem As EnvDTE.ProjectItem Implements EnvDTE80.CodeProperty2.ProjectItem, EnvDTE.CodeProperty.ProjectItem, EnvDTE.CodeElement.ProjectItem
        Get
            Return ElementProjectItem
        End Get
    End Property

    Public ReadOnly Property Kind As EnvDTE.vsCMElement Implements EnvDTE80.CodeProperty2.Kind, EnvDTE.CodeProperty.Kind, EnvDTE.CodeElement.Kind
        Get
            Return ElementKind
        End Get
    End Property

    Public ReadOnly Property IsCodeType As Boolean Implements EnvDTE80.CodeProperty2.IsCodeType, EnvDTE.CodeProperty.IsCodeType, EnvDTE.CodeElement.IsCodeType
        Get
            Return ElementIsCodeType
        End Get
    End Property

    Public ReadOnly Property InfoLocation As EnvDTE.vsCMInfoLocation Implements EnvDTE80.CodeProperty2.InfoLocation, EnvDTE.CodeProperty.InfoLocation, EnvDTE.CodeElement.InfoLocation
        Get
            Return ElementInfoLocation
        End Get
    End Property

    Public ReadOnly Property Children As EnvDTE.CodeElements Implements EnvDTE80.CodeProperty2.Children, EnvDTE.CodeProperty.Children, EnvDTE.CodeElement.Children
        Get
            ' Children throws here, whereas Visual Studio gives the elements inside the property's
            ' declaration. Getter and Setter give its accessors.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Language As String Implements EnvDTE80.CodeProperty2.Language, EnvDTE.CodeProperty.Language, EnvDTE.CodeElement.Language
        Get
            Return ElementLanguage
        End Get
    End Property

    Public ReadOnly Property StartPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeProperty2.StartPoint, EnvDTE.CodeProperty.StartPoint, EnvDTE.CodeElement.StartPoint
        Get
            Return ElementStartPoint
        End Get
    End Property

    Public ReadOnly Property EndPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeProperty2.EndPoint, EnvDTE.CodeProperty.EndPoint, EnvDTE.CodeElement.EndPoint
        Get
            Return ElementEndPoint
        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object Implements EnvDTE80.CodeProperty2.ExtenderNames, EnvDTE.CodeProperty.ExtenderNames, EnvDTE.CodeElement.ExtenderNames
        Get
            ' ExtenderNames, Extender and ExtenderCATID throw here, where Visual Studio gives the
            ' element's automation extenders.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE80.CodeProperty2.Extender, EnvDTE.CodeProperty.Extender, EnvDTE.CodeElement.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID As String Implements EnvDTE80.CodeProperty2.ExtenderCATID, EnvDTE.CodeProperty.ExtenderCATID, EnvDTE.CodeElement.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.CodeClass Implements EnvDTE80.CodeProperty2.Parent, EnvDTE.CodeProperty.Parent
        Get
            Return ElementParent
        End Get
    End Property

    Public ReadOnly Property Prototype(Optional ByVal Flags As Integer = 0) As String Implements EnvDTE80.CodeProperty2.Prototype, EnvDTE.CodeProperty.Prototype
        Get
            Return ElementPrototype(Flags)
        End Get
    End Property

    Public Property [Type] As EnvDTE.CodeTypeRef Implements EnvDTE80.CodeProperty2.Type, EnvDTE.CodeProperty.Type
        Get
            Return ElementType
        End Get
        Set(value As EnvDTE.CodeTypeRef)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Getter As EnvDTE.CodeFunction Implements EnvDTE80.CodeProperty2.Getter, EnvDTE.CodeProperty.Getter
        Get
            Return ElementAccessor(True)
        End Get
        Set(value As EnvDTE.CodeFunction)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Setter As EnvDTE.CodeFunction Implements EnvDTE80.CodeProperty2.Setter, EnvDTE.CodeProperty.Setter
        Get
            Return ElementAccessor(False)
        End Get
        Set(value As EnvDTE.CodeFunction)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Access As EnvDTE.vsCMAccess Implements EnvDTE80.CodeProperty2.Access, EnvDTE.CodeProperty.Access
        Get
            Return ElementAccess
        End Get
        Set(value As EnvDTE.vsCMAccess)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Attributes As EnvDTE.CodeElements Implements EnvDTE80.CodeProperty2.Attributes, EnvDTE.CodeProperty.Attributes
        Get
            Return ElementAttributes
        End Get
    End Property

    Public Property DocComment As String Implements EnvDTE80.CodeProperty2.DocComment, EnvDTE.CodeProperty.DocComment
        Get
            Return ElementDocComment
        End Get
        Set(value As String)
            ElementDocComment = value
        End Set
    End Property

    Public Property Comment As String Implements EnvDTE80.CodeProperty2.Comment, EnvDTE.CodeProperty.Comment
        Get
            ' Comment throws when read or set, unlike Visual Studio, which gives and replaces the
            ' plain comment above the property.
            Throw New NotImplementedException()
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Parameters As EnvDTE.CodeElements Implements EnvDTE80.CodeProperty2.Parameters
        Get
            Return ElementParameters
        End Get
    End Property

    Public ReadOnly Property IsGeneric As Boolean Implements EnvDTE80.CodeProperty2.IsGeneric
        Get
            Return ElementIsGeneric
        End Get
    End Property

    Public Property OverrideKind As EnvDTE80.vsCMOverrideKind Implements EnvDTE80.CodeProperty2.OverrideKind
        Get
            Return ElementOverrideKind
        End Get
        Set(value As EnvDTE80.vsCMOverrideKind)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property IsShared As Boolean Implements EnvDTE80.CodeProperty2.IsShared
        Get
            Return ElementIsShared
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property IsDefault As Boolean Implements EnvDTE80.CodeProperty2.IsDefault
        Get
            ' IsDefault throws when read or set, whereas Visual Studio tells, and changes, whether
            ' the property is the type's default property.
            Throw New NotImplementedException()
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Parent2 As EnvDTE.CodeElement Implements EnvDTE80.CodeProperty2.Parent2
        Get
            ' Parent2 throws here, unlike Visual Studio, which gives the containing element as a
            ' plain code element. Parent gives it as a class.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ReadWrite As EnvDTE80.vsCMPropertyKind Implements EnvDTE80.CodeProperty2.ReadWrite
        Get
            Return ElementReadWrite
        End Get
    End Property

End Class

''' <summary>
''' A field, a constant or a member of an enumeration.
''' </summary>
Public Class CodeVariable
    Inherits CodeElementBase
    Implements EnvDTE80.CodeVariable2
    Implements EnvDTE.CodeElement

    Friend Sub New(ByVal model As FileCodeModel, ByVal owner As CodeElementBase, ByVal list As ElementList, ByVal index As Integer)
        MyBase.New(model, owner, list, index)
    End Sub

    Friend Sub New(ByVal dte As EnvDTE.DTE, ByVal symbol As ISymbol)
        MyBase.New(dte, symbol)
    End Sub

    Public Function GetStartPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeVariable2.GetStartPoint, EnvDTE.CodeVariable.GetStartPoint, EnvDTE.CodeElement.GetStartPoint
        Return ElementGetStartPoint(Part)
    End Function

    Public Function GetEndPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeVariable2.GetEndPoint, EnvDTE.CodeVariable.GetEndPoint, EnvDTE.CodeElement.GetEndPoint
        Return ElementGetEndPoint(Part)
    End Function

    Public Function AddAttribute(ByVal Name As String, ByVal Value As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeAttribute Implements EnvDTE80.CodeVariable2.AddAttribute, EnvDTE.CodeVariable.AddAttribute
        ' AddAttribute throws here, unlike Visual Studio, which writes a new attribute onto the
        ' variable's declaration.
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE80.CodeVariable2.DTE, EnvDTE.CodeVariable.DTE, EnvDTE.CodeElement.DTE
        Get
            Return ElementDTE
        End Get
    End Property

    Public ReadOnly Property Collection As EnvDTE.CodeElements Implements EnvDTE80.CodeVariable2.Collection, EnvDTE.CodeVariable.Collection, EnvDTE.CodeElement.Collection
        Get
            Return ElementCollection
        End Get
    End Property

    Public Property Name As String Implements EnvDTE80.CodeVariable2.Name, EnvDTE.CodeVariable.Name, EnvDTE.CodeElement.Name
        Get
            Return ElementName
        End Get
        Set(value As String)
            ' Renaming throws, as does each setter of this class except DocComment's,
            ' InitExpression and ConstKind included. Visual Studio writes such changes into the
            ' source.
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FullName As String Implements EnvDTE80.CodeVariable2.FullName, EnvDTE.CodeVariable.FullName, EnvDTE.CodeElement.FullName
        Get
            Return ElementFullName
        End Get
    End Property

    Public ReadOnly Property ProjectItem As EnvDTE.ProjectItem Implements EnvDTE80.CodeVariable2.ProjectItem, EnvDTE.CodeVariable.ProjectItem, EnvDTE.CodeElement.ProjectItem
        Get
            Return ElementProjectItem
        End Get
    End Property

    Public ReadOnly Property Kind As EnvDTE.vsCMElement Implements EnvDTE80.CodeVariable2.Kind, EnvDTE.CodeVariable.Kind, EnvDTE.CodeElement.Kind
        Get
            Return ElementKind
        End Get
    End Property

    Public ReadOnly Property IsCodeType As Boolean Implements EnvDTE80.CodeVariable2.IsCodeType, EnvDTE.CodeVariable.IsCodeType, EnvDTE.CodeElement.IsCodeType
        Get
            Return ElementIsCodeType
        End Get
    End Property

    Public ReadOnly Property InfoLocation As EnvDTE.vsCMInfoLocation Implements EnvDTE80.CodeVariable2.InfoLocation, EnvDTE.CodeVariable.InfoLocation, EnvDTE.CodeElement.InfoLocation
        Get
            Return ElementInfoLocation
        End Get
    End Property

    Public ReadOnly Property Children As EnvDTE.CodeElements Implements EnvDTE80.CodeVariable2.Children, EnvDTE.CodeVariable.Children, EnvDTE.CodeElement.Children
        Get
            ' Children throws here, whereas Visual Studio gives the elements inside the variable's
            ' declaration, such as its attributes.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Language As String Implements EnvDTE80.CodeVariable2.Language, EnvDTE.CodeVariable.Language, EnvDTE.CodeElement.Language
        Get
            Return ElementLanguage
        End Get
    End Property

    Public ReadOnly Property StartPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeVariable2.StartPoint, EnvDTE.CodeVariable.StartPoint, EnvDTE.CodeElement.StartPoint
        Get
            Return ElementStartPoint
        End Get
    End Property

    Public ReadOnly Property EndPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeVariable2.EndPoint, EnvDTE.CodeVariable.EndPoint, EnvDTE.CodeElement.EndPoint
        Get
            Return ElementEndPoint
        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object Implements EnvDTE80.CodeVariable2.ExtenderNames, EnvDTE.CodeVariable.ExtenderNames, EnvDTE.CodeElement.ExtenderNames
        Get
            ' The three extender members throw here, where Visual Studio gives the element's
            ' automation extenders.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE80.CodeVariable2.Extender, EnvDTE.CodeVariable.Extender, EnvDTE.CodeElement.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID As String Implements EnvDTE80.CodeVariable2.ExtenderCATID, EnvDTE.CodeVariable.ExtenderCATID, EnvDTE.CodeElement.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As Object Implements EnvDTE80.CodeVariable2.Parent, EnvDTE.CodeVariable.Parent
        Get
            Return ElementParent
        End Get
    End Property

    Public Property InitExpression As Object Implements EnvDTE80.CodeVariable2.InitExpression, EnvDTE.CodeVariable.InitExpression
        Get
            Return ElementInitExpression
        End Get
        Set(value As Object)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Prototype(Optional ByVal Flags As Integer = 0) As String Implements EnvDTE80.CodeVariable2.Prototype, EnvDTE.CodeVariable.Prototype
        Get
            Return ElementPrototype(Flags)
        End Get
    End Property

    Public Property [Type] As EnvDTE.CodeTypeRef Implements EnvDTE80.CodeVariable2.Type, EnvDTE.CodeVariable.Type
        Get
            Return ElementType
        End Get
        Set(value As EnvDTE.CodeTypeRef)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Access As EnvDTE.vsCMAccess Implements EnvDTE80.CodeVariable2.Access, EnvDTE.CodeVariable.Access
        Get
            Return ElementAccess
        End Get
        Set(value As EnvDTE.vsCMAccess)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property IsConstant As Boolean Implements EnvDTE80.CodeVariable2.IsConstant, EnvDTE.CodeVariable.IsConstant
        Get
            ' IsConstant throws when read or set, unlike Visual Studio, which tells whether the
            ' variable is a constant. ConstKind below does tell that.
            Throw New NotImplementedException()
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Attributes As EnvDTE.CodeElements Implements EnvDTE80.CodeVariable2.Attributes, EnvDTE.CodeVariable.Attributes
        Get
            Return ElementAttributes
        End Get
    End Property

    Public Property DocComment As String Implements EnvDTE80.CodeVariable2.DocComment, EnvDTE.CodeVariable.DocComment
        Get
            Return ElementDocComment
        End Get
        Set(value As String)
            ElementDocComment = value
        End Set
    End Property

    Public Property Comment As String Implements EnvDTE80.CodeVariable2.Comment, EnvDTE.CodeVariable.Comment
        Get
            ' Comment throws when read or set, unlike Visual Studio, which gives and replaces the
            ' plain comment above the variable.
            Throw New NotImplementedException()
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property IsShared As Boolean Implements EnvDTE80.CodeVariable2.IsShared, EnvDTE.CodeVariable.IsShared
        Get
            Return ElementIsShared
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property ConstKind As EnvDTE80.vsCMConstKind Implements EnvDTE80.CodeVariable2.ConstKind
        Get
            Return ElementConstKind
        End Get
        Set(value As EnvDTE80.vsCMConstKind)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property IsGeneric As Boolean Implements EnvDTE80.CodeVariable2.IsGeneric
        Get
            Return ElementIsGeneric
        End Get
    End Property

End Class

''' <summary>
''' An event.
''' </summary>
Public Class CodeEvent
    Inherits CodeElementBase
    Implements EnvDTE80.CodeEvent
    Implements EnvDTE.CodeElement

    Friend Sub New(ByVal model As FileCodeModel, ByVal owner As CodeElementBase, ByVal list As ElementList, ByVal index As Integer)
        MyBase.New(model, owner, list, index)
    End Sub

    Friend Sub New(ByVal dte As EnvDTE.DTE, ByVal symbol As ISymbol)
        MyBase.New(dte, symbol)
    End Sub

    Public Function GetStartPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeEvent.GetStartPoint, EnvDTE.CodeElement.GetStartPoint
        Return ElementGetStartPoint(Part)
    End Function

    Public Function GetEndPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeEvent.GetEndPoint, EnvDTE.CodeElement.GetEndPoint
        Return ElementGetEndPoint(Part)
    End Function

    Public Function AddAttribute(ByVal Name As String, ByVal Value As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeAttribute Implements EnvDTE80.CodeEvent.AddAttribute
        ' AddAttribute throws here, unlike Visual Studio, which writes a new attribute onto the
        ' event's declaration.
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE80.CodeEvent.DTE, EnvDTE.CodeElement.DTE
        Get
            Return ElementDTE
        End Get
    End Property

    Public ReadOnly Property Collection As EnvDTE.CodeElements Implements EnvDTE80.CodeEvent.Collection, EnvDTE.CodeElement.Collection
        Get
            Return ElementCollection
        End Get
    End Property

    Public Property Name As String Implements EnvDTE80.CodeEvent.Name, EnvDTE.CodeElement.Name
        Get
            Return ElementName
        End Get
        Set(value As String)
            ' Renaming throws, as does each setter of this class except DocComment's. Visual
            ' Studio writes such changes into the source.
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FullName As String Implements EnvDTE80.CodeEvent.FullName, EnvDTE.CodeElement.FullName
        Get
            Return ElementFullName
        End Get
    End Property

    Public ReadOnly Property ProjectItem As EnvDTE.ProjectItem Implements EnvDTE80.CodeEvent.ProjectItem, EnvDTE.CodeElement.ProjectItem
        Get
            Return ElementProjectItem
        End Get
    End Property

    Public ReadOnly Property Kind As EnvDTE.vsCMElement Implements EnvDTE80.CodeEvent.Kind, EnvDTE.CodeElement.Kind
        Get
            Return ElementKind
        End Get
    End Property

    Public ReadOnly Property IsCodeType As Boolean Implements EnvDTE80.CodeEvent.IsCodeType, EnvDTE.CodeElement.IsCodeType
        Get
            Return ElementIsCodeType
        End Get
    End Property

    Public ReadOnly Property InfoLocation As EnvDTE.vsCMInfoLocation Implements EnvDTE80.CodeEvent.InfoLocation, EnvDTE.CodeElement.InfoLocation
        Get
            Return ElementInfoLocation
        End Get
    End Property

    Public ReadOnly Property Children As EnvDTE.CodeElements Implements EnvDTE80.CodeEvent.Children, EnvDTE.CodeElement.Children
        Get
            ' Children throws here, whereas Visual Studio gives the elements inside the event's
            ' declaration.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Language As String Implements EnvDTE80.CodeEvent.Language, EnvDTE.CodeElement.Language
        Get
            Return ElementLanguage
        End Get
    End Property

    Public ReadOnly Property StartPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeEvent.StartPoint, EnvDTE.CodeElement.StartPoint
        Get
            Return ElementStartPoint
        End Get
    End Property

    Public ReadOnly Property EndPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeEvent.EndPoint, EnvDTE.CodeElement.EndPoint
        Get
            Return ElementEndPoint
        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object Implements EnvDTE80.CodeEvent.ExtenderNames, EnvDTE.CodeElement.ExtenderNames
        Get
            ' ExtenderNames, Extender and ExtenderCATID throw here, where Visual Studio gives the
            ' element's automation extenders.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE80.CodeEvent.Extender, EnvDTE.CodeElement.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID As String Implements EnvDTE80.CodeEvent.ExtenderCATID, EnvDTE.CodeElement.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As Object Implements EnvDTE80.CodeEvent.Parent
        Get
            Return ElementParent
        End Get
    End Property

    Public Property Access As EnvDTE.vsCMAccess Implements EnvDTE80.CodeEvent.Access
        Get
            Return ElementAccess
        End Get
        Set(value As EnvDTE.vsCMAccess)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Attributes As EnvDTE.CodeElements Implements EnvDTE80.CodeEvent.Attributes
        Get
            Return ElementAttributes
        End Get
    End Property

    Public Property DocComment As String Implements EnvDTE80.CodeEvent.DocComment
        Get
            Return ElementDocComment
        End Get
        Set(value As String)
            ElementDocComment = value
        End Set
    End Property

    Public Property Comment As String Implements EnvDTE80.CodeEvent.Comment
        Get
            ' Comment throws when read or set, unlike Visual Studio, which gives and replaces the
            ' plain comment above the event.
            Throw New NotImplementedException()
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Adder As EnvDTE.CodeFunction Implements EnvDTE80.CodeEvent.Adder
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As EnvDTE.CodeFunction)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Remover As EnvDTE.CodeFunction Implements EnvDTE80.CodeEvent.Remover
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As EnvDTE.CodeFunction)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Thrower As EnvDTE.CodeFunction Implements EnvDTE80.CodeEvent.Thrower
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As EnvDTE.CodeFunction)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property IsPropertyStyleEvent As Boolean Implements EnvDTE80.CodeEvent.IsPropertyStyleEvent
        Get
            ' IsPropertyStyleEvent throws here, unlike Visual Studio, which tells whether the
            ' event is declared with its own add and remove accessors.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Prototype(Optional ByVal Flags As Integer = 0) As String Implements EnvDTE80.CodeEvent.Prototype
        Get
            Return ElementPrototype(Flags)
        End Get
    End Property

    Public Property [Type] As EnvDTE.CodeTypeRef Implements EnvDTE80.CodeEvent.Type
        Get
            Return ElementType
        End Get
        Set(value As EnvDTE.CodeTypeRef)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property OverrideKind As EnvDTE80.vsCMOverrideKind Implements EnvDTE80.CodeEvent.OverrideKind
        Get
            Return ElementOverrideKind
        End Get
        Set(value As EnvDTE80.vsCMOverrideKind)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property IsShared As Boolean Implements EnvDTE80.CodeEvent.IsShared
        Get
            Return ElementIsShared
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

End Class

''' <summary>
''' A parameter.
''' </summary>
Public Class CodeParameter
    Inherits CodeElementBase
    Implements EnvDTE80.CodeParameter2
    Implements EnvDTE.CodeElement

    Friend Sub New(ByVal model As FileCodeModel, ByVal owner As CodeElementBase, ByVal list As ElementList, ByVal index As Integer)
        MyBase.New(model, owner, list, index)
    End Sub

    Friend Sub New(ByVal dte As EnvDTE.DTE, ByVal symbol As ISymbol)
        MyBase.New(dte, symbol)
    End Sub

    Public Function GetStartPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeParameter2.GetStartPoint, EnvDTE.CodeParameter.GetStartPoint, EnvDTE.CodeElement.GetStartPoint
        Return ElementGetStartPoint(Part)
    End Function

    Public Function GetEndPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeParameter2.GetEndPoint, EnvDTE.CodeParameter.GetEndPoint, EnvDTE.CodeElement.GetEndPoint
        Return ElementGetEndPoint(Part)
    End Function

    Public Function AddAttribute(ByVal Name As String, ByVal Value As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeAttribute Implements EnvDTE80.CodeParameter2.AddAttribute, EnvDTE.CodeParameter.AddAttribute
        ' AddAttribute throws here, unlike Visual Studio, which writes a new attribute onto the
        ' parameter.
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE80.CodeParameter2.DTE, EnvDTE.CodeParameter.DTE, EnvDTE.CodeElement.DTE
        Get
            Return ElementDTE
        End Get
    End Property

    Public ReadOnly Property Collection As EnvDTE.CodeElements Implements EnvDTE80.CodeParameter2.Collection, EnvDTE.CodeParameter.Collection, EnvDTE.CodeElement.Collection
        Get
            Return ElementCollection
        End Get
    End Property

    Public Property Name As String Implements EnvDTE80.CodeParameter2.Name, EnvDTE.CodeParameter.Name, EnvDTE.CodeElement.Name
        Get
            Return ElementName
        End Get
        Set(value As String)
            ' Renaming throws, as does each setter of this class except DocComment's,
            ' ParameterKind included. Visual Studio writes such changes into the source.
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FullName As String Implements EnvDTE80.CodeParameter2.FullName, EnvDTE.CodeParameter.FullName, EnvDTE.CodeElement.FullName
        Get
            Return ElementFullName
        End Get
    End Property

    Public ReadOnly Property ProjectItem As EnvDTE.ProjectItem Implements EnvDTE80.CodeParameter2.ProjectItem, EnvDTE.CodeParameter.ProjectItem, EnvDTE.CodeElement.ProjectItem
        Get
            Return ElementProjectItem
        End Get
    End Property

    Public ReadOnly Property Kind As EnvDTE.vsCMElement Implements EnvDTE80.CodeParameter2.Kind, EnvDTE.CodeParameter.Kind, EnvDTE.CodeElement.Kind
        Get
            Return ElementKind
        End Get
    End Property

    Public ReadOnly Property IsCodeType As Boolean Implements EnvDTE80.CodeParameter2.IsCodeType, EnvDTE.CodeParameter.IsCodeType, EnvDTE.CodeElement.IsCodeType
        Get
            Return ElementIsCodeType
        End Get
    End Property

    Public ReadOnly Property InfoLocation As EnvDTE.vsCMInfoLocation Implements EnvDTE80.CodeParameter2.InfoLocation, EnvDTE.CodeParameter.InfoLocation, EnvDTE.CodeElement.InfoLocation
        Get
            Return ElementInfoLocation
        End Get
    End Property

    Public ReadOnly Property Children As EnvDTE.CodeElements Implements EnvDTE80.CodeParameter2.Children, EnvDTE.CodeParameter.Children, EnvDTE.CodeElement.Children
        Get
            ' Children throws here, whereas Visual Studio gives the elements inside the
            ' parameter's declaration, such as its attributes.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Language As String Implements EnvDTE80.CodeParameter2.Language, EnvDTE.CodeParameter.Language, EnvDTE.CodeElement.Language
        Get
            Return ElementLanguage
        End Get
    End Property

    Public ReadOnly Property StartPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeParameter2.StartPoint, EnvDTE.CodeParameter.StartPoint, EnvDTE.CodeElement.StartPoint
        Get
            Return ElementStartPoint
        End Get
    End Property

    Public ReadOnly Property EndPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeParameter2.EndPoint, EnvDTE.CodeParameter.EndPoint, EnvDTE.CodeElement.EndPoint
        Get
            Return ElementEndPoint
        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object Implements EnvDTE80.CodeParameter2.ExtenderNames, EnvDTE.CodeParameter.ExtenderNames, EnvDTE.CodeElement.ExtenderNames
        Get
            ' The three extender members throw here, where Visual Studio gives the element's
            ' automation extenders.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE80.CodeParameter2.Extender, EnvDTE.CodeParameter.Extender, EnvDTE.CodeElement.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID As String Implements EnvDTE80.CodeParameter2.ExtenderCATID, EnvDTE.CodeParameter.ExtenderCATID, EnvDTE.CodeElement.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.CodeElement Implements EnvDTE80.CodeParameter2.Parent, EnvDTE.CodeParameter.Parent
        Get
            Return ElementParent
        End Get
    End Property

    Public Property [Type] As EnvDTE.CodeTypeRef Implements EnvDTE80.CodeParameter2.Type, EnvDTE.CodeParameter.Type
        Get
            Return ElementType
        End Get
        Set(value As EnvDTE.CodeTypeRef)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Attributes As EnvDTE.CodeElements Implements EnvDTE80.CodeParameter2.Attributes, EnvDTE.CodeParameter.Attributes
        Get
            Return ElementAttributes
        End Get
    End Property

    Public Property DocComment As String Implements EnvDTE80.CodeParameter2.DocComment, EnvDTE.CodeParameter.DocComment
        Get
            Return ElementDocComment
        End Get
        Set(value As String)
            ElementDocComment = value
        End Set
    End Property

    Public Property ParameterKind As EnvDTE80.vsCMParameterKind Implements EnvDTE80.CodeParameter2.ParameterKind
        Get
            Return ElementParameterKind
        End Get
        Set(value As EnvDTE80.vsCMParameterKind)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property DefaultValue As String Implements EnvDTE80.CodeParameter2.DefaultValue
        Get
            ' DefaultValue throws when read or set, unlike Visual Studio, which gives and replaces
            ' the default value of an optional parameter.
            Throw New NotImplementedException()
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

End Class

''' <summary>
''' An attribute, of a declaration or of the assembly.
''' </summary>
Public Class CodeAttribute
    Inherits CodeElementBase
    Implements EnvDTE80.CodeAttribute2
    Implements EnvDTE.CodeElement

    Friend Sub New(ByVal model As FileCodeModel, ByVal owner As CodeElementBase, ByVal list As ElementList, ByVal index As Integer)
        MyBase.New(model, owner, list, index)
    End Sub

    Friend Sub New(ByVal dte As EnvDTE.DTE, ByVal symbol As ISymbol)
        MyBase.New(dte, symbol)
    End Sub

    Public Function GetStartPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeAttribute2.GetStartPoint, EnvDTE.CodeAttribute.GetStartPoint, EnvDTE.CodeElement.GetStartPoint
        Return ElementGetStartPoint(Part)
    End Function

    Public Function GetEndPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeAttribute2.GetEndPoint, EnvDTE.CodeAttribute.GetEndPoint, EnvDTE.CodeElement.GetEndPoint
        Return ElementGetEndPoint(Part)
    End Function

    Public Sub Delete() Implements EnvDTE80.CodeAttribute2.Delete, EnvDTE.CodeAttribute.Delete
        ' Delete throws here, unlike Visual Studio, which removes the attribute from the source.
        Throw New NotImplementedException()
    End Sub

    Public Function AddArgument(ByVal Value As String, Optional ByVal Name As Object = Nothing, Optional ByVal Position As Object = Nothing) As EnvDTE80.CodeAttributeArgument Implements EnvDTE80.CodeAttribute2.AddArgument
        ' AddArgument throws here, unlike Visual Studio, which writes a new argument into the
        ' attribute.
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE80.CodeAttribute2.DTE, EnvDTE.CodeAttribute.DTE, EnvDTE.CodeElement.DTE
        Get
            Return ElementDTE
        End Get
    End Property

    Public ReadOnly Property Collection As EnvDTE.CodeElements Implements EnvDTE80.CodeAttribute2.Collection, EnvDTE.CodeAttribute.Collection, EnvDTE.CodeElement.Collection
        Get
            Return ElementCollection
        End Get
    End Property

    Public Property Name As String Implements EnvDTE80.CodeAttribute2.Name, EnvDTE.CodeAttribute.Name, EnvDTE.CodeElement.Name
        Get
            Return ElementName
        End Get
        Set(value As String)
            ' Renaming throws, as do the Value and Target setters below. Visual Studio writes such
            ' changes into the source.
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FullName As String Implements EnvDTE80.CodeAttribute2.FullName, EnvDTE.CodeAttribute.FullName, EnvDTE.CodeElement.FullName
        Get
            Return ElementFullName
        End Get
    End Property

    Public ReadOnly Property ProjectItem As EnvDTE.ProjectItem Implements EnvDTE80.CodeAttribute2.ProjectItem, EnvDTE.CodeAttribute.ProjectItem, EnvDTE.CodeElement.ProjectItem
        Get
            Return ElementProjectItem
        End Get
    End Property

    Public ReadOnly Property Kind As EnvDTE.vsCMElement Implements EnvDTE80.CodeAttribute2.Kind, EnvDTE.CodeAttribute.Kind, EnvDTE.CodeElement.Kind
        Get
            Return ElementKind
        End Get
    End Property

    Public ReadOnly Property IsCodeType As Boolean Implements EnvDTE80.CodeAttribute2.IsCodeType, EnvDTE.CodeAttribute.IsCodeType, EnvDTE.CodeElement.IsCodeType
        Get
            Return ElementIsCodeType
        End Get
    End Property

    Public ReadOnly Property InfoLocation As EnvDTE.vsCMInfoLocation Implements EnvDTE80.CodeAttribute2.InfoLocation, EnvDTE.CodeAttribute.InfoLocation, EnvDTE.CodeElement.InfoLocation
        Get
            Return ElementInfoLocation
        End Get
    End Property

    Public ReadOnly Property Children As EnvDTE.CodeElements Implements EnvDTE80.CodeAttribute2.Children, EnvDTE.CodeAttribute.Children, EnvDTE.CodeElement.Children
        Get
            ' Children throws here, whereas Visual Studio gives the elements inside the attribute.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Language As String Implements EnvDTE80.CodeAttribute2.Language, EnvDTE.CodeAttribute.Language, EnvDTE.CodeElement.Language
        Get
            Return ElementLanguage
        End Get
    End Property

    Public ReadOnly Property StartPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeAttribute2.StartPoint, EnvDTE.CodeAttribute.StartPoint, EnvDTE.CodeElement.StartPoint
        Get
            Return ElementStartPoint
        End Get
    End Property

    Public ReadOnly Property EndPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeAttribute2.EndPoint, EnvDTE.CodeAttribute.EndPoint, EnvDTE.CodeElement.EndPoint
        Get
            Return ElementEndPoint
        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object Implements EnvDTE80.CodeAttribute2.ExtenderNames, EnvDTE.CodeAttribute.ExtenderNames, EnvDTE.CodeElement.ExtenderNames
        Get
            ' ExtenderNames, Extender and ExtenderCATID throw here, where Visual Studio gives the
            ' element's automation extenders.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE80.CodeAttribute2.Extender, EnvDTE.CodeAttribute.Extender, EnvDTE.CodeElement.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID As String Implements EnvDTE80.CodeAttribute2.ExtenderCATID, EnvDTE.CodeAttribute.ExtenderCATID, EnvDTE.CodeElement.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As Object Implements EnvDTE80.CodeAttribute2.Parent, EnvDTE.CodeAttribute.Parent
        Get
            Return ElementParent
        End Get
    End Property

    Public Property Value As String Implements EnvDTE80.CodeAttribute2.Value, EnvDTE.CodeAttribute.Value
        Get
            Return AttributeValue
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Target As String Implements EnvDTE80.CodeAttribute2.Target
        Get
            Return AttributeTarget
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Arguments As EnvDTE.CodeElements Implements EnvDTE80.CodeAttribute2.Arguments
        Get
            ' Arguments throws here, whereas Visual Studio gives each argument of the attribute as
            ' an element. Value gives them together as written.
            Throw New NotImplementedException()
        End Get
    End Property

End Class

''' <summary>
''' An Imports clause (VB) or a using directive (C#).
''' </summary>
Public Class CodeImport
    Inherits CodeElementBase
    Implements EnvDTE80.CodeImport

    Friend Sub New(ByVal model As FileCodeModel, ByVal owner As CodeElementBase, ByVal list As ElementList, ByVal index As Integer)
        MyBase.New(model, owner, list, index)
    End Sub

    Friend Sub New(ByVal dte As EnvDTE.DTE, ByVal symbol As ISymbol)
        MyBase.New(dte, symbol)
    End Sub

    Public Function GetStartPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeImport.GetStartPoint, EnvDTE.CodeElement.GetStartPoint
        Return ElementGetStartPoint(Part)
    End Function

    Public Function GetEndPoint(Optional ByVal Part As EnvDTE.vsCMPart = CType(10, EnvDTE.vsCMPart)) As EnvDTE.TextPoint Implements EnvDTE80.CodeImport.GetEndPoint, EnvDTE.CodeElement.GetEndPoint
        Return ElementGetEndPoint(Part)
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE80.CodeImport.DTE, EnvDTE.CodeElement.DTE
        Get
            Return ElementDTE
        End Get
    End Property

    Public ReadOnly Property Collection As EnvDTE.CodeElements Implements EnvDTE80.CodeImport.Collection, EnvDTE.CodeElement.Collection
        Get
            Return ElementCollection
        End Get
    End Property

    Public Property Name As String Implements EnvDTE80.CodeImport.Name, EnvDTE.CodeElement.Name
        Get
            Return ElementName
        End Get
        Set(value As String)
            ' Renaming throws, as do the Namespace and Alias setters below. Visual Studio writes
            ' such changes into the source.
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FullName As String Implements EnvDTE80.CodeImport.FullName, EnvDTE.CodeElement.FullName
        Get
            Return ElementFullName
        End Get
    End Property

    Public ReadOnly Property ProjectItem As EnvDTE.ProjectItem Implements EnvDTE80.CodeImport.ProjectItem, EnvDTE.CodeElement.ProjectItem
        Get
            Return ElementProjectItem
        End Get
    End Property

    Public ReadOnly Property Kind As EnvDTE.vsCMElement Implements EnvDTE80.CodeImport.Kind, EnvDTE.CodeElement.Kind
        Get
            Return ElementKind
        End Get
    End Property

    Public ReadOnly Property IsCodeType As Boolean Implements EnvDTE80.CodeImport.IsCodeType, EnvDTE.CodeElement.IsCodeType
        Get
            Return ElementIsCodeType
        End Get
    End Property

    Public ReadOnly Property InfoLocation As EnvDTE.vsCMInfoLocation Implements EnvDTE80.CodeImport.InfoLocation, EnvDTE.CodeElement.InfoLocation
        Get
            Return ElementInfoLocation
        End Get
    End Property

    Public ReadOnly Property Children As EnvDTE.CodeElements Implements EnvDTE80.CodeImport.Children, EnvDTE.CodeElement.Children
        Get
            ' Children throws here, whereas Visual Studio gives the elements inside the import.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Language As String Implements EnvDTE80.CodeImport.Language, EnvDTE.CodeElement.Language
        Get
            Return ElementLanguage
        End Get
    End Property

    Public ReadOnly Property StartPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeImport.StartPoint, EnvDTE.CodeElement.StartPoint
        Get
            Return ElementStartPoint
        End Get
    End Property

    Public ReadOnly Property EndPoint As EnvDTE.TextPoint Implements EnvDTE80.CodeImport.EndPoint, EnvDTE.CodeElement.EndPoint
        Get
            Return ElementEndPoint
        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object Implements EnvDTE80.CodeImport.ExtenderNames, EnvDTE.CodeElement.ExtenderNames
        Get
            ' The three extender members throw here, where Visual Studio gives the element's
            ' automation extenders.
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE80.CodeImport.Extender, EnvDTE.CodeElement.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID As String Implements EnvDTE80.CodeImport.ExtenderCATID, EnvDTE.CodeElement.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property [Namespace] As String Implements EnvDTE80.CodeImport.Namespace
        Get
            Return ImportNamespace
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property [Alias] As String Implements EnvDTE80.CodeImport.Alias
        Get
            Return ImportAlias
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Parent As Object Implements EnvDTE80.CodeImport.Parent
        Get
            Return ElementParent
        End Get
    End Property

End Class
