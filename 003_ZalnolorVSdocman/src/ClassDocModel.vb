''' <summary>
''' Models a C# class for documentation. Each value is read from the code model or the declaration
''' text once and then cached. TriState.Unknown marks a flag that has not been read yet.
''' </summary>
Friend Class ClassDocModel
    Inherits ClassElement

    ''' <summary>
    ''' Filled on first read of ImplementedInterfaces; a failed read caches an empty list, so the
    ''' code model is never asked again.
    ''' </summary>
    Private m_implementedInterfaces As TypeArgumentList
    ''' <summary>
    ''' Holds CInt of a Boolean, which is -1 for True and 0 for False, and converts back to Boolean
    ''' on return; the cache check depends on TriState.Unknown differing from both values.
    ''' </summary>
    Private m_notInheritable As TriState = TriState.Unknown
    Private m_baseType As CodeTypeRefInfo = Nothing
    Private m_baseName As String = Nothing
    Private m_static As TriState = TriState.Unknown
    Private m_baseTypeMembers As CodeMemberCollection = Nothing
    Private m_superClassCrefId As String = Nothing
    Private m_typeParams As TypeParamCollection = Nothing
    ''' <summary>
    ''' Cached declaration text that IsNotInheritable and GetTypeParamCollection both search; a
    ''' failed read is not cached, so the next call tries again.
    ''' </summary>
    Private m_declaration As String = Nothing

    Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As VSdocman.Settings.ProjectProfile)
        MyBase.New(repository, projProfile)
    End Sub

    ''' <summary>
    ''' Caches the type parameters on first call: a non-generic class gets an empty collection, and
    ''' a generic one is parsed from its one-line declaration. Any exception caches an empty
    ''' collection, so parsing is not retried.
    ''' </summary>
    Protected Friend Overrides Function GetTypeParamCollection() As TypeParamCollection
        Try
            ' 19-10-2006: Implement direct parsing of the class declaration string
            If m_typeParams Is Nothing Then
                If Me.IsGeneric = False Then
                    m_typeParams = New TypeParamCollection
                Else
                    m_typeParams = GenericParameterInfo.ParseTypeParams(Me.GetOneLineDeclaration(), Me)
                End If
            End If
            Return m_typeParams
        Catch

            m_typeParams = New TypeParamCollection
            Return m_typeParams
        End Try

    End Function

    Protected Overrides Function GetDefaultAccessibility() As EnvDTE.vsCMAccess

        ' A nested class without a modifier defaults to private; a top-level one defaults to
        ' project (internal) access.
        If IsNested() Then
            Return EnvDTE.vsCMAccess.vsCMAccessPrivate
        End If

        Return EnvDTE.vsCMAccess.vsCMAccessProject
    End Function

#Region "Properties"

    ''' <summary>
    ''' Callers see only the comment's inner text: doc tags are trimmed on read and added back on
    ''' write.
    ''' </summary>
    Protected Friend Overrides Property DteDocComment() As String
        Get
            Return TrimDocTags(CodeClass.DocComment)
        End Get
        Set(ByVal value As String)
            CodeClass.DocComment = WrapInDocTag(value)
        End Set
    End Property

    Protected Friend Overrides ReadOnly Property ImplementedInterfaces() As TypeArgumentList
        Get
            Try
                If m_implementedInterfaces Is Nothing Then
                    Dim intList As TypeArgumentList = New TypeArgumentList

                    Dim code As EnvDTE.CodeElement
                    ' Each implemented interface is stored by its full name only and resolved
                    ' later through the repository.
                    For Each code In CodeClass.ImplementedInterfaces
                        Dim intf As New CodeTypeRefInfo(code.FullName, Me, Me.Repository)
                        intList.Add(intf)
                    Next

                    m_implementedInterfaces = intList
                End If

                Return m_implementedInterfaces
            Catch
                m_implementedInterfaces = New TypeArgumentList
                Return m_implementedInterfaces
            End Try
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property IsNotInheritable() As Boolean
        Get
            Try
                If m_notInheritable = TriState.Unknown Then
                    ' Sealed is found by a plain text search of the declaration. If the read
                    ' throws, False is returned without caching, so the next call reads again.
                    m_notInheritable = CInt((GetOneLineDeclaration.IndexOf("sealed ") >= 0))
                End If
                Return m_notInheritable
            Catch
                Return False
            End Try
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property BaseType() As TypeReference
        Get
            If m_baseType Is Nothing Then
                ' Built lazily from BaseFullName, so a class whose base cannot be read gets a
                ' System.Object reference.
                m_baseType = New CodeTypeRefInfo(BaseFullName, Me, Me.Repository)
            End If
            Return m_baseType
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property BaseFullName() As String
        Get
            Try
                If (m_baseName Is Nothing) Then
                    ' If BaseClass or its FullName throws, System.Object is cached instead and is
                    ' not read again.
                    m_baseName = BaseClass.FullName
                End If
            Catch
                m_baseName = "System.Object"
            End Try

            Return m_baseName
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property IsShared() As Boolean
        Get
            Try
                If m_static = TriState.Unknown Then
                    ' Read from the code model, unlike sealed, which is taken from the declaration
                    ' text.
                    m_static = CInt(CodeClass2.IsShared)
                End If
                Return m_static
            Catch
                Return False
            End Try
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property BaseTypeCodeMembers() As CodeMemberCollection
        Get
            Dim members As CodeMemberCollection = Nothing
            Try
                If m_baseTypeMembers Is Nothing Then
                    members = New CodeMemberCollection
                    ' The lookup is keyed by the base type's metadata name. A base type missing
                    ' from the repository makes this throw, so Nothing is returned. Nothing is
                    ' cached in that case, so every later call repeats the lookup.
                    members.Add(Repository._modules(CodeTypeRefInfo.ToMetadataName2(BaseFullName, True)))
                    m_baseTypeMembers = members
                    Return members
                End If
                members = m_baseTypeMembers
            Catch
                ' Not internal type
            End Try
            Return members
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property SuperClassCrefId() As String
        Get
            Try
                If m_superClassCrefId Is Nothing Then
                    m_superClassCrefId = CodeTypeRefInfo.ToMetadataName2(BaseFullName, True)
                End If
            Catch
                ' A failure caches an empty string, and later calls return it without retrying.
                m_superClassCrefId = String.Empty
            End Try
            Return m_superClassCrefId
        End Get
    End Property

    ' 25-05-2008: Gets one line declaration from declaration start point
    Protected Friend Overrides Function GetOneLineDeclaration() As String
        Try
            If Me.m_declaration Is Nothing Then
                Dim s As EnvDTE.EditPoint = Me.StartPoint
                ' Reads the declaration statement starting at the class's start point. Later
                ' parsing depends on the generic list and the where clauses being on this one
                ' line.
                Dim t As String = CodeMember2.ReadStatementText(s, Me)
                m_declaration = t
            End If
            Return m_declaration
        Catch
            Return String.Empty
        End Try
    End Function

#End Region

End Class

Friend Class GenericParameterInfo
    Inherits MethodParameterInfo
    Implements ITypeParameter

#Region "Private variables"

    ' Constraints list
    Private _constraints As String

    ' Types list
    Private _constraintTypes As MemberEntryCollection

#End Region

#Region "Properties"

    Protected Friend Overrides ReadOnly Property Name() As String Implements ITypeParameter.Name
        Get
            Return _name
        End Get
    End Property

    Friend ReadOnly Property ConstraintText() As String
        Get
            Return _constraints
        End Get
    End Property

    Friend ReadOnly Property ConstraintTypes() As MemberEntryCollection Implements ITypeParameter.Constraints
        Get
            Return _constraintTypes
        End Get
    End Property

#End Region

#Region "Constructors"

    Private Sub New()
        MyBase.New()
    End Sub

#End Region

#Region "Parsing support"

    ' Creates new type param object
    Friend Shared Function ParseTypeParams(ByVal code As String, _
        ByVal cm As CodeMember2) As TypeParamCollection

        Dim tp As TypeParamCollection = Nothing
        Try
            ' 14-12-2006: Ensure spaces after ":"
            code = code.Replace(":", " : ")

            ' 08-11-2006
            code = StringHelper.CollapseWhitespace(code)
            tp = New TypeParamCollection
            Dim oneTypeParam As GenericParameterInfo

            ' 09-02-2011: Added while loop to skip useless attribute definitions (e.g. <[MyAttr("WhizBang", Size:=100, Frob:=True)]> T)
            While code.StartsWith("[")
                ' Skips a leading attribute block such as "[A(...)]". Because a close bracket
                ' inside quotes is ignored, text in attribute arguments cannot end the skip early.
                Dim p As Integer = StringHelper.IndexOfOutsideQuotes(code, "]", 1)
                If p <= 0 Then Exit While
                code = Mid(code, p + 1).TrimStart()
            End While

            ' 26-12-2006: Parse parameter list
            ' Dictionary<TKey, TValue> where TKey : struct, IConvertible where TValue : List<string>
            Dim pn As Integer = InStr(1, code, "<")
            ' InStr is 1-based and returns 0 when nothing is found. With no "<" the class has no
            ' type list, and an empty collection is returned.
            If pn <> 0 Then pn += 1 Else Return tp
            Dim pe As Integer = MethodParameterInfo.FindMatchingBracket(code, "<"c, ">"c)
            ' The result is treated as the 1-based position of the matching ">". For "class A<T,
            ' U> where ..." the "<" is at 8, so pn=9, and ">" is at 13, so pe=12. Left gives
            ' "class A<T, U", and Mid from 9 gives "T, U".
            If pe <> 0 Then pe -= 1 Else Return tp

            Dim tpstr As String = Left(code, pe)  ' TKey, TValue where TKey : struct, IConvertible where TValue : List<string>
            tpstr = Mid(tpstr, pn).Trim  ' first, remove characters up to the parameter list (e.g. "Dictionary<")

            For Each tpname As String In tpstr.Split(New Char() {","c})
                oneTypeParam = New GenericParameterInfo()
                ' The whole normalized declaration is passed so each parameter can find its own
                ' where clause.
                oneTypeParam.Parse(tpname.Trim(), code, cm)
                tp.Add(oneTypeParam)
            Next

        Catch
        End Try

        Return tp
    End Function

    Private Overloads Sub Parse(ByVal name As String, ByVal fullDecl As String, _
        ByVal cm As CodeMember2)

        ' 26-12-2006: Parse also constraints
        Dim t As Integer = StringHelper.IndexOfOutsideQuotes(fullDecl, " where " & name & " : ", 1)
        If t = 0 Then
            _constraints = String.Empty
        Else
            ' The pattern is name.Length + 10 characters long (7 for " where " and 3 for " : "),
            ' so t becomes the 1-based start of the constraints. For "class A<T> where T : struct"
            ' the match is at 11, so t=22, the "s" of struct.
            t += name.Length + 10
            Dim p As Integer = StringHelper.IndexOfOutsideQuotes(fullDecl, " where ", t)
            If p = 0 Then
                p = fullDecl.Length
            End If
            ' Here p is the 1-based end, either the next " where " or the string length. In the
            ' example p=27 and t=22, so Substring(21, 6) gives "struct". Trim removes the space
            ' kept before a following where.
            _constraints = fullDecl.Substring(t - 1, (p - t) + 1)
            _constraints = _constraints.Trim()
        End If

        _constraintTypes = ParseTypes(Me.ConstraintText, cm)
        _name = name
    End Sub

    ' Parses the constraint list into parameter entries
    Private Function ParseTypes(ByVal constraints As String, _
        ByVal cm As CodeMember2) As MemberEntryCollection

        ' Each constraint becomes a parameter entry so it can be resolved as a type.
        Dim types As New MemberEntryCollection
        If constraints.Trim().Length > 0 Then
            Dim pos As Integer = 0
            While pos < constraints.Length
                Dim decl As String
                Dim param As ParamInfo
                ' The end is used as an inclusive 0-based index, so generic arguments such as
                ' List<string> stay in one piece.
                Dim endPos As Integer = CodeTypeRefInfo.FindTypeArgumentEnd2(constraints, pos)
                Dim constraint As String = constraints.Substring(pos, endPos - pos + 1)
                constraint = constraint.Trim()
                If constraint.Length <> 0 Then
                    Select Case constraint
                        Case "class"
                            ' The keyword constraints are given System.Object as a type and the
                            ' keyword as a name, so that the parameter parser keeps the keyword.
                            decl = "System.Object Class"
                        Case "struct"
                            decl = "System.Object Structure"
                        Case "new()"
                            decl = "System.Object New"
                        Case Else
                            ' A dummy name " x" is appended so the parameter parser reads the
                            ' constraint as a type followed by a name.
                            decl = constraint & " x"
                    End Select
                    param = New MethodParameterInfo(decl, cm)
                    types.Add(param)
                    pos = endPos + 1
                    If pos < constraints.Length Then
                        ' Steps over the comma between constraints; the leading space left behind
                        ' is removed by Trim.
                        If constraints(pos) = ","c Then
                            pos += 1
                        End If
                    End If
                Else
                    ' An empty segment still advances one character, so the loop always ends.
                    pos += 1
                End If
            End While
        End If
        Return types
    End Function

#End Region

End Class
