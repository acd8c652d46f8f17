''' <summary>
''' Represents  VB Sub/Function member.
''' </summary>
''' <remarks>This class is the parent class for constructors, destructors, methods and conversion operators.</remarks>
Friend Class MethodMember2
    Inherits MethodMember

#Region " Fields "

    Private _fullName As String = Nothing

    ''' <summary>
    ''' Every TriState flag in this class starts at TriState.True, which the getters treat as not
    ''' yet evaluated.
    ''' </summary>
    Private _isExtensionMethod As TriState = TriState.True
    Private _uniqueCrefId As String = Nothing

    Private _isOverridable As TriState = TriState.True

    Private _isOverrides As TriState = TriState.True

    Private _isShadows As TriState = TriState.True

    Private _isNotOverridable As TriState = TriState.True
    ''' <summary>
    ''' Cache for DeclarationWithoutParams, whose text IsOverridable, IsOverrides, IsShadows and
    ''' IsNotOverridable all search.
    ''' </summary>
    Private _declarationWithoutParams As String = Nothing
    Private _returnTypeParameter As MethodParameterInfo = Nothing
    Private _typeParams As TypeParamCollection = Nothing
    Private _params As MemberEntryCollection = Nothing
    ''' <summary>
    ''' Cache for GetImplements. It is set on the first call even when it ends up empty, so later
    ''' calls return that same collection.
    ''' </summary>
    Private _implements As EntryCollection = Nothing

#End Region

#Region " VdmCodeFunction properties "

    ''' <inheritdoc />
    Protected Friend Overrides Property DteDocComment() As String
        Get
            ' The getter passes the native comment through TrimDocTags, and the setter passes the
            ' value through WrapInDocTag before storing it.
            Return TrimDocTags(NativeFunction.DocComment)
        End Get
        Set(ByVal value As String)
            NativeFunction.DocComment = WrapInDocTag(value)
        End Set
    End Property

    ''' <inheritdoc />
    Protected Friend Overrides ReadOnly Property FullName() As String
        Get
            Dim p As Integer

            ' When Name carries a qualifier that the code model's full name lacks, the last
            ' segment is replaced. For example, element full name "NS.C.Func" with Name
            ' "ITest2.Func" gives p = 4 and "NS.C.ITest2.Func".
            If _fullName Is Nothing Then
                _fullName = MemberElement.FullName
                p = Name.LastIndexOf("."c)
                If p >= 0 Then
                    If Not _fullName.EndsWith(Name) Then
                        p = _fullName.LastIndexOf("."c)
                        _fullName = _fullName.Substring(0, p) + "." + Name
                    End If
                End If
            End If

            Return _fullName
        End Get
    End Property

    ''' <inheritdoc />
    Friend Overrides ReadOnly Property IsExtensionMethod() As Boolean
        Get
            ' An extension method is detected from its first parameter, which this code addresses
            ' as item 1 of the collection. A method with no parameters is never reported as one.
            If _isExtensionMethod = TriState.True Then
                If GetParamCollection.Count > 0 Then
                    If DirectCast(GetParamCollection()(1), MethodParameterInfo).IsThis Then
                        _isExtensionMethod = TriState.Unknown
                    Else
                        _isExtensionMethod = TriState.False
                    End If
                Else
                    _isExtensionMethod = TriState.False
                End If
            End If

            Return (_isExtensionMethod = TriState.Unknown)
        End Get
    End Property

    ''' <inheritdoc />
    Protected Friend Overrides ReadOnly Property UniqueCrefId() As String
        Get
            Try
                If _uniqueCrefId Is Nothing Then
                    ' Constructors are identified by the parent type plus ".#ctor" and the
                    ' parameter list; other methods use their own full name plus the list. An
                    ' exception leaves the field Nothing, so the next read retries.
                    If FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor Then
                        _uniqueCrefId = CodeTypeRefInfo.ToMetadataName2(ParentFullName, True) + ".#ctor" & GetCrefParamList()
                    Else
                        _uniqueCrefId = CodeTypeRefInfo.ToMetadataName2(FullName, False) & GetCrefParamList()
                    End If
                End If
            Catch
            End Try
            Return _uniqueCrefId
        End Get
    End Property

    ''' <inheritdoc />
    Protected Friend Overrides ReadOnly Property IsOverridable() As Boolean
        Get
            Try
                If _isOverridable = TriState.True Then
                    ' A method that overrides, must be overridden or is NotOverridable is not
                    ' reported as overridable. Otherwise the declaration text is searched for
                    ' "virtual ".
                    If IsOverrides Or IsMustOverride Or IsNotOverridable Then
                        _isOverridable = TriState.False
                    Else
                        Dim i As Integer = DeclarationWithoutParams.IndexOf("virtual ")
                        _isOverridable = (i >= 0)
                    End If
                End If
                Return CBool(_isOverridable)
            Catch
                Return False
            End Try
        End Get
    End Property

    ''' <inheritdoc />
    Protected Friend Overrides ReadOnly Property IsOverrides() As Boolean
        Get
            Try
                If _isOverrides = TriState.True Then
                    ' MustOverride members are excluded before the declaration text is searched
                    ' for "override ", and IsOverridable depends on this result.
                    If IsMustOverride Then
                        _isOverrides = TriState.False
                    Else
                        Dim i As Integer = DeclarationWithoutParams.IndexOf("override ")
                        _isOverrides = (i >= 0)
                    End If
                End If
                Return CBool(_isOverrides)
            Catch
                Return False
            End Try
        End Get
    End Property

    ''' <inheritdoc />
    Protected Friend Overrides ReadOnly Property IsShadows() As Boolean
        Get
            Try
                If _isShadows = TriState.True Then
                    ' Matches "new " anywhere in the declaration text that comes before the
                    ' parameter list.
                    Dim i As Integer = DeclarationWithoutParams.IndexOf("new ")
                    _isShadows = (i >= 0)
                End If
                Return CBool(_isShadows)
            Catch
                Return False
            End Try
        End Get
    End Property

    ''' <inheritdoc />
    Protected Friend Overrides ReadOnly Property IsNotOverridable() As Boolean
        Get
            Try
                If _isNotOverridable = TriState.True Then
                    Dim i As Integer = DeclarationWithoutParams.IndexOf("sealed ")
                    ' A match stores TriState.Unknown; no match stores TriState.False.
                    _isNotOverridable = If((i >= 0), TriState.Unknown, TriState.False)
                End If

                Return CBool(_isNotOverridable)
            Catch
                Return False
            End Try
        End Get
    End Property

    ''' <inheritdoc />
    Protected Friend Overrides ReadOnly Property DeclarationWithoutParams() As String
        Get
            Try
                If _declarationWithoutParams Is Nothing Then
                    Dim p As Integer

                    ' The declaration is normalized once: whitespace is collapsed, leading
                    ' bracketed attribute blocks are removed, and everything from the first "(" is
                    ' dropped. For example, "public virtual void Run(int x)" becomes "public
                    ' virtual void Run".
                    _declarationWithoutParams = GetOneLineDeclaration()

                    ' We do not want redundant spaces in the declaration.
                    _declarationWithoutParams = StringHelper.CollapseWhitespace(_declarationWithoutParams)

                    ' Remove all custom/inherited attributes.
                    Do While _declarationWithoutParams.StartsWith("[")
                        p = StringHelper.IndexOfOutsideQuotes(_declarationWithoutParams, "]", 1)
                        ' The loop ends when no closing bracket is found outside quoted text.
                        If p <= 0 Then Exit Do
                        _declarationWithoutParams = Mid(_declarationWithoutParams, p + 1).TrimStart()
                    Loop

                    ' Remove parameters.
                    p = _declarationWithoutParams.IndexOf("("c)
                    ' Requiring p > 0 keeps the whole text when "(" is absent or is the first
                    ' character.
                    If p > 0 Then
                        _declarationWithoutParams = _declarationWithoutParams.Substring(0, p).Trim()
                    End If
                End If

                Return _declarationWithoutParams
            Catch
                ' On failure the empty string is returned and not cached, so the keyword checks
                ' find nothing and the next call tries again.
                Return String.Empty
            End Try
        End Get
    End Property

    ''' <inheritdoc />
    Protected Friend Overrides ReadOnly Property ReturnTypeParameter() As ParamInfo
        Get
            Try
                If _returnTypeParameter Is Nothing Then
                    ' Built once from NativeFunction.Type; a failure returns Nothing without
                    ' caching.
                    _returnTypeParameter = New MethodParameterInfo(NativeFunction.Type, Me)
                End If

                Return _returnTypeParameter
            Catch
                Return Nothing
            End Try
        End Get
    End Property

#End Region

#Region " Constructors "

    Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As Settings.ProjectProfile)
        MyBase.New(repository, projProfile)
    End Sub

#End Region

#Region " Methods "

    ''' <inheritdoc />
    Protected Friend Overrides Function GetTypeParamCollection() As TypeParamCollection
        Try
            If _typeParams Is Nothing Then
                ' Non-generic methods get an empty collection, and generic ones are parsed by
                ' GenericParameterInfo from the one-line declaration. After a failure an empty
                ' collection is cached.
                If Not IsGeneric Then
                    _typeParams = New TypeParamCollection
                Else
                    _typeParams = GenericParameterInfo.ParseTypeParams(GetOneLineDeclaration(), Me)
                End If
            End If

            Return _typeParams
        Catch
            _typeParams = New TypeParamCollection
            Return _typeParams
        End Try
    End Function

    ''' <inheritdoc />
    Protected Friend Overrides Function GetParamCollection() As MemberEntryCollection
        Dim coll As MemberEntryCollection
        Dim element As EnvDTE.CodeElement
        Dim param As MethodParameterInfo
        Dim codeElements As EnvDTE.CodeElements

        If _params IsNot Nothing Then
            coll = _params
        Else
            coll = New MemberEntryCollection

            ' Each code-model parameter becomes a MethodParameterInfo, which IsExtensionMethod
            ' relies on when it casts the first item.
            codeElements = NativeFunction.Parameters
            For Each element In codeElements
                param = New MethodParameterInfo(DirectCast(element, EnvDTE.CodeParameter), Me)
                coll.Add(param)
            Next

            _params = coll
        End If

        Return coll
    End Function

    Protected Overrides Function GetDefaultAccessibility() As EnvDTE.vsCMAccess
        ' Methods with no written access modifier are treated as Private.
        Return EnvDTE.vsCMAccess.vsCMAccessPrivate
    End Function

    ''' <inheritdoc />
    Protected Friend Overrides Function GetImplements() As EntryCollection
        If _implements IsNot Nothing Then Return _implements

        _implements = New EntryCollection

        Dim resolvedName As String = Nothing
        Dim crefText As String
        Dim memberName As String = Name
        ' pos marks the last dot in Name. For "ITest2.Func" pos is 6, so the interface part is
        ' "ITest2" and the member part is "Func".
        Dim pos As Integer = memberName.LastIndexOf("."c)
        ' The function implements an interface and has "full" name (VB example: 'Function Module12.ITest2.Func' or 'Dim ITest2 : Function Func : Implements ITest2.Func : End Function').
        If pos >= 0 Then
            ' Try to resolve the implemented interface.
            crefText = Repository._fileRegistry(ContainingItem).ResolveTypeName(memberName, Me, resolvedName)
            ' A resolution that lands on this method's own full name is downgraded to "-", which
            ' the code treats as unresolved.
            If (crefText = FullName) Then
                resolvedName = "-"
            End If
            If resolvedName <> "-" Then
                memberName = resolvedName
            Else
                ' Fallback: only the interface part is resolved and the member is looked up on it.
                ' A hit from ResolveCrefTarget is returned at once, labeled with the name as
                ' written.
                Dim locInterfaceName As String = memberName.Substring(0, pos)
                Dim locDeclaredName As String = memberName.Substring(pos + 1)
                locInterfaceName = Repository._fileRegistry(ContainingItem).ResolveTypeName(locInterfaceName, Me, resolvedName)
                If resolvedName <> "-" Then
                    crefText = locInterfaceName + "." + locDeclaredName
                    Dim externalRef As DocReference = ResolveCrefTarget(locInterfaceName, locDeclaredName, Nothing)
                    If (externalRef IsNot Nothing) Then
                        externalRef.Label = memberName
                        _implements.Add(externalRef)
                        Return _implements
                    End If
                End If
            End If

            ' Reached when the whole name resolved or the external lookup found nothing. crefText
            ' holds the first resolution's text, unless the interface-only resolution succeeded,
            ' and is prefixed with CrefPrefix.
            Dim reference As DocReference = New DocReference(Me.Repository)
            reference.Label = memberName
            reference.CrefName = CrefPrefix + crefText
            _implements.Add(reference)

            Return _implements
        End If

        Dim declaredName As String = Me.Name
        Dim codeType As EnvDTE.CodeType = DirectCast(ParentElement, EnvDTE.CodeType)
        Dim implementedInterfaces As EnvDTE.CodeElements
        ' Without a qualified name, the interfaces implemented by the containing class or
        ' structure are checked. Any other parent kind yields an empty, cached collection.
        Select Case codeType.Kind
            Case EnvDTE.vsCMElement.vsCMElementStruct
                implementedInterfaces = DirectCast(codeType, EnvDTE.CodeStruct).ImplementedInterfaces
            Case EnvDTE.vsCMElement.vsCMElementClass
                implementedInterfaces = DirectCast(codeType, EnvDTE.CodeClass).ImplementedInterfaces
            Case Else
                Return _implements
        End Select

        Dim interfaceRef As DocReference

        Dim interfaceName As String
        Dim implementedInterface As EnvDTE.CodeElement
        For Each implementedInterface In implementedInterfaces
            interfaceName = implementedInterface.FullName

            Dim resolvedType As String
            ' Each interface is tried as the declarer of a member with this name. A resolved name
            ' gives an in-project reference; otherwise ResolveCrefTarget is asked for an external
            ' one, and interfaces that give neither are skipped.
            crefText = Repository._fileRegistry(ContainingItem).ResolveTypeName(interfaceName + "." + Name, Me, resolvedType)

            If resolvedType <> "-" Then
                Dim declaredRef As DocReference = New DocReference(Me.Repository)
                declaredRef.Label = implementedInterface.Name + "." + Name
                declaredRef.CrefName = CrefPrefix + crefText
                _implements.Add(declaredRef)
            Else
                interfaceRef = ResolveCrefTarget(interfaceName, declaredName, Nothing)
                If interfaceRef IsNot Nothing Then
                    interfaceRef.Label = implementedInterface.FullName + "." + Name
                    _implements.Add(interfaceRef)
                End If
            End If
        Next

        Return _implements
    End Function

#End Region

End Class
