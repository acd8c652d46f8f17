' Describes one Visual Basic property read through the Visual Studio code model, so that
' documentation can be generated or inherited for it. Most members read the underlying
' CodeProperty, or CodeProperty2 when the element supports it, once and then cache the result in a
' private field. A sentinel such as TriState.True, vsCMAccessAssemblyOrFamily or Nothing marks a
' value that has not been computed yet. Modifier flags come from keyword searches in the one-line
' declaration text, while parameters, accessors and attributes come from the code model. Inherited
' comments and cross references are found by walking base types and implemented members, first
' through the member resolver's loaded types and then through the repository's own source items.
' Compile fills the property template with names, return text and dependency property values, and
' returns the expanded body.
Imports EnvDTE80.vsCMPropertyKind
Imports System.Reflection

Friend Class PropertyDocumenter
    Inherits CodeMember2

    ''' <summary>
    ''' Identifier field of a dependency property that backs this property, or Nothing. When it is
    ''' set, Compile adds it as the identifier field and emits the dependency flag, the attached
    ''' flag and the metadata.
    ''' </summary>
    Protected Friend _dependencyProperty As VariableElement = Nothing
    ''' <summary>
    ''' Cache for ParamTypeNames. It stays Nothing until the first read, then holds one entry per
    ''' parameter, or an empty array for a property without parameters.
    ''' </summary>
    Private _paramTypeNames() As String = Nothing

#Region " Base property overrides "

    ''' <summary>
    ''' Reads and writes the doc comment directly on the code model property, so a set goes straight
    ''' to the code element rather than to a cached copy.
    ''' </summary>
    Protected Friend Overrides Property DteDocComment() As String
        Get
            Return DteProperty.DocComment
        End Get
        Set(ByVal value As String)
            DteProperty.DocComment = value
        End Set
    End Property

#End Region

    Friend Property DependencyProperty() As VariableElement
        Get
            Return _dependencyProperty
        End Get
        Set(ByVal value As VariableElement)
            _dependencyProperty = value
        End Set
    End Property

    ''' <summary>
    ''' The accessor flags use TriState.True as the not-yet-computed marker. On the first read,
    ''' HasGetter and HasSetter replace it with False, or with Unknown when the accessor exists.
    ''' </summary>
    Private _hasSetter As TriState = TriState.True
    Private _hasGetter As TriState = TriState.True
    ''' <summary>
    ''' vsCMAccessAssemblyOrFamily marks the accessor access levels as not yet computed.
    ''' GetterAccess and SetterAccess replace it on their first read.
    ''' </summary>
    Private _getterAccess As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily
    Private _setterAccess As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily

    ''' <summary>
    ''' Builds the parameter type names that ResolveInheritedComment and ResolveInheritedCref pass
    ''' to FindProperty, so that a reflected property is matched by signature as well as by name.
    ''' </summary>
    Private ReadOnly Property ParamTypeNames() As String()
        Get
            If _paramTypeNames Is Nothing Then
                ' An empty array, not Nothing, is cached for a property without parameters, so
                ' later reads return it without going back to the code model.
                ReDim _paramTypeNames(-1)
                If GetParamCollection.Count > 0 Then
                    ReDim _paramTypeNames(GetParamCollection.Count - 1)
                    ' The parameter collection is read with 1-based indexes, hence index - 1 when
                    ' filling the zero-based array.
                    For index As Integer = 1 To GetParamCollection.Count
                        Dim suffix As String = GetParamCollection(index).TypeRef.ArraySuffix
                        ' Array suffixes are given brackets. For example, an ArraySuffix of "(,)"
                        ' yields the type's FullName followed by "[,]".
                        suffix = suffix.Replace("("c, "["c)
                        suffix = suffix.Replace(")"c, "]"c)
                        _paramTypeNames(index - 1) = GetParamCollection(index).TypeRef.FullName + suffix
                    Next
                End If
            End If
            Return _paramTypeNames
        End Get
    End Property

    ''' <summary>
    ''' Tells whether the property can be written. It prefers CodeProperty2.ReadWrite; when only a
    ''' CodeProperty is available, it probes the Setter accessor and treats an exception as no
    ''' setter.
    ''' </summary>
    Friend Overridable ReadOnly Property HasSetter() As Boolean
        Get
            ' Only the first read computes the value. Later reads return the cached TriState
            ' converted to Boolean.
            If _hasSetter = TriState.True Then
                _hasSetter = TriState.False
                If DteProperty2 IsNot Nothing Then
                    If DteProperty2.ReadWrite = vsCMPropertyKindReadWrite Or _
                       DteProperty2.ReadWrite = vsCMPropertyKindWriteOnly Then
                        _hasSetter = TriState.Unknown
                    End If
                Else
                    Try
                        If DteProperty.Setter IsNot Nothing Then
                            _hasSetter = TriState.Unknown
                        End If
                    Catch
                        _hasSetter = TriState.False
                    End Try
                End If
            End If
            Return _hasSetter
        End Get
    End Property

    ''' <summary>
    ''' Mirrors HasSetter for the getter: the read-write and read-only kinds count as readable, and
    ''' without CodeProperty2 the Getter accessor is probed.
    ''' </summary>
    Friend Overridable ReadOnly Property HasGetter() As Boolean
        Get
            If _hasGetter = TriState.True Then
                _hasGetter = TriState.False
                If DteProperty2 IsNot Nothing Then
                    If DteProperty2.ReadWrite = vsCMPropertyKindReadWrite Or _
                       DteProperty2.ReadWrite = vsCMPropertyKindReadOnly Then
                        _hasGetter = TriState.Unknown
                    End If
                Else
                    Try
                        If DteProperty.Getter IsNot Nothing Then
                            _hasGetter = TriState.Unknown
                        End If
                    Catch
                        _hasGetter = TriState.False
                    End Try
                End If
            End If
            Return _hasGetter
        End Get
    End Property

    ''' <summary>
    ''' Visual Basic properties cannot declare type parameters, so this is fixed at False.
    ''' GetTypeParamCollection relies on it.
    ''' </summary>
    Friend Overrides ReadOnly Property IsGeneric() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' CodeProperty2 view of the member, or Nothing when the element does not support that
    ''' interface, because the failed cast is caught. HasGetter, HasSetter and GetParamCollection
    ''' use it for ReadWrite and Parameters.
    ''' </summary>
    Friend ReadOnly Property DteProperty2() As EnvDTE80.CodeProperty2
        Get
            Try
                Return CType(MemberElement, EnvDTE80.CodeProperty2)
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Access of the Get accessor. An accessor without its own modifier reports vsCMAccessDefault
    ''' and then takes the property's Accessibility. Without a getter, the cached value stays
    ''' vsCMAccessDefault.
    ''' </summary>
    Friend Overridable ReadOnly Property GetterAccess() As EnvDTE.vsCMAccess
        Get
            If _getterAccess = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily Then
                _getterAccess = EnvDTE.vsCMAccess.vsCMAccessDefault
                If HasGetter Then
                    Dim access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault
                    Try
                        ' If reading the accessor throws, access stays at default, so the
                        ' property's own level is used.
                        access = DteProperty.Getter.Access
                    Catch
                    End Try
                    If access <> EnvDTE.vsCMAccess.vsCMAccessDefault Then
                        _getterAccess = access
                    Else
                        _getterAccess = Accessibility
                    End If
                End If
            End If
            Return _getterAccess
        End Get
    End Property

    ''' <summary>
    ''' Same computation as GetterAccess, applied to the Set accessor.
    ''' </summary>
    Friend Overridable ReadOnly Property SetterAccess() As EnvDTE.vsCMAccess
        Get
            If _setterAccess = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily Then
                _setterAccess = EnvDTE.vsCMAccess.vsCMAccessDefault
                If HasSetter Then
                    Dim access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault
                    Try
                        access = DteProperty.Setter.Access
                    Catch
                    End Try
                    If access <> EnvDTE.vsCMAccess.vsCMAccessDefault Then
                        _setterAccess = access
                    Else
                        _setterAccess = Accessibility
                    End If
                End If
            End If
            Return _setterAccess
        End Get
    End Property

    Private _attributes As List(Of AttributeInfo)
    ''' <summary>
    ''' Attributes are read once from the code model. An exception returns Nothing and leaves the
    ''' cache empty, so the next read tries again.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property Attributes() As List(Of AttributeInfo)
        Get
            Try
                If _attributes Is Nothing Then
                    _attributes = AttributeInfo.ReadAttributes(DteProperty.Attributes)
                End If
                Return _attributes
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private _returnTypeParameter As ParamInfo = Nothing
    ''' <summary>
    ''' Wraps the property's type as a ParamInfo and caches it after the first successful read.
    ''' Returns Nothing if the code model throws.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property ReturnTypeParameter() As ParamInfo
        Get
            Try
                If _returnTypeParameter Is Nothing Then
                    _returnTypeParameter = New ParamInfo(DteProperty.Type, Me)
                End If
                Return _returnTypeParameter
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private _isOverridable As TriState = TriState.True
    ''' <summary>
    ''' Reports Overridable only when the declaration holds that keyword and the property is not
    ''' Overrides, MustOverride or NotOverridable. The NotOverridable test matters because
    ''' "NotOverridable " also contains "Overridable ", so the text search alone would report such a
    ''' property as overridable.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property IsOverridable() As Boolean
        Get
            Try
                If _isOverridable = TriState.True Then
                    If IsOverrides Or IsMustOverride Or IsNotOverridable Then
                        _isOverridable = TriState.False
                    Else
                        _isOverridable = DeclarationWithoutParams.IndexOf("Overridable ") >= 0
                    End If
                End If
                Return _isOverridable
            Catch
                Return False
            End Try
        End Get
    End Property

    Private _isOverrides As TriState = TriState.True
    ''' <summary>
    ''' Overrides is read from the declaration text, but a MustOverride member is reported as not
    ''' overriding.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property IsOverrides() As Boolean
        Get
            Try
                If _isOverrides = TriState.True Then
                    If IsMustOverride Then
                        _isOverrides = TriState.False
                    Else
                        _isOverrides = DeclarationWithoutParams.IndexOf("Overrides ") >= 0
                    End If
                End If
                Return _isOverrides
            Catch
                Return False
            End Try
        End Get
    End Property

    Private _isMustOverride As TriState = TriState.True
    ''' <summary>
    ''' For classes and structures, the flag comes from the accessor's MustImplement, using the
    ''' getter or, for a write-only property, the setter. Members of an interface return False.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property IsMustOverride() As Boolean
        Get
            Try
                If _isMustOverride = TriState.True Then
                    If ParentKind <> EnvDTE.vsCMElement.vsCMElementInterface Then
                        Dim accessor As EnvDTE.CodeFunction
                        If DteProperty.Getter Is Nothing Then
                            accessor = DteProperty.Setter
                        Else
                            accessor = DteProperty.Getter
                        End If
                        _isMustOverride = accessor.MustImplement
                    Else
                        _isMustOverride = TriState.False
                    End If
                End If
                Return _isMustOverride
            Catch
                Return False
            End Try
        End Get
    End Property

    Private _isShadows As TriState = TriState.True
    ''' <summary>
    ''' Detects Shadows by a keyword search in the declaration text, which is cut off before the
    ''' parameter list.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property IsShadows() As Boolean
        Get
            Try
                If _isShadows = TriState.True Then
                    _isShadows = DeclarationWithoutParams.IndexOf("Shadows ") >= 0
                End If
                Return _isShadows
            Catch
                Return False
            End Try
        End Get
    End Property

    Private _declarationWithoutParams As String = Nothing
    ''' <summary>
    ''' Declaration text with any leading attribute block removed and cut off at the parameter
    ''' list's "(", used by all the keyword tests. For example, "&lt;Browsable(False)&gt; Public
    ''' Overridable Property Item(ByVal i As Integer) As String" becomes "Public Overridable
    ''' Property Item".
    ''' </summary>
    Protected Friend Overridable ReadOnly Property DeclarationWithoutParams() As String
        Get
            Try
                If _declarationWithoutParams Is Nothing Then
                    Dim position As Integer
                    _declarationWithoutParams = GetOneLineDeclaration()
                    ' The attribute block is removed first so that a "(" inside attribute
                    ' arguments is not taken for the parameter list. The ">" search skips quoted
                    ' text, and the helper's 1-based result makes Mid start just after the ">".
                    If _declarationWithoutParams.StartsWith("<") Then
                        position = StringHelper.IndexOfOutsideQuotes(_declarationWithoutParams, ">", 1)
                        If position > 0 Then
                            _declarationWithoutParams = Mid(_declarationWithoutParams, position + 1)
                        End If
                    End If
                    ' A property without parameters has no "(" left, so its whole declaration,
                    ' including any As clause, is kept. The keyword tests still work because the
                    ' modifiers come first.
                    position = _declarationWithoutParams.IndexOf("("c)
                    If position > 0 Then
                        _declarationWithoutParams = _declarationWithoutParams.Substring(0, position).Trim
                    End If
                End If
                Return _declarationWithoutParams
            Catch
                Return String.Empty
            End Try
        End Get
    End Property

    Private _isNotOverridable As TriState = TriState.True
    ''' <summary>
    ''' Stores Unknown when "NotOverridable " is found and False otherwise, keeping TriState.True
    ''' only as the not-computed marker.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property IsNotOverridable() As Boolean
        Get
            Try
                If _isNotOverridable = TriState.True Then
                    If DeclarationWithoutParams.IndexOf("NotOverridable ") < 0 Then
                        _isNotOverridable = TriState.False
                    Else
                        _isNotOverridable = TriState.Unknown
                    End If
                End If
                Return _isNotOverridable
            Catch
                Return False
            End Try
        End Get
    End Property

    Private _isOverloads As TriState = TriState.True
    ''' <summary>
    ''' Overloads flag, found by the same keyword search and cached in the same way as
    ''' NotOverridable.
    ''' </summary>
    Protected Friend Overridable ReadOnly Property IsOverloads() As Boolean
        Get
            Try
                If _isOverloads = TriState.True Then
                    If DeclarationWithoutParams.IndexOf("Overloads ") >= 0 Then
                        _isOverloads = TriState.Unknown
                    Else
                        _isOverloads = TriState.False
                    End If
                End If
                Return _isOverloads
            Catch
                Return False
            End Try
        End Get
    End Property

    Private _isDefault As TriState = TriState.True
    ''' <summary>
    ''' Default flag for a default indexed property, found by a text search on the declaration and
    ''' cached like the other modifiers.
    ''' </summary>
    Protected Friend Overridable ReadOnly Property IsDefault() As Boolean
        Get
            Try
                If _isDefault = TriState.True Then
                    If DeclarationWithoutParams.IndexOf("Default ") < 0 Then
                        _isDefault = TriState.False
                    Else
                        _isDefault = TriState.Unknown
                    End If
                End If
                Return _isDefault
            Catch
                Return False
            End Try
        End Get
    End Property

    Private _isShared As TriState = TriState.True
    ''' <summary>
    ''' Shared is read from an accessor's IsShared, using the getter when present and otherwise the
    ''' setter. Any exception returns False without caching.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property IsShared() As Boolean
        Get
            Try
                If _isShared = TriState.True Then
                    Dim accessor As EnvDTE.CodeFunction
                    If DteProperty.Getter IsNot Nothing Then
                        accessor = DteProperty.Getter
                    Else
                        accessor = DteProperty.Setter
                    End If
                    _isShared = accessor.IsShared
                End If
                Return _isShared
            Catch
                Return False
            End Try
        End Get
    End Property

    Private _implements As EntryCollection = Nothing
    ''' <summary>
    ''' Builds references for the members named in the Implements clause, for example "Public
    ''' Property Count As Integer Implements ICollection.Count". Each entry gets a label and either
    ''' a reference found through the inherited-member lookup or a plain cref with the "P:" prefix.
    ''' The list is cached only when an Implements clause exists; otherwise a new empty list is
    ''' returned on every call.
    ''' </summary>
    Protected Friend Overrides Function GetImplements() As EntryCollection
        Dim resolvedName As String
        Dim implementsList As New EntryCollection
        If _implements Is Nothing Then
            Dim reference As DocReference
            Dim crefName As String
            Dim inheritedReference As DocReference
            Dim declaration As String
            Dim typeName As String
            Dim memberName As String
            Dim position As Integer
            declaration = GetOneLineDeclaration()
            ' IndexOfOutsideQuotes gives a 1-based position, with 0 for no match, so subtracting 1
            ' turns "not found" into -1. After adding 1 back, Substring(position + 11) skips the
            ' 12 characters of " Implements " in zero-based terms: a match at 1-based position 20
            ' starts the list at index 31.
            position = StringHelper.IndexOfOutsideQuotes(declaration, " Implements ", 1) - 1
            If position <> -1 Then
                position = position + 1
                declaration = declaration.Substring(position + 11)
                For Each implementedName As String In TypeReference.SplitTypeList(declaration)
                    implementedName = implementedName.Trim
                    reference = Nothing
                    ' ResolveTypeName returns the cref form and reports through resolvedName. A
                    ' value of "-" there means the name was not resolved as written.
                    crefName = Repository._fileRegistry(ContainingItem).ResolveTypeName(implementedName, Me, resolvedName)
                    If resolvedName <> "-" Then
                        implementedName = resolvedName
                    Else
                        typeName = implementedName
                        memberName = implementedName
                        position = typeName.LastIndexOf("."c)
                        If position >= 0 Then
                            typeName = typeName.Substring(0, position)
                            memberName = memberName.Substring(position + 1)
                        End If
                        typeName = Repository._fileRegistry(ContainingItem).ResolveTypeName(typeName, Me, resolvedName)
                        If resolvedName <> "-" Then
                            crefName = typeName + "." + memberName
                            ' A match found in a loaded assembly or in the repository supplies a
                            ' ready reference, which replaces the plain cref built below.
                            inheritedReference = ResolveInheritedCref(typeName, memberName, Nothing)
                            If inheritedReference IsNot Nothing Then
                                reference = inheritedReference
                            End If
                        End If
                    End If
                    ' Without a ready reference, the cref is "P:" plus crefName. That is
                    ' "Type.Member" when the interface part resolved, and otherwise the first
                    ' ResolveTypeName result.
                    If reference Is Nothing Then
                        reference = New DocReference(Repository)
                        reference.CrefName = CrefPrefix + crefName
                    End If
                    ' The label is the resolved full name when the whole name resolved, and
                    ' otherwise the trimmed text from the declaration.
                    reference.Label = implementedName
                    implementsList.Add(reference)
                Next
                _implements = implementsList
                Return implementsList
            End If
            Return implementsList
        End If
        Return _implements
    End Function

#Region "Locations"

    ''' <summary>
    ''' _startPoint holds a point set through the StartPoint setter. While it is Nothing, a point
    ''' taken from the code element is cached in the default field instead.
    ''' </summary>
    Private _startPoint As EnvDTE.EditPoint = Nothing
    Private _defaultStartPoint As EnvDTE.EditPoint = Nothing

    ''' <summary>
    ''' Returns a new EditPoint on every read, so a caller that moves it cannot shift the stored
    ''' point. A point that was set is copied and then moved to its absolute offset, so the copy
    ''' sits at the same position.
    ''' </summary>
    Protected Friend Overrides Property StartPoint() As EnvDTE.EditPoint
        Get
            If _startPoint Is Nothing Then
                If _defaultStartPoint Is Nothing Then
                    _defaultStartPoint = MemberElement.StartPoint.CreateEditPoint
                End If
                Return _defaultStartPoint.CreateEditPoint
            Else
                Dim point = _startPoint.CreateEditPoint
                point.MoveToAbsoluteOffset(_startPoint.AbsoluteCharOffset)
                Return point
            End If
        End Get
        Set(ByVal value As EnvDTE.EditPoint)
            _startPoint = value
        End Set
    End Property

    Private _endPoint As EnvDTE.EditPoint = Nothing
    Private _defaultEndPoint As EnvDTE.EditPoint = Nothing

    ''' <summary>
    ''' Same scheme as StartPoint, applied to the end of the member.
    ''' </summary>
    Protected Friend Overrides Property EndPoint() As EnvDTE.EditPoint
        Get
            If _endPoint Is Nothing Then
                If _defaultEndPoint Is Nothing Then
                    _defaultEndPoint = MemberElement.EndPoint.CreateEditPoint
                End If
                Return _defaultEndPoint.CreateEditPoint
            Else
                Dim point = _endPoint.CreateEditPoint
                point.MoveToAbsoluteOffset(_endPoint.AbsoluteCharOffset)
                Return point
            End If
        End Get
        Set(ByVal value As EnvDTE.EditPoint)
            _endPoint = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Documentation ID prefix for properties, used in crefs and in the keys of loaded XML
    ''' documentation.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property CrefPrefix() As String
        Get
            Return "P:"
        End Get
    End Property

    Private _uniqueCrefId As String = Nothing
    ''' <summary>
    ''' Metadata name followed by GetCrefParamList's output. It stays Nothing if building it throws,
    ''' so it is retried on the next read.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property UniqueCrefId() As String
        Get
            Try
                If _uniqueCrefId Is Nothing Then
                    _uniqueCrefId = TypeReference.ToMetadataName(FullName, False) + GetCrefParamList()
                End If
            Catch
            End Try
            Return _uniqueCrefId
        End Get
    End Property

    Private _uniqueCrefIdParameterless As String = Nothing
    ''' <summary>
    ''' Cuts UniqueCrefId at the first "(", so "N.C.Item(System.Int32)" becomes "N.C.Item". A
    ''' parameterless property's id is used as it is.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property UniqueCrefIdParameterless() As String
        Get
            If _uniqueCrefIdParameterless Is Nothing Then
                _uniqueCrefIdParameterless = UniqueCrefId
                Dim position As Integer = _uniqueCrefIdParameterless.IndexOf("("c)
                If position >= 0 Then
                    _uniqueCrefIdParameterless = _uniqueCrefIdParameterless.Substring(0, position)
                End If
            End If
            Return _uniqueCrefIdParameterless
        End Get
    End Property

    Private _prototype As String = Nothing
    ''' <summary>
    ''' Unique signature prototype from the code model, cached once it has been read. It stays
    ''' Nothing while the code model throws.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property Prototype() As String
        Get
            Try
                If _prototype Is Nothing Then
                    _prototype = DteProperty.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeUniqueSignature)
                End If
            Catch
            End Try
            Return _prototype
        End Get
    End Property

    ''' <summary>
    ''' CodeProperty view of the member element, or Nothing when the cast fails. Most members then
    ''' run into an exception, which their own Try catches.
    ''' </summary>
    Friend ReadOnly Property DteProperty() As EnvDTE.CodeProperty
        Get
            Try
                Return CType(MemberElement, EnvDTE.CodeProperty)
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private _namespace As EnvDTE.CodeNamespace = Nothing
    ''' <summary>
    ''' Namespace of the containing type, taken from GetParentElement. Nothing is returned, and
    ''' nothing is cached, when the parent is not a code type or the code model throws.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property Namespac() As EnvDTE.CodeNamespace
        Get
            Dim parentElement As EnvDTE.CodeElement
            Try
                If _namespace Is Nothing Then
                    parentElement = GetParentElement()
                    If parentElement.IsCodeType Then
                        _namespace = CType(parentElement, EnvDTE.CodeType).Namespace
                    End If
                End If
                Return _namespace
            Catch
            End Try
            Return Nothing
        End Get
    End Property

    Private _accessibility As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily
    ''' <summary>
    ''' Declared access of the property. A property without an access modifier reports
    ''' vsCMAccessDefault and gets GetDefaultAccessibility instead. The accessor access levels fall
    ''' back to this value.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property Accessibility() As EnvDTE.vsCMAccess
        Get
            If _accessibility = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily Then
                Dim access As EnvDTE.vsCMAccess
                access = DteProperty.Access
                If access <> EnvDTE.vsCMAccess.vsCMAccessDefault Then
                    _accessibility = access
                Else
                    _accessibility = GetDefaultAccessibility()
                End If
            End If
            Return _accessibility
        End Get
    End Property

    Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As Settings.ProjectProfile)
        MyBase.New(repository, projProfile)
    End Sub

    ''' <summary>
    ''' Computes some property values so that they can be cached.
    ''' </summary>
    Protected Friend Overrides Sub ComputeProperties()
        MyBase.ComputeProperties()
        Dim hasAccessor As Boolean
        ' Each read is kept only for its side effect of filling the cached accessor flags and
        ' access levels, so later callers get them without touching the code model again.
        hasAccessor = HasGetter
        hasAccessor = HasSetter
        Dim access As EnvDTE.vsCMAccess
        access = GetterAccess
        access = SetterAccess
    End Sub

#Region "Type params"

    Private _typeParams As TypeParamCollection = Nothing
    ''' <summary>
    ''' IsGeneric is False in this class, so the declaration is parsed only if a derived class
    ''' reports generic; otherwise an empty collection is cached. A parse failure also caches an
    ''' empty collection.
    ''' </summary>
    Protected Friend Overrides Function GetTypeParamCollection() As TypeParamCollection
        Try
            If _typeParams Is Nothing Then
                If IsGeneric Then
                    _typeParams = VbParameter.ParseTypeParameters(GetOneLineDeclaration(), Me)
                Else
                    _typeParams = New TypeParamCollection
                End If
            End If
            Return _typeParams
        Catch
            _typeParams = New TypeParamCollection
            Return _typeParams
        End Try
    End Function

#End Region

    Private _parentElement As EnvDTE.CodeElement = Nothing
    ''' <summary>
    ''' Element that contains the property, cached after the first call. When Parent throws, it
    ''' falls back to the parent of the element's collection. If both throw, the property's own
    ''' element stays cached, because it was assigned first.
    ''' </summary>
    Friend Function GetParentElement() As EnvDTE.CodeElement
        If _parentElement Is Nothing Then
            Try
                _parentElement = MemberElement
                _parentElement = DteProperty.Parent
            Catch
                Try
                    _parentElement = DteProperty.Collection.Parent
                Catch
                End Try
            End Try
        End If
        Return _parentElement
    End Function

    ''' <summary>
    ''' Finds this property's counterpart in a base type among the repository's documenters. The key
    ''' is the normalized "BaseFullName.Name" plus the cref parameter list, so overloaded indexers
    ''' match by signature. Only the first entry of each Bases collection is followed, up the chain
    ''' until a match is found. Parents other than classes and interfaces give Nothing.
    ''' </summary>
    Protected Friend Overrides Function GetOverridenMember() As CodeMember2
        Try
            Dim parentElement As EnvDTE.CodeElement = GetParentElement()
            Select Case parentElement.Kind
                Case EnvDTE.vsCMElement.vsCMElementClass
                    Dim baseClass As EnvDTE.CodeClass = CType(CType(parentElement, EnvDTE.CodeClass).Bases.Item(1), EnvDTE.CodeClass)
                    While baseClass IsNot Nothing
                        Try
                            ' A failed lookup is swallowed so that the walk continues with the
                            ' next base.
                            Dim baseProperty As PropertyDocumenter = CType(Repository._properties(TopicNameResolver.NormalizeElementNameRaw(baseClass.FullName + "." + Name, IsVisualBasic) + GetCrefParamList()), PropertyDocumenter)
                            If baseProperty IsNot Nothing Then
                                Return baseProperty
                            End If
                        Catch
                        End Try
                        Try
                            ' Any exception while reading the next base ends the walk.
                            baseClass = CType(baseClass.Bases.Item(1), EnvDTE.CodeClass)
                        Catch
                            baseClass = Nothing
                        End Try
                    End While
                Case EnvDTE.vsCMElement.vsCMElementInterface
                    Dim baseInterface As EnvDTE.CodeInterface = CType(CType(parentElement, EnvDTE.CodeInterface).Bases.Item(1), EnvDTE.CodeInterface)
                    While baseInterface IsNot Nothing
                        Try
                            Dim baseProperty As PropertyDocumenter = CType(Repository._properties(TopicNameResolver.NormalizeElementNameRaw(baseInterface.FullName + "." + Name, IsVisualBasic) + GetCrefParamList()), PropertyDocumenter)
                            If baseProperty IsNot Nothing Then
                                Return baseProperty
                            End If
                        Catch
                        End Try
                        Try
                            baseInterface = CType(baseInterface.Bases.Item(1), EnvDTE.CodeInterface)
                        Catch
                            baseInterface = Nothing
                        End Try
                    End While
            End Select
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks for a comment to inherit, in this order: the overridden property found in the
    ''' repository; then, for an Overrides property without such a match, the first base type the
    ''' member resolver holds; finally each implemented member, until one yields a non-empty
    ''' comment. Any exception returns what was found so far, which may be an empty CommentInfo.
    ''' </summary>
    Protected Friend Overrides Function GetInheritedComment() As CommentInfo
        Dim overridenProperty As PropertyDocumenter
        Dim comment As New CommentInfo
        Try
            overridenProperty = CType(GetOverridenMember(), PropertyDocumenter)
            If overridenProperty Is Nothing Then
                If IsOverrides Then
                    Dim baseType As EnvDTE.CodeType
                    baseType = CType(CType(GetParentElement(), EnvDTE.CodeType).Bases.Item(1), EnvDTE.CodeType)
                    While baseType IsNot Nothing
                        Try
                            ' The AllTypes lookup is used only as a test. A type the resolver
                            ' holds ends the loop, and a failed lookup moves on to that type's
                            ' base.
                            Dim loadedType = Repository.MemberResolverInstance.AllTypes(baseType.FullName)
                            Exit While
                        Catch
                        End Try
                        Try
                            baseType = CType(baseType.Bases.Item(1), EnvDTE.CodeType)
                        Catch
                            baseType = Nothing
                        End Try
                    End While
                    If baseType IsNot Nothing Then
                        comment = ResolveInheritedComment(baseType.FullName, Name, Nothing)
                    End If
                End If
            Else
                comment = ResolveInheritedComment(Nothing, Nothing, overridenProperty)
            End If
            If comment.IsEmpty Then
                Dim typeName As String
                Dim memberName As String
                Dim position As Integer
                For Each implemented As DocReference In GetImplements()
                    If implemented.Target IsNot Nothing Then
                        comment = ResolveInheritedComment(Nothing, Nothing, implemented.Target)
                    Else
                        ' An implemented member without a resolved target has only a cref. It is
                        ' split at its last dot into type and member names for a lookup by name.
                        typeName = implemented.CrefName
                        memberName = implemented.CrefName
                        position = typeName.LastIndexOf("."c)
                        If position >= 0 Then
                            typeName = typeName.Substring(0, position)
                            memberName = memberName.Substring(position + 1)
                        End If
                        comment = ResolveInheritedComment(typeName, memberName, Nothing)
                    End If
                    If comment.IsEmpty = False Then Exit For
                Next
            End If
        Catch
        End Try
        Return comment
    End Function

    ''' <summary>
    ''' Returns the comment of a member that is either given directly or named by type and member.
    ''' By name, it first asks the member resolver for a reflected property that matches the name
    ''' and ParamTypeNames, and loads its XML comment as inherited CHM-format text. Otherwise it
    ''' moves to the first base of the repository item for typeName and recurses. With a member,
    ''' that member's own comment is used, or its inherited comment when it has none.
    ''' </summary>
    Private Function ResolveInheritedComment(ByVal typeName As String, ByVal memberName As String, ByVal member As CodeMember2) As CommentInfo
        Dim typeMember As CodeMember2
        Dim baseType As EnvDTE.CodeType
        Dim comment As New CommentInfo
        If member Is Nothing Then
            Try
                ' As in GetInheritedComment, this lookup only checks that the type is loaded. Any
                ' failure in this block drops through to the walk over the repository's source
                ' items.
                Dim loadedType = Repository.MemberResolverInstance.AllTypes(typeName)
                Dim propInfo As PropertyInfo
                propInfo = Repository.MemberResolverInstance.FindProperty(typeName, memberName, ParamTypeNames)
                If propInfo IsNot Nothing Then
                    Dim crefName As String = TopicNameResolver.NormalizeElementNameRaw(memberName, IsVisualBasic) + GetCrefParamList()
                    comment.XmlComment = Repository.MemberResolverInstance.LoadIncludeElement(propInfo, crefName, CrefPrefix)
                    comment.Format = OutputFormat.Chm
                    comment.IsInherited = True
                    ' Text holds the cref key of the source, for example "P:" + "N.Base" + "." +
                    ' "Item(System.Int32)".
                    comment.Text = CrefPrefix + propInfo.DeclaringType.FullName + "." + crefName
                End If
                ' A loaded type without a matching property still returns here, with an empty
                ' comment, rather than trying the source items.
                Return comment
            Catch
            End Try
            typeMember = Repository.AllItems(TopicNameResolver.NormalizeElementName(typeName, IsVisualBasic))
            Try
                baseType = CType(CType(typeMember.MemberElement, EnvDTE.CodeType).Bases.Item(1), EnvDTE.CodeType)
            Catch
                baseType = Nothing
            End Try
            Dim baseProperty As PropertyDocumenter = Nothing
            Try
                baseProperty = CType(Repository._properties(TopicNameResolver.NormalizeElementNameRaw(baseType.FullName + "." + memberName, IsVisualBasic) + GetCrefParamList()), PropertyDocumenter)
            Catch
            End Try
            If baseProperty Is Nothing Then
                comment = ResolveInheritedComment(baseType.FullName, memberName, Nothing)
            Else
                comment = ResolveInheritedComment(Nothing, Nothing, baseProperty)
            End If
            Return comment
        End If
        comment.XmlComment = member.CommentLines
        comment.Format = member.CommentFormat
        comment.Text = TopicNameResolver.GetCrefKey(member)
        If comment.IsEmpty Then
            ' Chains upward: an undocumented member passes on whatever it inherits in turn.
            comment = member.GetInheritedComment()
        End If
        Return comment
    End Function

    ''' <summary>
    ''' Counterpart of ResolveInheritedComment that returns a DocReference instead of comment text.
    ''' A loaded type gives a descriptor from the member resolver. Otherwise the repository item's
    ''' bases are searched, all inherited interfaces for an interface item but only the first base
    ''' for other types, stopping at the first reference found. With a member, a reference to that
    ''' member is returned directly.
    ''' </summary>
    Protected Function ResolveInheritedCref(ByVal typeName As String, ByVal memberName As String, ByVal member As CodeMember2) As DocReference
        Dim typeMember As CodeMember2
        Dim baseTypeName As String
        Dim baseProperty As PropertyDocumenter
        Dim memberReference As DocReference
        Dim reference As DocReference = Nothing
        If member Is Nothing Then
            Try
                Dim loadedType = Repository.MemberResolverInstance.AllTypes(typeName)
                Dim propInfo As PropertyInfo
                propInfo = Repository.MemberResolverInstance.FindProperty(typeName, memberName, ParamTypeNames)
                If propInfo IsNot Nothing Then
                    reference = Repository.MemberResolverInstance.CreatePropertyDescriptor(propInfo)
                End If
                Return reference
            Catch
            End Try
            typeMember = Repository.AllItems(TopicNameResolver.NormalizeElementName(typeName, IsVisualBasic))
            Dim baseTypeNames As New LineList
            If TypeOf typeMember Is InterfaceElement Then
                For Each inheritedType As TypeReference In CType(typeMember, InterfaceElement).GetInherits()
                    baseTypeNames.Add(inheritedType.FullName)
                Next
            Else
                Try
                    baseTypeName = CType(CType(typeMember.MemberElement, EnvDTE.CodeType).Bases.Item(1), EnvDTE.CodeType).FullName
                    baseTypeNames.Add(baseTypeName)
                Catch
                End Try
            End If
            For Each baseName As String In baseTypeNames
                baseProperty = Nothing
                Try
                    baseProperty = CType(Repository._properties(TopicNameResolver.NormalizeElementNameRaw(baseName + "." + memberName, IsVisualBasic) + GetCrefParamList()), PropertyDocumenter)
                Catch
                End Try
                If baseProperty Is Nothing Then
                    reference = ResolveInheritedCref(baseName, memberName, Nothing)
                Else
                    reference = ResolveInheritedCref(Nothing, Nothing, baseProperty)
                End If
                If reference IsNot Nothing Then Exit For
            Next
            Return reference
        Else
            memberReference = New DocReference(member, Me)
            Return memberReference
        End If
    End Function

    ''' <summary>
    ''' Builds the parameter list in documentation ID form: types separated by bare commas, array
    ''' parentheses turned into brackets, and each dimension given a "0:" lower bound. For example,
    ''' "System.Int32(,)" becomes "System.Int32[,]", then "System.Int32[0:,]", then
    ''' "System.Int32[0:,0:]". A one-dimensional "()" has no comma and stays "[]". The result is not
    ''' cached, and it is empty for a property without parameters.
    ''' </summary>
    Protected Friend Overrides Function GetCrefParamList() As String
        Dim parameters As New MemberEntryCollection
        parameters = GetParamCollection()
        If parameters.Count Then
            Dim paramList As String = "("
            Dim addSeparator As Boolean = False
            For Each param As ParamInfo In parameters
                If addSeparator Then paramList += ","
                Dim typeName As String = param.TypeRef.FullNameWithSuffix
                typeName = typeName.Replace("(", "[")
                typeName = typeName.Replace(")", "]")
                ' Visual Basic's Replace with start 1 and count 1 changes only the first comma.
                typeName = Replace(typeName, ",", "0:,", 1, 1)
                typeName = typeName.Replace(",", ",0:")
                paramList += typeName
                addSeparator = True
            Next
            paramList += ")"
            Return paramList
        Else
            Return String.Empty
        End If
    End Function

    Private _paramList As String = Nothing
    ''' <summary>
    ''' Display form of the parameter list, with ", " separators and generic names. Compile appends
    ''' it for overloaded properties. It is cached after the first call, including the empty string
    ''' for no parameters.
    ''' </summary>
    Protected Friend Overrides Function GetParamList() As String
        If _paramList IsNot Nothing Then
            Return _paramList
        End If
        If GetParamCollection.Count Then
            _paramList = "("
            Dim addSeparator As Boolean = False
            For Each param As ParamInfo In GetParamCollection()
                If addSeparator Then _paramList += ", "
                _paramList += param.TypeRef.GenericNameWithSuffix
                addSeparator = True
            Next
            _paramList += ")"
            Return _paramList
        Else
            _paramList = String.Empty
            Return _paramList
        End If
    End Function

    ''' <summary>
    ''' Like GetParamList, but uses full type names and is not cached.
    ''' </summary>
    Protected Friend Overrides Function GetParamListShort() As String
        Dim parameters As New MemberEntryCollection
        parameters = GetParamCollection()
        If parameters.Count Then
            Dim paramList As String = "("
            Dim addSeparator As Boolean = False
            For Each param As ParamInfo In parameters
                If addSeparator Then paramList += ", "
                paramList += param.TypeRef.FullNameWithSuffix
                addSeparator = True
            Next
            paramList += ")"
            Return paramList
        Else
            Return String.Empty
        End If
    End Function

    Private _paramCollection As MemberEntryCollection = Nothing
    ''' <summary>
    ''' Parameters from CodeProperty2, each wrapped as a ParamInfo and cached. ParamTypeNames, the
    ''' parameter-list builders and GetTypesOfReturnAndArgs all read this one collection.
    ''' </summary>
    Protected Friend Overrides Function GetParamCollection() As MemberEntryCollection
        Dim parameters As MemberEntryCollection
        Dim param As ParamInfo
        Dim paramElement As EnvDTE.CodeParameter
        If _paramCollection IsNot Nothing Then
            Return _paramCollection
        End If
        parameters = New MemberEntryCollection
        For Each paramElement In DteProperty2.Parameters
            param = New ParamInfo(paramElement, Me)
            parameters.Add(param)
        Next
        _paramCollection = parameters
        Return parameters
    End Function

    ''' <summary>
    ''' Collects cref references to the parameter types and the property type, keyed by resolved
    ''' name. Parameter types are cut at the first "(", so "System.String()" is looked up as
    ''' "System.String". Types that do not resolve, or that throw, are skipped.
    ''' </summary>
    Protected Friend Overrides Function GetTypesOfReturnAndArgs() As EntryCollection
        Dim types As EntryCollection
        Dim typeName As String
        Dim position As Integer
        Try
            types = New EntryCollection
            For Each param As ParamInfo In GetParamCollection()
                Try
                    typeName = param.TypeRef.FullNameWithSuffix
                    position = InStr(typeName, "(")
                    If position > 0 Then
                        typeName = Left(typeName, position - 1)
                    End If
                    typeName = ResolveFullName(typeName)
                    If typeName IsNot Nothing Then
                        Dim paramReference As New DocReference(Repository)
                        paramReference.CrefName = typeName
                        types.AddWithKey(paramReference, typeName)
                    End If
                Catch
                End Try
            Next
            Try
                typeName = GetTypeName(DteProperty.Type)
                typeName = ResolveFullName(typeName)
                If typeName IsNot Nothing Then
                    Dim returnReference As New DocReference(Repository)
                    returnReference.CrefName = typeName
                    types.AddWithKey(returnReference, typeName)
                End If
            Catch
            End Try
        Catch
        End Try
        Return types
    End Function

    Protected Friend Overrides Function GenerateXmlComment() As LineList
        Try
            Return UserPreferences.PropertyAutoCommentSettings.GetComment(Me)
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Always True for properties in this class.
    ''' </summary>
    Protected Friend Overrides Function IsNested() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Metadata options parsed from the dependency property field, or an empty collection when
    ''' there is no such field.
    ''' </summary>
    Protected Function GetDependencyMetadata() As EntryCollection
        If DependencyProperty IsNot Nothing Then
            Return DependencyProperty.ParseDependencyOptions()
        End If
        Return New EntryCollection
    End Function

    ''' <summary>
    ''' Fills the property template and returns its expanded "vbdoc-property-body" text. Basic
    ''' macros are set first, then the return text from the comment reader, the display names and
    ''' the dependency property values.
    ''' </summary>
    Protected Friend Overrides Function Compile(ByVal template As TemplateExpander) As String
        CompileBasicMacros(template)
        Dim reader As IProjectDocumentation
        Dim returnText As String
        ' MEMBER-RETURN is always set when GetReturns is empty. Otherwise it is set only to a
        ' non-empty text, so an empty text never clears a value already in the template.
        Try
            reader = CreateCommentReader()
            returnText = reader.GetValue
            If reader.GetReturns.Length = 0 Then
                template.SetValue("MEMBER-RETURN", returnText)
            ElseIf returnText.Length Then
                template.SetValue("MEMBER-RETURN", returnText)
            End If
        Catch
        End Try
        Dim identifierFields As EntryCollection
        Dim memberName As String
        ' Only the last segment of the parent's full name is kept. For "MyNs.MyClass", InStrRev
        ' finds the dot at 5 and Mid from 6 yields "MyClass", giving "MyClass.Count". A name
        ' without a dot gives position 0 and is kept whole.
        Dim parentName As String = ParentFullName
        Dim position As Integer = InStrRev(parentName, ".")
        parentName = Mid(parentName, position + 1)
        memberName = parentName + "." + Name
        template.SetValue("MEMBER-NAME-NOPARAMS", memberName)
        ' Overloaded properties get the display parameter list appended after a space, so that
        ' their titles differ.
        If ExistsOverloaded() Then
            memberName += " " + GetParamList()
        End If
        template.SetValue("MEMBER-NAME", memberName)
        ' The identifier field collection is always set, and it is empty when no dependency
        ' property is known. The other dependency values are set only when one is known.
        identifierFields = New EntryCollection
        If DependencyProperty IsNot Nothing Then
            identifierFields.AddWithKey(New DocReference(DependencyProperty, Me), DependencyProperty.FullName)
            If DependencyProperty.IsPropertyCandidate = False Then
                template.SetValue("MEMBER-IS-DEPENDENCY-PROPERTY", String.Empty)
            Else
                template.SetValue("MEMBER-IS-DEPENDENCY-PROPERTY", "yes")
            End If
            If DependencyProperty.HasAccessors Then
                template.SetValue("MEMBER-IS-ATTACHED-PROPERTY", "yes")
            Else
                template.SetValue("MEMBER-IS-ATTACHED-PROPERTY", String.Empty)
            End If
            template.SetObjectValue("MEMBER-DP-METADATA", GetDependencyMetadata())
        End If
        template.SetObjectValue("MEMBER-DP-IDENTIFIER-FIELD", identifierFields)
        Return template.GetValue("vbdoc-property-body", False)
    End Function

End Class
