' Wraps an EnvDTE code property so the documentation generator can read its names, cref
' identifier, modifiers, parameters, types and implemented interfaces. Most values are computed on
' first read and cached in the private fields at the end of the class. String and object caches
' use Nothing as "not computed", and the TriState flags use TriState.True for that purpose.
' Several values build on one another: FullName uses Name, Name uses IndexerName, UniqueCrefId
' uses FullName plus GetCrefParamList, and the modifier flags all search DeclarationWithoutParams.
' Parameter data is read from the getter, or from the setter when there is no getter.
#Region " Imports "

Imports System.Collections.Generic
Imports Zalnolor.VSdocman.Settings

Imports VB = Microsoft.VisualBasic
Imports EnvDTE

#End Region

''' <summary>
''' Describes a member Property.
''' </summary>
''' <remarks>
''' <para>Inherits other common properties from base class.</para>
''' </remarks>
Friend Class PropertyMember
    Inherits PropertyDocumenter

#Region " Properties "

    ''' <summary>
    ''' XML documentation comment in VS DTE format without "///" marks (with <summary> tags etc.).
    ''' Internaly used DTE format specialy for VB.
    ''' </summary>
    Protected Friend Overrides Property DteDocComment() As String
        Get
            ' Not cached, so each read and write goes straight to the DTE property and reflects
            ' the current source comment.
            Return TrimDocTags(DteProperty.DocComment)
        End Get
        Set(ByVal Value As String)
            DteProperty.DocComment = WrapInDocTag(Value)
        End Set
    End Property

    ''' <summary>
    ''' Gets string identifier used in cref links.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property UniqueCrefId() As String
        Get
            ' A failure leaves _uniqueCrefId as Nothing, so the next read tries again and may
            ' return Nothing meanwhile.
            Try
                If _uniqueCrefId Is Nothing Then
                    Dim id As String = CodeTypeRefInfo.ToMetadataName2(Me.FullName, False)
                    ' A property with no parameters adds an empty string, so its id is just the
                    ' metadata name; an indexer taking a String and an Int32 gets
                    ' "(System.String,System.Int32)" appended.
                    _uniqueCrefId = id & Me.GetCrefParamList()
                End If

            Catch
            End Try

            Return _uniqueCrefId
        End Get
    End Property

    ''' <summary>
    ''' Name of the property which is captured as the name of an indexer.
    ''' </summary>
    Friend ReadOnly Property IndexerName() As String
        Get
            Dim att As AttributeInfo

            Try
                ' The cache starts as String.Empty, so a missing attribute or a failed lookup is
                ' remembered and never looked up again.
                If _indexer Is Nothing Then
                    _indexer = String.Empty
                    att = Me.FindAttribute("System.Runtime.CompilerServices.IndexerNameAttribute")
                    If Not att Is Nothing Then
                        Dim attributeValue As String = att.Value
                        ' The Integer length is converted to Boolean, so only a zero length takes
                        ' the Else branch.
                        If attributeValue.Length Then
                            ' Drops the first and last characters, which are the quotes of the
                            ' attribute argument: a 7-character value "\"Items\"" becomes "Items".
                            attributeValue = attributeValue.Substring(1, attributeValue.Length - 2)
                            _indexer = attributeValue
                        Else
                            _indexer = String.Empty
                        End If
                    End If
                End If

                Return _indexer

            Catch
                _indexer = String.Empty
                Return String.Empty
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Property name. Full for VB (with type param).
    ''' </summary>
    ''' <remarks>
    ''' <note type="note">
    ''' <para>When the property is the VB 'default Public Property Item', the name is converted to 'Item'.</para>
    ''' </note>
    ''' </remarks>
    Protected Friend Overrides ReadOnly Property Name() As String
        Get
            If _name Is Nothing Then
                _name = Me.MemberElement.Name
                ' For a generic property, the type parameter list is taken from the last '<' in
                ' FullName onward and appended to the short element name.
                If Me.IsGeneric Then
                    Dim i As Integer = Me.FullName.LastIndexOf("<"c)
                    If i >= 0 Then
                        _name &= Me.FullName.Substring(i)
                    End If
                End If

                ' A default property is reported by DTE as "this"; it is renamed to the
                ' IndexerNameAttribute value if there is one, otherwise to "Item".
                If _name.Equals("this") Then
                    If Me.IndexerName.Length Then
                        _name = Me.IndexerName
                    Else
                        _name = "Item"
                    End If
                End If
            End If

            Return _name
        End Get
    End Property

    ''' <summary>
    ''' Property name. Full for C# (with type param), short for VB (without type param).
    ''' Also see <see cref="Name"/>.
    ''' </summary>
    ''' <remarks>
    ''' <note type="note">
    ''' <para>When the property is the VB 'default Public Property Item', the name is converted to 'Item'.</para>
    ''' </note>
    ''' </remarks>
    Protected Friend Overrides ReadOnly Property PureName() As String
        Get
            If _pureName Is Nothing Then
                _pureName = Me.Name

                Dim typeParam As String = String.Empty
                ' Splits at the first '<', so "Foo<T>" is checked as "Foo" and "<T>" is reattached
                ' afterwards; the "this" rename therefore still works for a generic name.
                Dim i As Integer = _pureName.IndexOf("<"c)
                If i >= 0 Then
                    typeParam = _pureName.Substring(i)
                    _pureName = _pureName.Substring(0, i)
                End If

                If _pureName.Equals("this") Then
                    If Me.IndexerName.Length Then
                        _pureName = Me.IndexerName
                    Else
                        _pureName = "Item"
                    End If
                End If

                _pureName &= typeParam
            End If

            Return _pureName
        End Get
    End Property

    ''' <summary>
    ''' Full name.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property FullName() As String
        Get
            If _fullName Is Nothing Then
                _fullName = Me.MemberElement.FullName

                Try
                    ' Only the default-property case is rewritten; other full names are returned
                    ' as DTE gives them.
                    If _fullName.EndsWith(".this") Then
                        ' Odstran z fullName v pripade defaultni VB property 'this' vse az po posledni tecku.
                        _fullName = _fullName.Substring(0, _fullName.Length - 4)
                        ' Example: "NS.C.this" loses its last four characters and becomes "NS.C.",
                        ' then Name (for example "Item") is appended, giving "NS.C.Item".
                        _fullName &= Me.Name
                    End If

                Catch
                End Try
            End If

            Return _fullName
        End Get
    End Property

    ''' <summary>
    ''' Return type of the property.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property ReturnTypeParameter() As ParamInfo
        Get
            Try
                If _returnTypeParameter Is Nothing Then
                    ' The property's type is wrapped as a parameter-style object so return types
                    ' are handled like parameter types.
                    _returnTypeParameter = New MethodParameterInfo(Me.DteProperty.Type, Me)
                End If

                Return _returnTypeParameter

            Catch
                ' The result is not cached here, so a later read retries the DTE lookup.
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Is overridable?
    ''' </summary>
    Protected Friend Overrides ReadOnly Property IsOverridable() As Boolean
        Get
            Try
                ' The value is re-evaluated whenever the field still holds TriState.True, its
                ' initial "not yet known" value.
                If _isOverridable = TriState.True Then
                    ' Overriding, abstract and sealed members are reported as not overridable
                    ' before the declaration text is checked.
                    If Me.IsOverrides Or Me.IsMustOverride Or Me.IsNotOverridable Then
                        _isOverridable = TriState.False
                    Else
                        ' This is a case-sensitive substring search on the whitespace-collapsed
                        ' declaration, and the trailing space keeps it to the keyword itself; the
                        ' Boolean result is converted to TriState through CInt, where True becomes
                        ' -1 and False becomes 0.
                        _isOverridable = CType(CInt(Me.DeclarationWithoutParams.IndexOf("virtual ") >= 0), TriState)
                    End If
                End If

                Return _isOverridable
            Catch
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Is overrides (overridden)?
    ''' </summary>
    Protected Friend Overrides ReadOnly Property IsOverrides() As Boolean
        Get
            Try
                If _isOverrides = TriState.True Then
                    ' A MustOverride member is never reported as an override, even if its
                    ' declaration text contains "override ".
                    If Not Me.IsMustOverride Then
                        _isOverrides = CType(CInt(Me.DeclarationWithoutParams.IndexOf("override ") >= 0), TriState)
                    Else
                        _isOverrides = TriState.False
                    End If
                End If

                Return _isOverrides
            Catch
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Is shadows?
    ''' </summary>
    Protected Friend Overrides ReadOnly Property IsShadows() As Boolean
        Get
            Try
                If _isShadows = TriState.True Then
                    ' "new " with its trailing space is matched anywhere in the declaration,
                    ' including inside the remaining return-type text.
                    _isShadows = CType(CInt(Me.DeclarationWithoutParams.IndexOf("new ") >= 0), TriState)
                End If

                Return _isShadows
            Catch
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Is not overridable?
    ''' </summary>
    Protected Friend Overrides ReadOnly Property IsNotOverridable() As Boolean
        Get
            Try
                If _isNotOverridable = TriState.True Then
                    If Me.DeclarationWithoutParams.IndexOf("sealed ") >= 0 Then
                        _isNotOverridable = TriState.Unknown
                    Else
                        _isNotOverridable = TriState.False
                    End If
                End If

                Return _isNotOverridable
            Catch
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Complete property declaration without type parameters and params.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property DeclarationWithoutParams() As String
        Get
            Try
                If _declarationWithoutParams Is Nothing Then
                    ' The result feeds every modifier flag above, so it is computed once and
                    ' cached; a failure returns an empty string without caching it.
                    _declarationWithoutParams = Me.GetOneLineDeclaration

                    ' Odstran formatovaci mezery a tabulatory na zacatku.
                    _declarationWithoutParams = StringHelper.CollapseWhitespace(_declarationWithoutParams)

                    ' Leading attribute blocks are removed one at a time, so stacked blocks such
                    ' as "[A] [B] public int P" are all stripped.
                    Do While _declarationWithoutParams.StartsWith("[")
                        ' Odstran atributy.
                        Dim closeIndex As Integer = StringHelper.IndexOfOutsideQuotes(_declarationWithoutParams, "]", 1)
                        ' If no closing bracket is found, the loop stops and the attribute stays
                        ' in place, which keeps the loop from running forever.
                        If closeIndex <= 0 Then Exit Do

                        _declarationWithoutParams = Mid(_declarationWithoutParams, closeIndex + 1).TrimStart
                    Loop

                    ' Cut at first '(' in order to remove the parameter list.
                    Dim idx As Integer = _declarationWithoutParams.IndexOf("("c)
                    ' Only a '(' after position 0 cuts the text; a declaration such as "public
                    ' virtual string Text" has no '(' and is kept whole.
                    If idx > 0 Then
                        _declarationWithoutParams = _declarationWithoutParams.Substring(0, idx).Trim
                    End If
                End If

                Return _declarationWithoutParams

            Catch
                Return String.Empty
            End Try
        End Get
    End Property

#End Region 'Properties

#Region " General "

    Friend Sub New(ByVal repo As CommentRepository, ByVal projProfile As ProjectProfile)
        MyBase.New(repo, projProfile)
    End Sub

#End Region 'General

#Region " Methods "

    Protected Friend Overrides Function GetImplements() As EntryCollection
        Dim resolvedImplName As String
        Dim resolvedName As String

        ' The collection is built once; later calls return the same instance, even if it is empty.
        If _implements IsNot Nothing Then Return _implements

        _implements = New EntryCollection

        Dim implColl As EnvDTE.CodeElements
        Dim cref As String
        Dim strImplFullName As String
        Dim memberName As String
        Dim propName As String = Me.Name
        Dim dotIdx As Integer = propName.LastIndexOf("."c)

        ' A name without a dot is not an explicit interface implementation, so each interface
        ' implemented by the containing class or struct is tried instead.
        If dotIdx < 0 Then
            memberName = Me.Name
            Dim codeParent As EnvDTE.CodeType = CType(Me.ParentElement, EnvDTE.CodeType)

            Select Case codeParent.Kind
                Case vsCMElement.vsCMElementStruct
                    implColl = (CType(codeParent, EnvDTE.CodeStruct)).ImplementedInterfaces
                Case vsCMElement.vsCMElementClass
                    implColl = (CType(codeParent, EnvDTE.CodeClass)).ImplementedInterfaces
                Case Else
                    ' Containers other than classes and structs, for example interfaces, get an
                    ' empty collection.
                    Return _implements
            End Select

            For Each impl As CodeElement In implColl
                strImplFullName = impl.FullName
                ' ResolveTypeName returns the cref and sets its last argument to "-" when the name
                ' cannot be resolved.
                cref = Me.Repository._fileRegistry(Me.ContainingItem).ResolveTypeName(strImplFullName & "." & Me.Name, Me, resolvedImplName)
                If resolvedImplName = "-" Then
                    ' if element can't be resolved, try resolving the Interface fullname
                    Dim d As DocReference = Me.ResolveInheritedCref(strImplFullName, memberName, Nothing)
                    If Not d Is Nothing Then
                        d.Label = impl.FullName & "." & Me.Name
                        _implements.Add(d)
                    End If
                Else
                    Dim c As New DocReference(Me.Repository)
                    ' The label uses the interface's short name, while the fallback branch above
                    ' uses its full name.
                    c.Label = impl.Name & "." & Me.Name
                    c.CrefName = Me.CrefPrefix & cref
                    _implements.Add(c)
                End If
            Next

            Return _implements
        End If

        ' This point is reached only for dotted names such as "IList.Item", which are treated as
        ' explicit interface implementations.
        cref = Me.Repository._fileRegistry(Me.ContainingItem).ResolveTypeName(propName, Me, resolvedName)
        ' If resolution only finds this property again, it counts as unresolved so that the
        ' interface part is resolved separately.
        If cref = Me.FullName Then
            resolvedName = "-"
        End If

        If resolvedName = "-" Then
            ' Example: "IList.Item" splits at the last dot into interface "IList" and member
            ' "Item".
            strImplFullName = propName.Substring(0, dotIdx)
            memberName = propName.Substring(dotIdx + 1)
            strImplFullName = Me.Repository._fileRegistry(Me.ContainingItem).ResolveTypeName(strImplFullName, Me, resolvedName)
            If resolvedName <> "-" Then
                cref = strImplFullName & "." & memberName
                Dim inherited As DocReference = Me.ResolveInheritedCref(strImplFullName, memberName, Nothing)
                If inherited IsNot Nothing Then
                    inherited.Label = propName
                    _implements.Add(inherited)
                    ' A successful inherited lookup returns early; otherwise the code falls
                    ' through and adds a plain reference built from the resolved interface name
                    ' and the member.
                    Return _implements
                End If
            ElseIf cref = Me.FullName Then
                ' The name could not be resolved in any form, so the raw dotted name itself
                ' becomes the cref.
                cref = propName
            End If
        Else
            ' On a direct resolution, the resolved name replaces the dotted name as the link
            ' label.
            propName = resolvedName
        End If

        Dim r As New DocReference(Me.Repository)
        r.Label = propName
        r.CrefName = Me.CrefPrefix & cref
        _implements.Add(r)
        Return _implements
    End Function

    Protected Friend Overrides Function GetTypeParamCollection() As TypeParamCollection
        Try
            If _typeParamCollection Is Nothing Then
                ' A non-generic property gets an empty collection rather than Nothing, so callers
                ' can iterate without a null check.
                If Not Me.IsGeneric Then
                    _typeParamCollection = New TypeParamCollection
                Else
                    _typeParamCollection = GenericParameterInfo.ParseTypeParams(Me.GetOneLineDeclaration, Me)
                End If
            End If

            Return _typeParamCollection

        Catch
            ' A parse failure caches an empty collection, so parsing is not attempted again.
            _typeParamCollection = New TypeParamCollection
            Return _typeParamCollection
        End Try
    End Function

    Protected Friend Overrides Function GetCrefParamList() As String
        ' Vrati seznam parametru property jen pro vytvoreni cref linku.
        Dim isParam As Boolean = False
        Dim oCodeFunc As EnvDTE.CodeFunction

        Try
            oCodeFunc = Me.DteProperty.Getter

        Catch
            ' Reading Getter can throw on a write-only property; the setter is then used, because
            ' its parameters carry the index list.
            oCodeFunc = Nothing
        End Try

        If oCodeFunc Is Nothing Then
            oCodeFunc = Me.DteProperty.Setter
        End If

        Dim params As New List(Of CodeElement)

        Dim ce As CodeElement
        For Each ce In oCodeFunc.Parameters
            params.Add(ce)
        Next

        Dim paramList As String
        ' With no parameters the result is empty and has no parentheses, so non-indexed properties
        ' match their plain cref id.
        If params.Count = 0 Then
            paramList = String.Empty
        Else
            paramList = "("
            For Each ce In params
                Dim param As CodeParameter = CType(ce, CodeParameter)
                ' Parameters are joined by commas without spaces, as cref ids need;
                ' GetParamListShort below uses ", " for display.
                If isParam Then paramList &= ","
                paramList &= Me.GetTypeRefFullName(param.Type, Me)   ' vraci napr. System.String[]

                ' Pokud je pole vicerozmerne, pouziva VB COM nepochopitelne syntaxi, napr. String(,).
                ' To pokud mozno co nejlogictejsi zmenit na String[,].
                paramList &= CodeMember2.GetParamTypeText(param, "[", "]")

                isParam = True
            Next

            paramList &= ")"
        End If

        Return paramList
    End Function

    Protected Friend Overrides Function GetParamListShort() As String
        Dim isParam As Boolean = False
        Dim oCodeFunc As EnvDTE.CodeFunction

        Try
            oCodeFunc = Me.DteProperty.Getter

        Catch
            oCodeFunc = Nothing
        End Try

        If oCodeFunc Is Nothing Then
            oCodeFunc = Me.DteProperty.Setter
        End If

        Dim params As New List(Of CodeElement)

        Dim ce As CodeElement
        For Each ce In oCodeFunc.Parameters
            params.Add(ce)
        Next

        Dim paramList As String
        If params.Count Then
            paramList = "("
            For Each ce In params
                Dim param As CodeParameter = CType(ce, CodeParameter)
                If isParam Then paramList &= ", "
                ' Element type names are used here for a readable signature, unlike the full
                ' metadata names used in GetCrefParamList.
                Dim paramType As String = Me.GetElementTypeName(param.Type)
                paramList &= paramType

                ' Pokud je pole vicerozmerne, pouziva VB COM nepochopitelne syntaxi, napr. String(,).
                ' To pokud mozno co nejlogictejsi zmenit na String(,).
                paramList &= CodeMember2.GetParamTypeText(param, "(", ")")
                isParam = True
            Next
            paramList &= ")"
        Else
            paramList = String.Empty
        End If

        Return paramList
    End Function

    Protected Friend Overrides Function GetParamCollection() As MemberEntryCollection
        Dim paramColl As MemberEntryCollection

        ' Parameters are wrapped once and cached, so GetTypesOfReturnAndArgs and other callers
        ' share the same MethodParameterInfo objects.
        If Me._paramCollection IsNot Nothing Then
            paramColl = Me._paramCollection
        Else
            paramColl = New MemberEntryCollection

            Dim oCodeFunc As EnvDTE.CodeFunction
            Try
                oCodeFunc = Me.DteProperty.Getter
            Catch
                oCodeFunc = Nothing
            End Try

            If oCodeFunc Is Nothing Then
                oCodeFunc = Me.DteProperty.Setter
            End If

            For Each ce As CodeElement In oCodeFunc.Parameters
                Dim param As MethodParameterInfo = New MethodParameterInfo(CType(ce, CodeParameter), Me)
                paramColl.Add(param)
            Next

            Me._paramCollection = paramColl
        End If

        Return paramColl
    End Function

    ''' <summary>
    ''' Gets the collection of pure data types of the <see cref="ReturnTypeParameter"/> and all parameters
    ''' of the method or property.
    ''' </summary>
    Protected Friend Overrides Function GetTypesOfReturnAndArgs() As EntryCollection
        ' Each parameter and the property type are resolved in their own Try blocks, so one
        ' failure skips only that entry and the rest are still collected.
        Dim types As EntryCollection = Nothing

        Try
            types = New EntryCollection
            Dim pure As String

            For Each p As ParamInfo In Me.GetParamCollection()
                ' Pridej data.type parametru do typu (vyradi pritom tuple typy x(int f1, int f2)).
                Try
                    pure = p.TypeRef.FullNameWithSuffix
                    Dim i As Integer = InStr(pure, "(")
                    ' InStr is 1-based, so for "Foo(int f1, int f2)" i is 4 and Left keeps the
                    ' three characters "Foo".
                    If i > 0 Then pure = Left(pure, i - 1)

                    pure = Me.ResolveFullName(pure)
                    ' Types that ResolveFullName cannot resolve return Nothing and are left out.
                    If pure IsNot Nothing Then
                        Dim cref As New DocReference(Me.Repository)
                        cref.CrefName = pure

                        ' Entries are keyed by the resolved full name.
                        types.AddWithKey(cref, pure)
                    End If
                Catch
                End Try
            Next

            Try
                ' Pridej typ getteru/setteru.
                pure = Me.GetTypeName(Me.DteProperty.Type)
                pure = Me.ResolveFullName(pure)
                If pure IsNot Nothing Then
                    Dim cref As New DocReference(Me.Repository)
                    cref.CrefName = pure

                    types.AddWithKey(cref, pure)
                End If
            Catch
            End Try

        Catch
        End Try

        Return types
    End Function

    Protected Overrides Function GetDefaultAccessibility() As EnvDTE.vsCMAccess
        ' Property defaultne dedi Private accessibility.
        Return vsCMAccess.vsCMAccessPrivate
    End Function

#End Region 'Methods

#Region " Private vars "

    ''' <summary>
    ''' Each cache below starts empty (Nothing) and is filled by the matching property or method on
    ''' first use.
    ''' </summary>
    Private _uniqueCrefId As String = Nothing
    Private _indexer As String = Nothing
    Private _name As String = Nothing
    Private _pureName As String = Nothing
    Private _fullName As String = Nothing
    Private _returnTypeParameter As ParamInfo = Nothing
    Private _isOverridable As TriState = TriState.True ' Vychozi nastaveni nejake vlastnosti je TriState.True kvuli nastaveni neurceneho stavu.
    ''' <summary>
    ''' Uses the same TriState.True "not yet known" convention as _isOverridable.
    ''' </summary>
    Private _isOverrides As TriState = TriState.True
    Private _isShadows As TriState = TriState.True
    Private _isNotOverridable As TriState = TriState.True
    Private _declarationWithoutParams As String = Nothing
    ''' <summary>
    ''' Holds the result of GetImplements.
    ''' </summary>
    Private _implements As EntryCollection = Nothing
    Private _typeParamCollection As TypeParamCollection = Nothing
    Private _paramCollection As MemberEntryCollection = Nothing

#End Region 'Private vars

End Class
