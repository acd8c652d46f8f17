' Wraps a Visual Basic method or constructor from the Visual Studio code model (EnvDTE
' CodeFunction) for documentation output, giving its modifiers, parameter lists, documentation
' ids, implemented members, handled events and inherited comments. Values are computed on first
' use, either from the code model element or from the text of the one-line declaration, and cached
' in private fields whose initial value marks "not computed"; many getters swallow exceptions and
' return Nothing, False or an empty value. The modifier checks depend on each other, so
' IsOverridable consults IsOverrides, IsMustOverride and IsNotOverridable before its own text
' search. Inherited comments and cref targets come from the repository's external resolver first,
' then from a walk over base types through the repository's _methods table, keyed by normalized
' name plus GetCrefParamList. Compile fills template values with the member's display names.
Imports EnvDTE
Imports EnvDTE80
Imports System.Reflection

Friend Class MethodMember
    Inherits CodeMember2

    ''' <summary>
    ''' Fields below cache values computed on first use. Reference-type fields use Nothing as "not
    ''' yet computed", so a result that itself comes out Nothing, for example after a swallowed
    ''' exception, is computed again on the next call.
    ''' </summary>
    Private m_paramTypeNames As String() = Nothing
    ''' <summary>
    ''' In the TriState caches, TriState.[True] is the "not yet computed" marker rather than a
    ''' result. The getters replace it with False, with Unknown, or with the integer of a Boolean.
    ''' Unknown is how IsExtensionMethod, IsGeneric, IsNotOverridable and IsOverloaded record a
    ''' positive answer.
    ''' </summary>
    Private m_isExtensionMethod As TriState = TriState.[True]
    Private m_isGeneric As TriState = TriState.[True]
    Private m_attributes As List(Of AttributeInfo)
    Private m_returnTypeParameter As ParamInfo = Nothing
    Private m_isOverridable As TriState = TriState.[True]
    Private m_isOverrides As TriState = TriState.[True]
    Private m_isMustOverride As TriState = TriState.[True]
    Private m_isShadows As TriState = TriState.[True]
    Private m_declarationWithoutParams As String = Nothing
    Private m_isNotOverridable As TriState = TriState.[True]
    Private m_isOverloaded As TriState = TriState.[True]
    Private m_isShared As TriState = TriState.[True]
    Private m_implements As EntryCollection = Nothing
    Private m_handledEvents As LineList = Nothing
    ''' <summary>
    ''' vsCMFunctionOther doubles as the "not read" marker, so a method whose real kind is Other is
    ''' read again from the code model on every FunctionKind call.
    ''' </summary>
    Private m_functionKind As vsCMFunction = vsCMFunction.vsCMFunctionOther
    Private m_uniqueCrefId As String = Nothing
    Private m_uniqueCrefIdParameterless As String = Nothing
    Private m_prototype As String = Nothing
    Private m_namespace As CodeNamespace = Nothing
    ''' <summary>
    ''' vsCMAccessAssemblyOrFamily is the "not read" marker for Accessibility, so a member that
    ''' really has that access is looked up again on each call.
    ''' </summary>
    Private m_accessibility As vsCMAccess = vsCMAccess.vsCMAccessAssemblyOrFamily
    Private m_typeParams As TypeParamCollection = Nothing
    Private m_parentElement As CodeElement = Nothing
    Private m_paramList As String = Nothing
    Private m_paramListShort As String = Nothing
    Private m_params As MemberEntryCollection = Nothing

    ''' <summary>
    ''' Reads and writes the doc comment directly on the code model element; this class keeps no
    ''' copy of it.
    ''' </summary>
    Protected Friend Overrides Property DteDocComment() As String
        Get
            Return NativeFunction.DocComment
        End Get
        Set(ByVal value As String)
            NativeFunction.DocComment = value
        End Set
    End Property

    ''' <summary>
    ''' Builds, once, the parameter type list that the external resolver's FindMethod uses to pick
    ''' an overload in GetInheritedCommentFrom and ResolveCrefTarget.
    ''' </summary>
    Private ReadOnly Property ParameterTypeNames() As String()
        Get
            If m_paramTypeNames Is Nothing Then
                m_paramTypeNames = New String() {}
                If GetParamCollection().Count > 0 Then
                    m_paramTypeNames = New String(GetParamCollection().Count - 1) {}
                    ' The parameter collection is indexed from 1, so item i goes to array slot i -
                    ' 1. With no parameters the array stays empty rather than Nothing.
                    For i As Integer = 1 To GetParamCollection().Count
                        Dim suffix As String = GetParamCollection()(i).TypeRef.ArraySuffix
                        ' Array suffixes switch from VB parentheses to brackets before being
                        ' appended to the full type name, so "()" becomes "[]" and "(,)" becomes
                        ' "[,]".
                        suffix = suffix.Replace("("c, "["c)
                        suffix = suffix.Replace(")"c, "]"c)
                        m_paramTypeNames(i - 1) = GetParamCollection()(i).TypeRef.FullName & suffix
                    Next
                End If
            End If
            Return m_paramTypeNames
        End Get
    End Property

    ''' <summary>
    ''' Only kinds with the vsCMFunctionFunction bit can return a value, so subs, constructors and
    ''' other kinds report True. A function reports False unless its return type's full name is
    ''' exactly "void" or "System.Void".
    ''' </summary>
    Friend ReadOnly Property ReturnsVoid() As Boolean
        Get
            If (FunctionKind And vsCMFunction.vsCMFunctionFunction) <> 0 Then
                If Not (ReturnTypeParameter.TypeRef.FullName.Equals("void") Or ReturnTypeParameter.TypeRef.FullName.Equals("System.Void")) Then
                    Return False
                End If
                Return True
            End If
            Return True
        End Get
    End Property

    ''' <summary>
    ''' The ExtensionAttribute lookup runs only once. After it, Unknown stands for "has the
    ''' attribute" and False for "does not".
    ''' </summary>
    Friend Overridable ReadOnly Property IsExtensionMethod() As Boolean
        Get
            If m_isExtensionMethod = TriState.[True] Then
                If FindAttribute("System.Runtime.CompilerServices.ExtensionAttribute") Is Nothing Then
                    m_isExtensionMethod = TriState.[False]
                Else
                    m_isExtensionMethod = TriState.Unknown
                End If
            End If
            If m_isExtensionMethod = TriState.Unknown Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Follows the same one-time pattern as IsExtensionMethod, reading the flag through the
    ''' CodeFunction2 view, with Unknown meaning generic. GetTypeParamCollection uses this to decide
    ''' whether to parse type parameters.
    ''' </summary>
    Friend Overrides ReadOnly Property IsGeneric() As Boolean
        Get
            If m_isGeneric = TriState.[True] Then
                If Not NativeFunction2.IsGeneric Then
                    m_isGeneric = TriState.[False]
                Else
                    m_isGeneric = TriState.Unknown
                End If
            End If
            If m_isGeneric <> TriState.Unknown Then
                Return False
            End If
            Return True
        End Get
    End Property

    Friend ReadOnly Property NativeFunction2() As CodeFunction2
        Get
            Try
                Return CType(MemberElement, CodeFunction2)
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Attributes are read once from the code model. On a failure Nothing is returned and nothing
    ''' is cached, so the read is tried again on the next call.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property Attributes() As List(Of AttributeInfo)
        Get
            Try
                If m_attributes Is Nothing Then
                    m_attributes = AttributeInfo.ReadAttributes(NativeFunction.Attributes)
                End If
                Return m_attributes
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Wraps the code model return type in a ParamInfo owned by this member. ReturnsVoid reads its
    ''' full name.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property ReturnTypeParameter() As ParamInfo
        Get
            Try
                If m_returnTypeParameter Is Nothing Then
                    m_returnTypeParameter = New ParamInfo(NativeFunction.Type, Me)
                End If
                Return m_returnTypeParameter
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' A plain search for "Overridable " would also match "NotOverridable ", since that text
    ''' contains it. Checking IsNotOverridable, IsOverrides and IsMustOverride first stops such
    ''' methods from being reported as Overridable. The result is stored as the integer of the
    ''' Boolean, a nonzero value reads back as True, and any exception gives False.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property IsOverridable() As Boolean
        Get
            Try
                If m_isOverridable = TriState.[True] Then
                    If Not (IsOverrides Or IsMustOverride Or IsNotOverridable) Then
                        m_isOverridable = CType(CInt(DeclarationWithoutParams.IndexOf("Overridable ") >= 0), TriState)
                    Else
                        m_isOverridable = TriState.[False]
                    End If
                End If
                Return CInt(m_isOverridable) <> 0
            Catch
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' MustOverride members are never reported as Overrides. For all other members the answer is
    ''' whether "Overrides " appears in the declaration head.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property IsOverrides() As Boolean
        Get
            Try
                If m_isOverrides = TriState.[True] Then
                    If Not IsMustOverride Then
                        m_isOverrides = CType(CInt(DeclarationWithoutParams.IndexOf("Overrides ") >= 0), TriState)
                    Else
                        m_isOverrides = TriState.[False]
                    End If
                End If
                Return CInt(m_isOverrides) <> 0
            Catch
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Members of an interface are never MustOverride here. For any other parent, the code model's
    ''' MustImplement flag decides.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property IsMustOverride() As Boolean
        Get
            Try
                If m_isMustOverride = TriState.[True] Then
                    If ParentKind <> vsCMElement.vsCMElementInterface Then
                        m_isMustOverride = CType(CInt(NativeFunction.MustImplement), TriState)
                    Else
                        m_isMustOverride = TriState.[False]
                    End If
                End If
                Return CInt(m_isMustOverride) <> 0
            Catch
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' A plain text test on the declaration head. The trailing space means an identifier such as
    ''' ShadowsCount does not match.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property IsShadows() As Boolean
        Get
            Try
                If m_isShadows = TriState.[True] Then
                    m_isShadows = CType(CInt(DeclarationWithoutParams.IndexOf("Shadows ") >= 0), TriState)
                End If
                Return CInt(m_isShadows) <> 0
            Catch
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Gives the declaration head that the modifier checks search: the one-line declaration with a
    ''' leading attribute block removed and everything from the first "(" dropped. For "Public
    ''' Overrides Function ToString() As String" this is "Public Overrides Function ToString", so
    ''' return types and Implements or Handles clauses are never searched. On failure, String.Empty
    ''' is returned without caching.
    ''' </summary>
    Protected Friend Overridable ReadOnly Property DeclarationWithoutParams() As String
        Get
            Try
                If m_declarationWithoutParams Is Nothing Then
                    m_declarationWithoutParams = GetOneLineDeclaration()
                    Dim pos As Integer
                    If m_declarationWithoutParams.StartsWith("<") Then
                        ' The search for ">" ignores quoted text, so a ">" inside a string
                        ' argument of an attribute does not end the attribute block early.
                        Dim closePos As Integer = StringHelper.IndexOfOutsideQuotes(m_declarationWithoutParams, ">", 1)
                        If closePos > 0 Then
                            m_declarationWithoutParams = Mid(m_declarationWithoutParams, closePos + 1)
                        End If
                    End If
                    ' For a generic method the cut falls at "(Of", so type parameters are dropped
                    ' as well. A declaration with no "(" is kept whole.
                    pos = m_declarationWithoutParams.IndexOf("("c)
                    If pos > 0 Then
                        m_declarationWithoutParams = m_declarationWithoutParams.Substring(0, pos).Trim
                    End If
                End If
                Return m_declarationWithoutParams
            Catch
                Return String.Empty
            End Try
        End Get
    End Property

    ''' <summary>
    ''' When "NotOverridable " is found the value is stored as Unknown, which reads back as True;
    ''' when it is absent the value is False. IsOverridable relies on this check to avoid its own
    ''' substring match.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property IsNotOverridable() As Boolean
        Get
            Try
                If m_isNotOverridable = TriState.[True] Then
                    If DeclarationWithoutParams.IndexOf("NotOverridable ") < 0 Then
                        m_isNotOverridable = TriState.[False]
                    Else
                        m_isNotOverridable = TriState.Unknown
                    End If
                End If
                Return CInt(m_isNotOverridable) <> 0
            Catch
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Detects the Overloads keyword in the declaration head, using the same text search as the
    ''' other modifier checks.
    ''' </summary>
    Protected Friend ReadOnly Property IsOverloaded() As Boolean
        Get
            Try
                If m_isOverloaded = TriState.[True] Then
                    If DeclarationWithoutParams.IndexOf("Overloads ") >= 0 Then
                        m_isOverloaded = TriState.Unknown
                    Else
                        m_isOverloaded = TriState.[False]
                    End If
                End If
                Return CInt(m_isOverloaded) <> 0
            Catch
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Reads the code model's IsShared flag once. Any exception gives False.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property IsShared() As Boolean
        Get
            Try
                If m_isShared = TriState.[True] Then
                    m_isShared = CType(CInt(NativeFunction.IsShared), TriState)
                End If
                Return CInt(m_isShared) <> 0
            Catch
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Parses the Implements clause of the one-line declaration into DocReferences, one per
    ''' implemented member. Only a declaration that has an Implements clause caches its result; a
    ''' declaration without one gets a fresh empty collection on every call.
    ''' </summary>
    Protected Friend Overrides Function GetImplements() As EntryCollection
        Dim resolvedName As String = Nothing
        Dim ret As New EntryCollection
        If m_implements Is Nothing Then
            Dim decl As String = GetOneLineDeclaration()
            Dim pos As Integer
            Try
                ' The offsets treat IndexOfOutsideQuotes as returning a 1-based position, or 0
                ' when the text is absent. Subtracting 1 turns "absent" into -1. After pos is
                ' incremented back, pos + 11 is the 0-based index just past the 12 characters of "
                ' Implements ".
                pos = StringHelper.IndexOfOutsideQuotes(decl, " Implements ", 1) - 1
            Catch
                pos = -1
            End Try
            If pos = -1 Then
                Return ret
            End If
            pos = pos + 1

            Dim handlesPos As Integer
            Try
                ' A Handles clause after the Implements list ends that list. For "Sub F()
                ' Implements I.F Handles b.Click" only "I.F " is kept, and it is trimmed later.
                handlesPos = decl.IndexOf("Handles ", pos)
            Catch
                handlesPos = -1
            End Try
            If handlesPos <> -1 Then
                decl = decl.Substring(pos + 11, handlesPos - (pos + 11))
            Else
                decl = decl.Substring(pos + 11)
            End If

            ' SplitTypeList splits the clause into names, and each name is then trimmed and
            ' resolved on its own.
            Dim implementedNames As String() = TypeReference.SplitTypeList(decl)
            For Each implName As String In implementedNames
                implName = implName.Trim
                Dim reference As DocReference = Nothing
                ' When the whole name does not resolve, resolvedName comes back as "-". In that
                ' case the name is treated as Type.Member and only its type part is resolved.
                Dim crefName As String = Repository._fileRegistry(ContainingItem).ResolveTypeName(implName, Me, resolvedName)
                If resolvedName <> "-" Then
                    implName = resolvedName
                Else
                    Dim typeName As String = implName
                    Dim memberName As String = implName
                    ' Splits at the last dot, so "N.IBar.Foo" gives type "N.IBar" and member
                    ' "Foo". A name with no dot uses the whole text for both parts.
                    pos = typeName.LastIndexOf("."c)
                    If pos >= 0 Then
                        typeName = typeName.Substring(0, pos)
                        memberName = memberName.Substring(pos + 1)
                    End If
                    typeName = Repository._fileRegistry(ContainingItem).ResolveTypeName(typeName, Me, resolvedName)
                    If resolvedName <> "-" Then
                        crefName = typeName & "." & memberName
                        ' Once the type has resolved, ResolveCrefTarget may find the member in an
                        ' external assembly or on a base type in the repository. When it finds
                        ' nothing, a plain cref is built below instead.
                        Dim found As DocReference = ResolveCrefTarget(typeName, memberName, Nothing)
                        If found IsNot Nothing Then
                            reference = found
                        End If
                    End If
                End If

                ' The fallback reference is "M:" plus crefName. That is the full-name resolver
                ' result, unless only the type part resolved, in which case it is Type.Member.
                If reference Is Nothing Then
                    reference = New DocReference(Repository)
                    reference.CrefName = CrefPrefix & crefName
                End If
                ' The label shows the resolved full name when the whole name resolved, and
                ' otherwise the trimmed text as written.
                reference.Label = implName
                ret.Add(reference)
            Next
            m_implements = ret
            Return ret
        End If
        Return m_implements
    End Function

    ''' <summary>
    ''' Returns the event names from the Handles clause. The search starts only after the last ")"
    ''' of the declaration. For "Sub Click(s As Object, e As EventArgs) Handles b1.Click, b2.Click"
    ''' it gives "b1.Click" and "b2.Click". As with GetImplements, only a found clause is cached.
    ''' </summary>
    Friend Function GetHandledEvents() As LineList
        Dim ret As New LineList
        If m_handledEvents Is Nothing Then
            Dim decl As String = GetOneLineDeclaration()
            Dim pos As Integer = decl.LastIndexOf(")"c)
            pos = decl.IndexOf("Handles ", pos)
            If pos = -1 Then
                Return ret
            End If
            ' 8 is the length of "Handles ", so the remaining text starts at the first event name.
            decl = decl.Substring(pos + 8)
            Dim handledEvents As String() = decl.Split(New Char() {","c})
            For Each handledEvent As String In handledEvents
                ret.Add(handledEvent.Trim)
            Next
            m_handledEvents = ret
            Return ret
        End If
        Return m_handledEvents
    End Function

    ''' <summary>
    ''' "M:" is the documentation id prefix for methods. GetImplements and GetInheritedCommentFrom
    ''' prepend it when they build cref text.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property CrefPrefix() As String
        Get
            Return "M:"
        End Get
    End Property

    ''' <summary>
    ''' Read lazily from the code model. ReturnsVoid tests the function bit of this value, and
    ''' UniqueCrefId, GenerateXmlComment and Compile branch on the constructor kind.
    ''' </summary>
    Friend ReadOnly Property FunctionKind() As vsCMFunction
        Get
            If m_functionKind = vsCMFunction.vsCMFunctionOther Then
                m_functionKind = NativeFunction.FunctionKind
            End If
            Return m_functionKind
        End Get
    End Property

    ''' <summary>
    ''' Builds the documentation id body without the "M:" prefix. A constructor uses its type's
    ''' metadata name plus ".#ctor", followed by GetCrefParamList's text; other methods use their
    ''' own full name followed by that text. An exception leaves the value Nothing and uncached.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property UniqueCrefId() As String
        Get
            Try
                If m_uniqueCrefId Is Nothing Then
                    If FunctionKind = vsCMFunction.vsCMFunctionConstructor Then
                        m_uniqueCrefId = TypeReference.ToMetadataName(ParentFullName, True) & ".#ctor" & GetCrefParamList()
                    Else
                        m_uniqueCrefId = TypeReference.ToMetadataName(FullName, False) & GetCrefParamList()
                    End If
                End If
            Catch
            End Try
            Return m_uniqueCrefId
        End Get
    End Property

    ''' <summary>
    ''' Drops everything from the first "(", so "N.Widget.Render(System.Int32)" becomes
    ''' "N.Widget.Render". An id without parameters already has this form and is kept as is.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property UniqueCrefIdParameterless() As String
        Get
            If m_uniqueCrefIdParameterless Is Nothing Then
                m_uniqueCrefIdParameterless = UniqueCrefId
                Dim pos As Integer = m_uniqueCrefIdParameterless.IndexOf("("c)
                If pos >= 0 Then
                    m_uniqueCrefIdParameterless = m_uniqueCrefIdParameterless.Substring(0, pos)
                End If
            End If
            Return m_uniqueCrefIdParameterless
        End Get
    End Property

    ''' <summary>
    ''' Caches the unique-signature prototype from the code model. On error Nothing is returned and
    ''' the read is tried again on the next call.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property Prototype() As String
        Get
            Try
                If m_prototype Is Nothing Then
                    m_prototype = NativeFunction.Prototype(vsCMPrototype.vsCMPrototypeUniqueSignature)
                End If
            Catch
            End Try
            Return m_prototype
        End Get
    End Property

    ''' <summary>
    ''' Most code model reads in this class go through this view. NativeFunction2 is used only by
    ''' IsGeneric.
    ''' </summary>
    Friend ReadOnly Property NativeFunction() As CodeFunction
        Get
            Try
                Return CType(MemberElement, CodeFunction)
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Only a parent that is a code type yields a namespace. For any other parent, or on error,
    ''' Nothing is returned and the lookup repeats on the next call.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property Namespac() As CodeNamespace
        Get
            Dim parentElement As CodeElement
            Dim ret As CodeNamespace = Nothing
            Try
                If m_namespace Is Nothing Then
                    parentElement = GetParentElement()
                    If parentElement.IsCodeType Then
                        m_namespace = CType(parentElement, CodeType).Namespace
                    End If
                End If
                ret = m_namespace
            Catch
            End Try
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' An explicit access from the code model is kept as it is. vsCMAccessDefault is replaced by
    ''' GetDefaultAccessibility, which is Public for methods.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property Accessibility() As vsCMAccess
        Get
            If m_accessibility = vsCMAccess.vsCMAccessAssemblyOrFamily Then
                Dim access As vsCMAccess = NativeFunction.Access
                If access <> vsCMAccess.vsCMAccessDefault Then
                    m_accessibility = access
                Else
                    m_accessibility = GetDefaultAccessibility()
                End If
            End If
            Return m_accessibility
        End Get
    End Property

    ''' <summary>
    ''' Passes the repository and project profile to the base. All cached fields start at their "not
    ''' computed" values.
    ''' </summary>
    Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As Settings.ProjectProfile)
        MyBase.New(repository, projProfile)
    End Sub

    ''' <summary>
    ''' Non-generic methods get an empty collection, and generic ones parse their type parameters
    ''' from the one-line declaration. Any failure also caches an empty collection, so parsing is
    ''' not tried again.
    ''' </summary>
    Protected Friend Overrides Function GetTypeParamCollection() As TypeParamCollection
        Try
            If m_typeParams Is Nothing Then
                If Not IsGeneric Then
                    m_typeParams = New TypeParamCollection
                Else
                    m_typeParams = VbParameter.ParseTypeParameters(GetOneLineDeclaration(), Me)
                End If
            End If
            Return m_typeParams
        Catch
            m_typeParams = New TypeParamCollection
            Return m_typeParams
        End Try
    End Function

    ''' <summary>
    ''' Resolves the containing element once. It first stores MemberElement as a fallback, then
    ''' tries Parent as a CodeElement, then as the Parent of a CodeElements collection. If both
    ''' casts fail, the method's own element is returned.
    ''' </summary>
    Friend Function GetParentElement() As CodeElement
        If m_parentElement Is Nothing Then
            Try
                m_parentElement = MemberElement
                m_parentElement = CType(NativeFunction.Parent, CodeElement)
            Catch
                Try
                    m_parentElement = CType(CType(NativeFunction.Parent, CodeElements).Parent, CodeElement)
                Catch
                End Try
            End Try
        End If
        Return m_parentElement
    End Function

    ''' <summary>
    ''' Finds the overridden method among repository methods. Only the first entry of Bases is
    ''' followed, since EnvDTE collections are 1-based, and the walk climbs one base at a time. Each
    ''' step looks up the normalized "Base.Name" key plus this method's cref parameter list, so a
    ''' match needs the same parameter types. Lookup failures are swallowed, and the walk ends when
    ''' Bases.Item(1) throws. Parents other than classes and interfaces, and methods that do not
    ''' override, give Nothing.
    ''' </summary>
    Protected Friend Overrides Function GetOverridenMember() As CodeMember2
        Dim ret As CodeMember2 = Nothing

        Try
            If Me.IsOverrides Then
                Dim parentElement As CodeElement = Me.GetParentElement()
                Select Case parentElement.Kind
                    Case vsCMElement.vsCMElementClass
                        Dim parent As CodeClass = CType(CType(parentElement, CodeClass).Bases.Item(1), CodeClass)

                        Do While Not parent Is Nothing
                            Try
                                Dim found As MethodMember = CType(Me.Repository._methods(TopicNameResolver.NormalizeElementNameRaw(parent.FullName & "." & Me.Name, Me.IsVisualBasic) & Me.GetCrefParamList()), MethodMember)
                                If Not found Is Nothing Then
                                    ret = found
                                    Return ret
                                End If
                            Catch

                            End Try

                            Try
                                parent = CType(parent.Bases.Item(1), CodeClass)
                            Catch
                                parent = Nothing
                            End Try
                        Loop

                    Case vsCMElement.vsCMElementInterface
                        ' For interfaces the same walk follows only the first base interface at
                        ' each level.
                        Dim parent As CodeInterface = CType(CType(parentElement, CodeInterface).Bases.Item(1), CodeInterface)

                        Do While Not parent Is Nothing
                            Try
                                Dim found As MethodMember = CType(Me.Repository._methods(TopicNameResolver.NormalizeElementNameRaw(parent.FullName & "." & Me.Name, Me.IsVisualBasic) & Me.GetCrefParamList()), MethodMember)
                                If Not found Is Nothing Then
                                    ret = found
                                    Return ret
                                End If
                            Catch

                            End Try

                            Try
                                parent = CType(parent.Bases.Item(1), CodeInterface)
                            Catch
                                parent = Nothing
                            End Try
                        Loop
                End Select
            End If
        Catch

        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Collects DocReferences for the resolved types of each parameter and of the return type, each
    ''' added with its resolved name as key.
    ''' </summary>
    Protected Friend Overrides Function GetTypesOfReturnAndArgs() As EntryCollection
        Dim l As EntryCollection = Nothing

        Try
            l = New EntryCollection

            Dim p As ParamInfo
            Dim typ As String
            For Each p In Me.GetParamCollection()
                Try
                    typ = p.TypeRef.FullNameWithSuffix

                    ' InStr is 1-based, so Left(typ, ind - 1) keeps everything before the first
                    ' "(", turning "System.String()" into "System.String".
                    Dim ind As Integer = InStr(typ, "(")

                    If ind > 0 Then
                        typ = Left(typ, ind - 1)
                    End If

                    ' Types for which ResolveFullName returns Nothing are left out. A failure on
                    ' one parameter skips only that parameter.
                    typ = Me.ResolveFullName(typ)

                    If Not typ Is Nothing Then
                        Dim reference As New DocReference(Me.Repository)
                        reference.CrefName = typ
                        l.AddWithKey(reference, typ)
                    End If
                Catch

                End Try
            Next

            Try
                ' The return type is added last, read from the code model's Type rather than from
                ' ReturnTypeParameter.
                typ = Me.GetTypeName(Me.NativeFunction.Type)
                typ = Me.ResolveFullName(typ)
                If Not typ Is Nothing Then
                    Dim reference As New DocReference(Me.Repository)
                    reference.CrefName = typ
                    l.AddWithKey(reference, typ)
                End If
            Catch

            End Try
        Catch

        End Try
        Return l
    End Function

    ''' <summary>
    ''' Constructors and other methods draw on separate auto-comment settings from the user
    ''' preferences. Any error yields Nothing.
    ''' </summary>
    Protected Friend Overrides Function GenerateXmlComment() As LineList
        Dim ret As LineList = Nothing
        Try
            If FunctionKind = vsCMFunction.vsCMFunctionConstructor Then
                ret = Me.UserPreferences.constructorAutoCommentSettings.GetComment(Me)
            Else
                ret = Me.UserPreferences.methodAutoCommentSettings.GetComment(Me)
            End If
        Catch
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Looks for an inherited comment in this order: the overridden repository method first. If
    ''' there is none and the method is Overrides, the nearest base type that the external resolver
    ''' knows is tried next. After that comes each implemented member, until one gives a non-empty
    ''' comment. All failures are swallowed, and an empty CommentInfo comes back.
    ''' </summary>
    Protected Friend Overrides Function GetInheritedComment() As CommentInfo
        Dim ret As New CommentInfo
        Try
            Dim overriden As MethodMember = CType(GetOverridenMember(), MethodMember)
            If overriden Is Nothing Then
                If IsOverrides Then
                    Dim baseType As CodeType = CType(CType(GetParentElement(), CodeType).Bases.Item(1), CodeType)
                    Do While baseType IsNot Nothing
                        Try
                            ' The Exit Do runs only when the AllTypes lookup does not throw. A
                            ' throwing lookup moves the walk to the next base, and running out of
                            ' bases leaves baseType Nothing.
                            Dim knownType As Object = Repository.MemberResolverInstance.AllTypes(baseType.FullName)
                            Exit Do
                        Catch
                        End Try

                        Try
                            baseType = CType(baseType.Bases.Item(1), CodeType)
                        Catch
                            baseType = Nothing
                        End Try
                    Loop
                    If baseType IsNot Nothing Then
                        ret = GetInheritedCommentFrom(baseType.FullName, Name, Nothing)
                    End If
                End If
            Else
                ret = GetInheritedCommentFrom(Nothing, Nothing, overriden)
            End If

            If ret.IsEmpty Then
                For Each implemented As DocReference In GetImplements()
                    ' Implemented members without a Target are split at their last dot into type
                    ' and member names and searched by name. Members with a Target supply their
                    ' comment directly.
                    If implemented.Target Is Nothing Then
                        Dim typeName As String = implemented.CrefName
                        Dim memberName As String = implemented.CrefName
                        Dim pos As Integer = typeName.LastIndexOf("."c)
                        If pos >= 0 Then
                            typeName = typeName.Substring(0, pos)
                            memberName = memberName.Substring(pos + 1)
                        End If
                        ret = GetInheritedCommentFrom(typeName, memberName, Nothing)
                    Else
                        ret = GetInheritedCommentFrom(Nothing, Nothing, implemented.Target)
                    End If
                    If Not ret.IsEmpty Then
                        Exit For
                    End If
                Next
            End If
        Catch
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Returns the comment for memberName looked up from typeName, or copied from member when one
    ''' is given. With no member, a type known to the external resolver ends the search there.
    ''' Otherwise typeName is looked up in the repository and the search moves to its first base,
    ''' recursing until a method is found in _methods or no base remains.
    ''' </summary>
    Private Function GetInheritedCommentFrom(ByVal typeName As String, ByVal memberName As String, ByVal member As CodeMember2) As CommentInfo
        Dim baseType As CodeType = Nothing
        Dim ret As New CommentInfo
        If member Is Nothing Then
            Dim baseMethod As MethodMember
            Dim typeElement As CodeMember2
            Dim method As MethodInfo
            Try
                ' If typeName is unknown to the resolver, this lookup or a later call throws and
                ' the repository path below runs instead. If the type is known, the method returns
                ' here even when FindMethod matches no overload.
                Dim knownType As Object = Repository.MemberResolverInstance.AllTypes(typeName)
                method = Repository.MemberResolverInstance.FindMethod(typeName, memberName, ParameterTypeNames)
                If method IsNot Nothing Then
                    Dim crefName As String = TopicNameResolver.NormalizeElementNameRaw(memberName, IsVisualBasic) & GetCrefParamList()
                    ' The comment is loaded through the resolver, marked as inherited and given
                    ' Chm format. Text holds the "M:" cref of the declaring type's member.
                    ret.XmlComment = Repository.MemberResolverInstance.LoadIncludeElement(method, crefName, CrefPrefix)
                    ret.Format = OutputFormat.Chm
                    ret.IsInherited = True
                    ret.Text = CrefPrefix & method.DeclaringType.FullName & "." & crefName
                End If
                Return ret
            Catch
            End Try

            Dim typeFullName As String = TopicNameResolver.NormalizeElementName(typeName, IsVisualBasic)
            Try
                typeElement = Repository.AllItems(typeFullName)
                baseType = CType(CType(typeElement.MemberElement, CodeType).Bases.Item(1), CodeType)
            Catch
            End Try
            ' A type that is not in the repository or has no base gives an empty comment, so the
            ' caller goes on to its next implemented member.
            If baseType Is Nothing Then Return ret

            baseMethod = Nothing
            Try
                ' The key is the normalized "BaseType.member" plus this method's cref parameter
                ' list, so only a base method with the same parameter types matches.
                baseMethod = CType(Repository._methods(TopicNameResolver.NormalizeElementNameRaw(baseType.FullName & "." & memberName, IsVisualBasic) & GetCrefParamList()), MethodMember)
            Catch
            End Try

            If baseMethod Is Nothing Then
                ' When this base has no repository method, the search recurses with the base's
                ' name, which climbs one more level.
                ret = GetInheritedCommentFrom(baseType.FullName, memberName, Nothing)
            Else
                ret = GetInheritedCommentFrom(Nothing, Nothing, baseMethod)
            End If
            Return ret
        End If

        ' A member's own comment is used together with its format and cref key. When that comment
        ' is empty, the member's own GetInheritedComment carries the chain further up.
        ret.XmlComment = member.CommentLines
        ret.Format = member.CommentFormat
        ret.Text = TopicNameResolver.GetCrefKey(member)
        If ret.IsEmpty Then
            ret = member.GetInheritedComment()
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Uses the same search order as GetInheritedCommentFrom but yields a DocReference. Classes try
    ''' only their first base, while interfaces try every interface from GetInherits in order, and
    ''' the first result that is not Nothing wins.
    ''' </summary>
    Protected Function ResolveCrefTarget(ByVal typeName As String, ByVal memberName As String, ByVal member As CodeMember2) As DocReference
        Dim ret As DocReference = Nothing
        If member Is Nothing Then
            Dim typeElement As CodeMember2
            Dim baseName As String
            Dim baseNames As LineList
            Dim baseMethod As MethodMember
            Dim typeFullName As String
            Try
                ' A type known to the external resolver ends the search here. The result is
                ' Nothing when FindMethod finds no overload matching ParameterTypeNames.
                Dim knownType As Object = Repository.MemberResolverInstance.AllTypes(typeName)
                Dim method As MethodInfo = Repository.MemberResolverInstance.FindMethod(typeName, memberName, ParameterTypeNames)
                If method IsNot Nothing Then
                    ret = Repository.MemberResolverInstance.CreateMethodDescriptor(method)
                End If
                Return ret
            Catch
            End Try

            typeFullName = TopicNameResolver.NormalizeElementName(typeName, IsVisualBasic)
            typeElement = Repository.AllItems(typeFullName)
            baseNames = New LineList
            If Not TypeOf typeElement Is InterfaceElement Then
                Try
                    baseName = CType(CType(typeElement.MemberElement, CodeType).Bases.Item(1), CodeType).FullName
                    baseNames.Add(baseName)
                Catch
                End Try
            Else
                For Each inherited As TypeReference In CType(typeElement, InterfaceElement).GetInherits()
                    baseNames.Add(inherited.FullName)
                Next
            End If

            For Each baseName In baseNames
                baseMethod = Nothing
                Try
                    baseMethod = CType(Repository._methods(TopicNameResolver.NormalizeElementNameRaw(baseName & "." & memberName, IsVisualBasic) & GetCrefParamList()), MethodMember)
                Catch
                End Try

                If baseMethod Is Nothing Then
                    ret = ResolveCrefTarget(baseName, memberName, Nothing)
                Else
                    ret = ResolveCrefTarget(Nothing, Nothing, baseMethod)
                End If
                If ret IsNot Nothing Then
                    Return ret
                End If
            Next
            Return ret
        End If

        ' The member was found in the repository, so a DocReference is built from it and this
        ' method.
        ret = New DocReference(member, Me)
        Return ret
    End Function

    ''' <summary>
    ''' Parameter list in documentation id form: full type names separated by "," with no
    ''' spaces. Array brackets come from GetParamTypeText, and "@" is appended to any parameter
    ''' for which IsByRefParameter returns True. Returns an empty string, not "()", when there
    ''' are no parameters. Unlike the display lists, this is recomputed on every call.
    ''' </summary>
    Protected Friend Overrides Function GetCrefParamList() As String
        Dim needComma As Boolean = False
        Dim ret As String
        If NativeFunction.Parameters.Count <> 0 Then
            ret = "("
            ' Reads parameters straight from the code model instead of the cached ParamInfo
            ' collection. Each is cast to CodeParameter2 so that GetParamTypeText and
            ' IsByRefParameter can inspect it.
            For Each element As CodeElement In NativeFunction.Parameters
                Dim param As CodeParameter2 = CType(element, CodeParameter2)
                If needComma Then
                    ret &= ","
                End If
                ret &= GetTypeRefFullName(param.Type, Me)
                ret &= CodeMember2.GetParamTypeText(param, "[", "]")
                If CodeMember2.IsByRefParameter(param) Then
                    ret &= "@"
                End If
                needComma = True
            Next
            ret &= ")"
        Else
            ret = String.Empty
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Display parameter list, cached even when empty: generic type names with their suffixes,
    ''' joined by ", " inside parentheses. With no parameters it is an empty string.
    ''' </summary>
    Protected Friend Overrides Function GetParamList() As String
        If m_paramList IsNot Nothing Then
            Return m_paramList
        End If

        Dim ret As String
        Dim p As ParamInfo
        Dim needComma As Boolean = False
        If GetParamCollection().Count = 0 Then
            m_paramList = String.Empty
            Return String.Empty
        End If

        ret = "("
        For Each p In GetParamCollection()
            If needComma Then
                ret &= ", "
            End If
            ret &= p.TypeRef.GenericNameWithSuffix
            needComma = True
        Next
        ret &= ")"
        m_paramList = ret
        Return ret
    End Function

    ''' <summary>
    ''' Short display list: each parameter's DisplayName followed by its ArraySuffix, joined by ", "
    ''' inside parentheses and cached. It is empty when there are no parameters, and Compile appends
    ''' it for overloaded members.
    ''' </summary>
    Protected Friend Overrides Function GetParamListShort() As String
        Dim needComma As Boolean
        Dim sb As System.Text.StringBuilder
        If m_paramListShort Is Nothing Then
            needComma = False
            If GetParamCollection().Count = 0 Then
                m_paramListShort = String.Empty
                Return String.Empty
            End If

            sb = New System.Text.StringBuilder
            sb.Append("("c)
            For Each p As ParamInfo In GetParamCollection()
                If needComma Then
                    sb.Append(", ")
                End If
                sb.Append(p.TypeRef.DisplayName)
                Dim suffix As String = p.TypeRef.ArraySuffix
                suffix.Replace("("c, "["c)
                suffix.Replace(")"c, "]"c)
                sb.Append(suffix)
                needComma = True
            Next
            sb.Append(")"c)
            m_paramListShort = sb.ToString
        End If
        Return m_paramListShort
    End Function

    ''' <summary>
    ''' Wraps each code model parameter in a ParamInfo once. ParameterTypeNames, GetParamList,
    ''' GetParamListShort and GetTypesOfReturnAndArgs all read this cached collection.
    ''' </summary>
    Protected Friend Overrides Function GetParamCollection() As MemberEntryCollection
        Dim ret As MemberEntryCollection
        Dim p As ParamInfo
        If m_params IsNot Nothing Then
            ret = m_params
        Else
            ret = New MemberEntryCollection
            For Each element As CodeElement In NativeFunction.Parameters
                p = New ParamInfo(CType(element, CodeParameter), Me)
                ret.Add(p)
            Next
            m_params = ret
        End If
        Return ret
    End Function

    Protected Friend Overrides Function IsNested() As Boolean
        Return True
    End Function

    Protected Overrides Function GetDefaultAccessibility() As vsCMAccess
        Return vsCMAccess.vsCMAccessPublic
    End Function

    ''' <summary>
    ''' Sets the template's member names and expands the method or constructor body. parentName
    ''' keeps only the text after the last dot of ParentFullName; InStrRev gives 0 when there is no
    ''' dot, so Mid from 1 keeps the whole name. For parent "N.Widget" and method Render,
    ''' MEMBER-NAME-NOPARAMS is "Widget.Render", and MEMBER-NAME adds a space and the short
    ''' parameter list when ExistsOverloaded is true.
    ''' </summary>
    Protected Friend Overrides Function Compile(ByVal template As TemplateExpander) As String
        CompileBasicMacros(template)
        Dim parentName As String = ParentFullName
        Dim pos As Integer = InStrRev(parentName, ".")
        parentName = Mid(parentName, pos + 1)
        Dim memberName As String
        If FunctionKind <> vsCMFunction.vsCMFunctionConstructor Then
            memberName = parentName & "." & Name
            template.SetValue("MEMBER-NAME-NOPARAMS", memberName)
            If ExistsOverloaded() Then
                memberName = memberName & " " & GetParamListShort()
            End If
            template.SetValue("MEMBER-NAME", memberName)
            Return template.GetValue("vbdoc-method-body", False)
        End If

        ' A constructor's name is "Widget", then the template's constructor word, then a trailing
        ' space. An overload list follows that space directly.
        memberName = parentName & " " & template.GetConstructorTypeName() & " "
        template.SetValue("MEMBER-NAME-NOPARAMS", memberName)
        If ExistsOverloaded() Then
            memberName &= GetParamListShort()
        End If
        template.SetValue("MEMBER-NAME", memberName)
        Return template.GetValue("vbdoc-constructor-body", False)
    End Function
End Class
