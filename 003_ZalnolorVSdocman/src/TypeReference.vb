Imports EnvDTE
Imports EnvDTE80
Imports System.Text

''' <summary>
''' Names a type as written in code in several forms: FullName (element type, generic arity as a
''' backtick count), GenericFullName with angle brackets, ShortName, DisplayName, and ArraySuffix.
''' It is built either from a code model reference or from doc-comment text.
''' </summary>
Friend Class TypeReference

    '**********************************************************************
    '                       TypeRef
    '**********************************************************************

    Protected _repository As CommentRepository

    ''' <summary>
    ''' Does type reference contain any bounds? (like fce(Of bounds))
    ''' </summary>
    Protected _isGeneric As Boolean = False

    ''' <summary>
    ''' Starts as an empty list, so TypeArguments is never Nothing even for non-generic types.
    ''' </summary>
    Protected _typeArguments As New TypeArgumentList

    Public ReadOnly Property IsGeneric() As Boolean
        Get
            Return _isGeneric
        End Get
    End Property

    Public ReadOnly Property TypeArguments() As TypeArgumentList
        Get
            Return _typeArguments
        End Get
    End Property

    Protected _fullName As String = String.Empty
    ''' <summary>
    ''' Gets type full name.
    ''' </summary>
    ''' <value>The full name without bounds.</value>
    ''' <remarks>
    ''' Does not include bounds.
    ''' </remarks>
    Public ReadOnly Property FullName() As String
        Get
            Return _fullName
        End Get
    End Property

    Protected _genericFullName As String = String.Empty

    ''' <summary>
    ''' Gets the full name as it appears in code (with real type parameter names).
    ''' </summary>
    ''' <value>as it appears in code (with real type parameter names)</value>
    Public ReadOnly Property GenericFullName() As String
        Get
            Return _genericFullName
        End Get
    End Property

    Protected _shortName As String = String.Empty
    ''' <summary>
    ''' Gets the short type name.
    ''' </summary>
    ''' <value>Short type name</value>
    ''' <remarks>Should be used only to put "human readable" type name to doc.
    ''' It is not e.g. for generic types unique (parameter count or names are not considered when setting) and probably cannot be used with doc_link.
    ''' </remarks>
    Public ReadOnly Property ShortName() As String
        Get
            Return _shortName
        End Get
    End Property

    Protected _displayName As String = Nothing
    ''' <summary>
    ''' Gets the name and parameters used in code (with real type or parameter names).
    ''' </summary>
    ''' <value>The type names with bounds.</value>
    ''' <remarks>
    '''   <example>
    ''' If the code contains reference to generic type like<code>       List(Of CodeClass)</code>
    ''' then its value is<code>List&lt;CodeClass&gt;</code>.
    ''' </example>
    ''' </remarks>
    Public ReadOnly Property DisplayName() As String
        Get
            ' Built once and cached. Later reads return the cached text.
            If _displayName Is Nothing Then
                If IsGeneric Then
                    Dim sb As New System.Text.StringBuilder(ShortName)
                    sb.Append("<"c)
                    Dim first As Boolean = True
                    ' Each argument is rendered by its own DisplayName, so nested arguments nest
                    ' too, e.g. "Dictionary<String, List<Int32>>".
                    For Each arg In TypeArguments
                        If Not first Then
                            sb.Append(", ")
                        End If
                        first = False
                        sb.Append(arg.DisplayName)
                    Next
                    sb.Append(">"c)
                    _displayName = sb.ToString
                Else
                    _displayName = ShortName
                End If
            End If
            Return _displayName
        End Get
    End Property

    ''' <summary>
    ''' Information if the type is reference.
    ''' </summary>
    ''' <value>The initial value means that this information is not known.</value>
    Protected _referenceKind As TriState = TriState.[True]

    ''' <summary>
    ''' Gets information if the type is reference.
    ''' </summary>
    ''' <value>The initial value means that this information is not known.</value>
    Friend ReadOnly Property ReferenceKind() As TriState
        Get
            Return _referenceKind
        End Get
    End Property


    Protected _arraySuffix As String = String.Empty
    ''' <summary>
    ''' If the reference is to a method or other item with parameters, 
    ''' this property contains the parameter type list including parentheses,
    ''' e.g. <c>"(Boolean, String)"</c>.
    ''' </summary>
    ''' <value>The list of parameters.</value>
    Friend ReadOnly Property ArraySuffix() As String
        Get
            Return _arraySuffix
        End Get
    End Property

    Private _fullNameWithSuffix As String = Nothing
    ''' <summary>
    ''' Gets the element link as it appears in code (with real type parameter names).
    ''' </summary>
    ''' <value>as it appears in code (with real type parameter names)</value>
    Public ReadOnly Property FullNameWithSuffix() As String
        Get
            ' Cached on first read, e.g. "System.Int32" plus suffix "(,)" gives "System.Int32(,)".
            If _fullNameWithSuffix Is Nothing Then
                _fullNameWithSuffix = FullName + ArraySuffix
            End If
            Return _fullNameWithSuffix
        End Get
    End Property

    Private _genericNameWithSuffix As String = Nothing
    ''' <summary>
    ''' Gets the language independent link as it appears in code (with real type parameter name).
    ''' </summary>
    ''' <value>as it appears in code (with real type parameter name)</value>
    Public ReadOnly Property GenericNameWithSuffix() As String
        Get
            If _genericNameWithSuffix Is Nothing Then
                ' E.g. "System.Collections.Generic.List<T>" plus "()" gives
                ' "System.Collections.Generic.List<T>()".
                _genericNameWithSuffix = GenericFullName + ArraySuffix
            End If
            Return _genericNameWithSuffix
        End Get
    End Property


    '''<summary>Parameterless constructor. NOT INITIALIZED EXCEPT OF FOR PSEUDO-CLASS (e.g. Object).</summary>
    Protected Sub New()
    End Sub

    Public Sub New(ByVal typ As EnvDTE.CodeTypeRef, ByVal cm As CodeMember2, ByVal repository As CommentRepository)
        Try
            _repository = repository
            _fullName = typ.AsFullName
            _shortName = typ.AsString
            Try
                Dim elementType As EnvDTE.CodeTypeRef = typ
                Try
                    ' Walks arrays of arrays down to the innermost element type. If ElementType
                    ' throws, the catch stops the walk at the last type reached.
                    Do While elementType.ElementType IsNot Nothing
                        elementType = elementType.ElementType
                    Loop
                Catch
                End Try
                _fullName = elementType.AsFullName
                If elementType.CodeType IsNot Nothing Then
                    ' The cast throws for a reference that is not a CodeTypeRef2. The catch below
                    ' then keeps the names assigned so far.
                    If CType(elementType, CodeTypeRef2).IsGeneric Then
                        ' E.g. "System.Collections.Generic.List(Of T)" gives "List".
                        _shortName = GetShortTypeNameWithoutTypeParams(elementType.AsFullName)
                    Else
                        _shortName = elementType.CodeType.Name
                    End If
                Else
                    _shortName = elementType.AsString
                End If
                ' Must run before FullName is cut at "(" below, otherwise the type arguments would
                ' be lost from this form.
                _genericFullName = _fullName
                _genericFullName = _genericFullName.Replace("(Of ", "<")
                _genericFullName = _genericFullName.Replace(")"c, ">"c)
                _isGeneric = CType(elementType, CodeTypeRef2).IsGeneric
                If IsGeneric Then
                    ' Arguments are parsed from the element's full name text. Each one becomes a
                    ' TypeReference through the string constructor.
                    _typeArguments = GetTypeArguments(elementType.AsFullName, cm)
                    ' E.g. "System.Collections.Generic.Dictionary(Of System.String, System.Int32)"
                    ' becomes "System.Collections.Generic.Dictionary`2".
                    _fullName = FullName.Substring(0, FullName.IndexOf("("c))
                    _fullName = _fullName & "`" & TypeArguments.Count.ToString
                End If
            Catch
            End Try
        Catch
        End Try
        ' Taken from the outer reference rather than the element type, so an array keeps its rank
        ' suffix while the names describe the element.
        _arraySuffix = BuildArraySuffix(typ, "(", ")")
        ' For generic types FullName already carries the backtick arity at this point.
        _referenceKind = GetTypeKind(typ, FullName)
    End Sub

    ''' <summary>
    ''' Partially initializes instance. It is assumed that typeName doesn't contain array specification "()". 
    ''' Type parameters taken from cmem or estimated.
    ''' </summary>
    ''' <param name="partialTypeName">Contains type name in doc syntax - TypeName or TypeName(Of TypeParamList). Can contain partial or full names of types. Can be not qualified with namespace name. Can contain short names of nested types.</param>
    ''' <param name="cm">Specifies member in which is <c>partialTypeName</c> text located.</param>
    Public Sub New(ByVal partialTypeName As String, ByVal cm As CodeMember2, ByVal repository As CommentRepository)
        Dim pos As Integer
        Dim originalName As String
        Dim typeName, paramList As String
        Dim kind As TriState
        Try
            _repository = repository
            ' InStr is 1-based and returns 0 when nothing is found, hence the "pos - 1"
            ' conversions below.
            pos = InStr(partialTypeName, "(")
            _isGeneric = False
            ' Skips every "(" that opens a type argument list. This includes nested ones, e.g.
            ' "Dictionary(Of K, List(Of V))()" stops at the final "()".
            Do While pos > 0
                Try
                    If partialTypeName.Substring(pos - 1).StartsWith("(Of ") Then
                        _isGeneric = True
                        ' Searches on from after "(Of " (0-based index pos + 3). The "+ 1" turns
                        ' the result back into a 1-based position, and a missing "(" yields 0,
                        ' which ends the loop.
                        pos = partialTypeName.IndexOf("("c, pos + 3) + 1
                    Else
                        Exit Do
                    End If
                Catch
                    Exit Do
                End Try
            Loop
            ' Everything from the first non-generic "(" on becomes ArraySuffix, e.g. "()" for an
            ' array or "(Boolean, String)" for a parameter list.
            If pos <= 0 Then
                typeName = partialTypeName
                paramList = String.Empty
            Else
                typeName = Left(partialTypeName, pos - 1)
                paramList = Mid(partialTypeName, pos)
            End If
            _arraySuffix = paramList
            originalName = typeName
            ' Falls back to the text as written when coercion returns Nothing. The reference kind
            ' comes from the coercion.
            typeName = CoerceToTypeFullName(typeName, cm, kind)
            _referenceKind = kind
            If typeName IsNot Nothing Then
                _fullName = typeName
            Else
                _fullName = originalName
            End If
            ' ShortName and TypeArguments come from the written text, not the coerced name.
            _shortName = GetShortTypeNameWithoutTypeParams(originalName)
            _genericFullName = _fullName
            _genericFullName = _genericFullName.Replace("(Of ", "<")
            _genericFullName = _genericFullName.Replace(")"c, ">"c)
            If IsGeneric Then
                _typeArguments = GetTypeArguments(originalName, cm)
                _fullName = FullName.Substring(0, FullName.IndexOf("("c))
                _fullName = _fullName & "`" & TypeArguments.Count.ToString
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Parses typeNames from a comma-separated list.
    ''' </summary>
    ''' <param name="text">Comma separated list of types or other items.</param>
    ''' <returns>The trimmed items of the list.</returns>
    Friend Shared Function SplitTypeList(ByVal text As String) As String()
        Dim items As New LineList
        Dim pos As Integer = 0
        Dim result As String()
        Dim endPos As Integer
        ' Items are separated by ", " as recognised by FindTypeArgumentEnd. A comma directly after
        ' an item is skipped and surrounding spaces are trimmed.
        Do While pos < text.Length
            endPos = FindTypeArgumentEnd(text, pos)
            Dim item As String = text.Substring(pos, endPos - pos + 1)
            items.Add(item.Trim)
            pos = endPos + 1
            If pos < text.Length AndAlso text.Chars(pos) = ","c Then
                pos += 1
            End If
        Loop
        ' Empty text gives ReDim to -1, i.e. a zero-length array. The list is read with indices 1
        ' to Count.
        ReDim result(items.Count - 1)
        For i As Integer = 1 To items.Count
            result(i - 1) = items(i)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Optionally reads the type arguments and constructs TypeArgumentList collection.
    ''' </summary>
    ''' <param name="typeName">The type name.</param>
    ''' <param name="cm">This code member.</param>
    ''' <returns>Subitems, if exists. Zero size collection if nothing to add.</returns>
    Protected Overridable Function GetTypeArguments(ByVal typeName As String, ByVal cm As CodeMember2) As TypeArgumentList
        Dim args As New TypeArgumentList
        Dim pos As Integer = typeName.IndexOf("(Of ")
        If pos >= 0 Then
            ' Starts just after "(Of ". The loop stops before the final character, which is the
            ' closing ")".
            Dim start As Integer = pos + 4
            Do While start < typeName.Length - 1
                pos = FindTypeArgumentEnd(typeName, start)
                ' E.g. "A(Of X, B(Of Y))" yields "X" and "B(Of Y)". The nested argument is parsed
                ' again by the new TypeReference.
                Dim arg As String = typeName.Substring(start, pos - start + 1)
                Dim argRef As New TypeReference(arg.Trim, cm, _repository)
                args.Add(argRef)
                start = pos + 1
                If start < typeName.Length Then
                    If typeName.Chars(start) = ","c Then
                        start += 1
                    End If
                End If
            Loop
        End If
        Return args
    End Function

    ''' <summary>
    ''' Finds the end of the current parameter considering all nesting levels of parameters.
    ''' E.g. for string type "a(Of T11(Of T2, T3), T22(Of t5))", the function returns last "a"
    ''' for startIndex pointing to "T". 
    ''' For string: a.b-c the function returns "b" for startIndex pointing to "." in a.b-c.
    ''' </summary>
    ''' <param name="text">String to search in.</param>
    ''' <param name="startIndex">Search start position.</param>
    ''' <returns>End position of the current param.</returns>
    Friend Shared Function FindTypeArgumentEnd(ByVal text As String, ByVal startIndex As Integer) As Integer
        ' Only ", " (comma followed by a space) counts as a separator. The nearest separator or
        ' ")" ends the argument unless a "(" comes first.
        Dim endPos As Integer = text.IndexOf(", ", startIndex)
        Dim openPos As Integer = text.IndexOf("("c, startIndex)
        Dim closePos As Integer = text.IndexOf(")"c, startIndex)
        If endPos >= 0 AndAlso closePos >= 0 Then
            endPos = Math.Min(endPos, closePos)
        Else
            endPos = Math.Max(endPos, closePos)
        End If
        Dim result As Integer
        ' And binds tighter than Or: a "(" before the end, or a "(" with no end found at all,
        ' means the argument has its own parenthesised part.
        If openPos > -1 And endPos > -1 And openPos < endPos Or openPos > -1 And endPos = -1 Then
            endPos = FindClosingParenthesis(text, openPos + 1)
            ' A dot after the closing parenthesis continues the same argument, e.g. "Outer(Of
            ' T).Inner".
            If endPos >= text.Length - 1 OrElse text.Chars(endPos + 1) <> "."c Then
                result = endPos
            Else
                result = FindTypeArgumentEnd(text, endPos + 1)
            End If
        Else
            If endPos > -1 Then
                result = endPos - 1
            ElseIf text.Chars(text.Length - 1) = ")"c Then
                result = text.Length - 2
            Else
                result = text.Length - 1
            End If
        End If
        ' The result is never before startIndex, including when no matching parenthesis is found.
        If result < startIndex Then
            result = startIndex
        End If
        Return result
    End Function

    ''' <summary>
    ''' Finds the corresponding closing parenthese.
    ''' </summary>
    ''' <param name="text">String to search in.</param>
    ''' <param name="startIndex">Position after the opening parenthese.</param>
    ''' <returns>Position of the closing parenthese if exists. -1 otherwise.</returns>
    Private Shared Function FindClosingParenthesis(ByVal text As String, ByVal startIndex As Integer) As Integer
        ' Depth starts at 1 because startIndex is just after the opening parenthesis. startIndex
        ' must lie within text, since a character is read before any check.
        Dim depth As Integer = 1
        Dim pos As Integer = startIndex
        Dim result As Integer
        Do
            ' Reset each pass, so after the loop it holds a position only if the last character
            ' read was ")".
            result = -1
            Select Case text.Chars(pos)
                Case "("c
                    depth += 1
                Case ")"c
                    result = pos
                    depth -= 1
            End Select
            pos += 1
        Loop While depth > 0 And pos < text.Length
        If depth > 0 Then
            result = -1
        End If
        Return result
    End Function


    ''' <summary>
    ''' Removes namespaces and parent names from the type name and from each of its type arguments.
    ''' Only namespaces are removed if the parameter has no generic instance part.
    ''' </summary>
    ''' <param name="typeName">Type name possibly including namespaces and type arguments.</param>
    ''' <returns>The shortened type name.</returns>
    ''' <remarks>
    ''' E.g. "A.B.C(Of X.Y, Z)" is converted to "C(Of Y, Z)" 
    ''' </remarks>
    Friend Shared Function GetShortNameWithArgs(ByVal typeName As String) As String
        Dim sb As New StringBuilder
        Dim pos As Integer = typeName.IndexOf("(Of ")
        If pos <> -1 Then
            Dim first As Boolean
            Dim baseName As String = typeName.Substring(0, pos)
            baseName = GetSimpleName(baseName)
            sb.Append(baseName)
            sb.Append("(Of ")
            ' The closing ")" stays attached to the last argument, e.g. "A.B.C(Of X.Y, Z)" gives
            ' "C(Of Y, Z)".
            Dim argList As String = typeName.Substring(pos + 4, typeName.Length - (pos + 4))
            ' Every comma splits, including commas inside nested argument lists.
            Dim args As String() = argList.Split(","c)
            first = True
            For Each arg As String In args
                If Not first Then
                    sb.Append(", ")
                End If
                first = False
                sb.Append(GetSimpleName(arg.Trim))
            Next
            Return sb.ToString
        End If
        Return GetSimpleName(typeName)
    End Function

    ''' <summary>
    ''' Changes the type full name consisting of typenames separated with "." for the format required by inherits attribute 
    ''' to contain only the first level types.
    ''' </summary>
    ''' <param name="typeName">The type name.</param>
    ''' <returns>Converted type in inherits format.</returns>
    ''' <remarks>
    ''' E.g. "A.B.C(Of X, Y, Z)" is converted to "A.B.C&#96;3" 
    ''' </remarks>
    Friend Shared Function ToBacktickArity(ByVal typeName As String) As String
        Dim pos As Integer = typeName.IndexOf("(Of ")
        If pos >= 0 Then
            Dim closePos As Integer = typeName.LastIndexOf(")"c)
            Dim count As Integer = 1
            ' Assigning i jumps over a whole argument, so commas inside nested arguments are not
            ' counted, e.g. "A(Of B(Of C, D), E)" gives "A`2".
            For i As Integer = pos + 1 To closePos - 1
                If typeName.Chars(i) <> ","c Then
                    i = FindTypeArgumentEnd(typeName, i)
                Else
                    count += 1
                End If
            Next
            ' Removes everything from "(Of " through the last ")".
            typeName = typeName.Remove(pos, closePos - pos + 1).Trim
            typeName = typeName & "`" & count.ToString
        End If
        Return typeName
    End Function

    ''' <summary>
    ''' Changes the type full name consisting of typenames separated with "." for the format required by "see" tags
    ''' so generic instances have the form A.B.C`[parameters count].
    ''' </summary>
    ''' <param name="typeName">The type name.</param>
    ''' <param name="isType">If <c>False</c> and the last generic part is not followed by a dot, the arity is prefixed with a double backtick.</param>
    ''' <returns>Converted type in the format compatible with Microsoft.</returns>
    Friend Shared Function ToMetadataName(ByVal typeName As String, ByVal isType As Boolean) As String
        Dim lastArityPos As Integer
        Dim sb As StringBuilder
        Dim pos As Integer
        Try
            sb = New StringBuilder
            pos = 0
            Dim dotPos As Integer
            ' Each generic part gets its own arity, e.g. "A(Of X).B(Of Y, Z)" gives "A`1.B`2".
            Do While pos < typeName.Length
                Dim partStart As Integer = pos
                pos = typeName.IndexOf("(Of ", pos)
                If pos < 0 Then
                    pos = typeName.Length
                    If partStart = 0 Then
                        ' A name without "(Of " is returned unchanged.
                        Return typeName
                    End If
                    sb.Append(typeName.Substring(partStart))
                Else
                    Dim argEnd As Integer
                    Dim argCount As Integer = 1
                    argEnd = pos + "(Of ".Length
                    ' Counts top-level arguments up to the ")" closing this part.
                    Do While argEnd < typeName.Length
                        argEnd = FindTypeArgumentEnd(typeName, argEnd) + 1
                        If argEnd < typeName.Length Then
                            If typeName.Chars(argEnd) = ")"c Then
                                Exit Do
                            ElseIf typeName.Chars(argEnd) = ","c Then
                                argCount += 1
                                argEnd += 1
                            End If
                        End If
                    Loop
                    sb.Append(typeName.Substring(partStart, pos - partStart))
                    lastArityPos = sb.Length
                    sb.Append("`")
                    sb.Append(argCount.ToString)
                    pos = argEnd + 1
                End If
            Loop
            ' E.g. "N.C.M(Of T)" with isType False gives "N.C.M``1".
            If Not isType Then
                dotPos = sb.ToString.IndexOf("."c, lastArityPos)
                If dotPos < 0 Then
                    sb.Replace("`", "``", lastArityPos, 1)
                End If
            End If
            Return sb.ToString
        Catch
            Return typeName
        End Try
    End Function

    ''' <summary>
    ''' Changes the type full name so generic arguments are enclosed in braces, e.g. A.B{X} instead of A.B(Of X).
    ''' Names without arguments are replaced with the member's mapped type names where a mapping exists.
    ''' </summary>
    ''' <returns>Converted type name.</returns>
    Friend Shared Function ToBraceNotation(ByVal typeName As String, ByVal member As CodeMember2) As String
        Dim sb As New StringBuilder
        ' E.g. "A.B(Of X, C(Of Y))" gives "A.B{X,C{Y}}", with each argument converted recursively.
        typeName = typeName.Trim
        Dim pos As Integer = typeName.IndexOf("(Of ")
        Dim start As Integer
        Dim arg As String
        If pos >= 0 Then
            sb.Append(typeName.Substring(0, pos))
            sb.Append("{")
            start = pos + "(Of ".Length
            ' Stops before the final ")" of this list.
            Do While start < typeName.Length - 1
                pos = FindTypeArgumentEnd(typeName, start)
                arg = typeName.Substring(start, pos - start + 1)
                arg = ToBraceNotation(arg, member)
                sb.Append(arg)
                start = pos + 1
                If start < typeName.Length Then
                    If typeName.Chars(start) = ","c Then
                        start += 1
                        ' Arguments are joined with "," and no space.
                        sb.Append(",")
                    End If
                End If
            Loop
            sb.Append("}")
            Return sb.ToString
        End If
        Dim mapped As String = Nothing
        ' The map is consulted only for names without "(Of ", e.g. single type argument names.
        If Not member.TypeNameMap.TryGetValue(typeName, mapped) Then
            Return typeName
        End If
        Return mapped
    End Function

    ''' <summary>
    ''' Converts an ID with generic arguments in braces to the form with the arguments count after a backtick.
    ''' </summary>
    ''' <param name="id">The ID, e.g. "T:A.B{X,Y}".</param>
    ''' <returns>The converted ID, e.g. "T:A.B`2".</returns>
    Friend Shared Function ToDocumentationId(ByVal id As String) As String
        Dim argCount As Integer
        ' True means no kind prefix, "M:" or "P:" gives False, and any other prefix gives Unknown.
        ' A "(" after the first character also forces False.
        Dim kind As TriState = TriState.[True]
        If id.Length > 1 Then
            If id.Chars(1) = ":"c Then
                Select Case id.Chars(0)
                    Case "M"c, "P"c
                        kind = TriState.[False]
                    Case Else
                        kind = TriState.Unknown
                End Select
            End If
        End If
        Dim sb As StringBuilder
        Dim arityPos As Integer
        Dim pos As Integer = id.IndexOf("(")
        Dim dotPos, depth As Integer
        Dim ch As Char
        Dim namePart As String
        If pos <= 0 Then
            namePart = id
        Else
            kind = TriState.[False]
            namePart = id.Substring(0, pos)
        End If
        pos = namePart.IndexOf("{")
        If pos < 0 Then
            Return id
        End If
        sb = New StringBuilder
        ' Depth -1 means outside braces and 0 means inside the top-level braces. Commas in nested
        ' braces are not counted.
        depth = -1
        arityPos = -1
        dotPos = -1
        For pos = 0 To namePart.Length - 1
            ch = namePart.Chars(pos)
            Select Case ch
                Case "{"c
                    depth += 1
                    If depth = 0 Then
                        argCount = 1
                    End If
                Case "}"c
                    If depth = 0 Then
                        arityPos = sb.Length
                        sb.Append("`"c)
                        sb.Append(argCount.ToString)
                    End If
                    depth -= 1
                Case ","c
                    If depth = 0 Then
                        argCount += 1
                    End If
                Case Else
                    ' Only characters outside braces are copied. The arguments themselves are
                    ' replaced by the count.
                    If depth = -1 Then
                        If ch = "."c Then
                            dotPos = sb.Length
                        End If
                        sb.Append(ch)
                    End If
            End Select
        Next
        ' A member whose last arity follows its last dot gets a double backtick, e.g.
        ' "M:N.C{T}.M{U,V}" gives "M:N.C`1.M``2".
        If kind = TriState.[False] AndAlso arityPos > dotPos Then
            sb.Insert(arityPos, "`"c)
        End If
        Return sb.ToString & id.Substring(namePart.Length)
    End Function

    ''' <summary>
    ''' Gets the type full name of the element type if the codeTypeRef references an array.
    ''' </summary>
    ''' <param name="codeTypeRef">The type reference.</param>
    ''' <returns>The full name without array brackets.</returns>
    Friend Shared Function GetElementFullName(ByVal codeTypeRef As EnvDTE.CodeTypeRef) As String
        If codeTypeRef.TypeKind = vsCMTypeRef.vsCMTypeRefArray Then
            Dim elementType As EnvDTE.CodeTypeRef = codeTypeRef
            Try
                ' Walks arrays of arrays. If ElementType throws, the type reached so far is used.
                Do While elementType.TypeKind = vsCMTypeRef.vsCMTypeRefArray
                    elementType = elementType.ElementType
                Loop
            Catch
            End Try
            Return elementType.AsFullName
        End If
        Return codeTypeRef.AsFullName
    End Function

    ''' <summary>
    ''' Gets the element type full name with generic arguments in braces.
    ''' </summary>
    ''' <param name="codeTypeRef">The type reference.</param>
    ''' <param name="member">The member whose type name map is used.</param>
    Friend Shared Function GetBraceFullName(ByVal codeTypeRef As EnvDTE.CodeTypeRef, ByVal member As CodeMember2) As String
        Return ToBraceNotation(GetElementFullName(codeTypeRef), member)
    End Function

    ''' <summary>
    ''' Removes namespaces and left part of parent names from Type name.
    ''' </summary>
    ''' <param name="typeName">Type name possibly including namespaces and classes where type is nested.</param>
    ''' <returns>Input string without namespaces and parent names.</returns>
    Protected Shared Function GetSimpleName(ByVal typeName As String) As String
        Dim pos As Integer = typeName.LastIndexOf("."c)
        If pos < 0 Then
            Return typeName
        End If
        Return typeName.Substring(pos + 1)
    End Function


    ''' <summary>
    ''' Removes generic parameter names and shortens name to the last dot.
    ''' </summary>
    Protected Overridable Function GetShortTypeNameWithoutTypeParams(ByVal typeName As String) As String
        Dim pos As Integer = typeName.IndexOf("("c)
        If pos >= 0 Then
            typeName = typeName.Substring(0, pos)
        End If
        pos = typeName.LastIndexOf("."c)
        If pos < 0 Then
            Return typeName
        End If
        Return typeName.Substring(pos + 1)
    End Function

    ''' <summary>
    ''' Gets, if the type is reference.
    ''' </summary>
    Protected Function GetTypeKind(ByVal codeTypeRef As EnvDTE.CodeTypeRef, ByVal typeFullName As String) As TriState
        ' Result codes here: Unknown marks a reference type, False a value type, and True means
        ' the kind could not be determined.
        Select Case codeTypeRef.TypeKind
            Case vsCMTypeRef.vsCMTypeRefCodeType
                If TypeOf codeTypeRef.CodeType Is EnvDTE.CodeClass Then
                    Return TriState.Unknown
                ElseIf TypeOf codeTypeRef.CodeType Is EnvDTE.CodeInterface Then
                    Return TriState.Unknown
                ElseIf TypeOf codeTypeRef.CodeType Is EnvDTE.CodeDelegate Then
                    Return TriState.Unknown
                ElseIf TypeOf codeTypeRef.CodeType Is EnvDTE.CodeStruct Then
                    Return TriState.[False]
                ElseIf TypeOf codeTypeRef.CodeType Is EnvDTE.CodeEnum Then
                    Return TriState.[False]
                Else
                    Dim resolvedType As System.Type
                    Dim result As TriState
                    Try
                        ' If the lookup throws, the result is True (not determined).
                        resolvedType = _repository.MemberResolverInstance.AllTypes(typeFullName)
                        If Not resolvedType.IsValueType Then
                            result = TriState.Unknown
                        Else
                            result = TriState.[False]
                        End If
                    Catch
                        result = TriState.[True]
                    End Try
                    Return result
                End If
            Case vsCMTypeRef.vsCMTypeRefArray
                ' An array reports the kind of its element type.
                Return GetTypeKind(codeTypeRef.ElementType, typeFullName)
            Case vsCMTypeRef.vsCMTypeRefOther, vsCMTypeRef.vsCMTypeRefString, vsCMTypeRef.vsCMTypeRefObject, vsCMTypeRef.vsCMTypeRefVariant
                Return TriState.Unknown
            Case Else
                Return TriState.[False]
        End Select
    End Function

    ''' <summary>
    ''' Gets parameter list (e.g. "[0:,0:]" for indexer, "(String, System.Int32)" for a method) from code.
    ''' </summary>
    ''' <param name="codeTypeRef">Ref element</param>
    ''' <param name="openBracket">The opening bracket.</param>
    ''' <param name="closeBracket">The closing bracket.</param>
    ''' <returns>The array suffix, or an empty string if the type is not an array.</returns>
    Friend Shared Function BuildArraySuffix(ByVal codeTypeRef As EnvDTE.CodeTypeRef, Optional ByVal openBracket As String = "(", Optional ByVal closeBracket As String = ")") As String
        Dim sb As New StringBuilder("")
        Try
            If codeTypeRef.TypeKind = vsCMTypeRef.vsCMTypeRefArray Then
                ' If Rank cannot be read, the element type is used for the bracket count instead.
                Try
                    Dim rank As Integer = codeTypeRef.Rank
                Catch
                    codeTypeRef = codeTypeRef.ElementType
                End Try
                sb.Append(openBracket)
                ' Rank 2 gives "(,)" with round brackets and "[0:,0:]" with square brackets. Rank
                ' 1 gives "()" or "[]".
                If codeTypeRef.Rank > 1 AndAlso openBracket.Equals("[") Then
                    sb.Append("0:")
                End If
                For i As Integer = 2 To codeTypeRef.Rank
                    If Not openBracket.Equals("[") Then
                        sb.Append(",")
                    Else
                        sb.Append(",0:")
                    End If
                Next
                sb.Append(closeBracket)
                ' Arrays of arrays append the element's suffix, e.g. "()(,)".
                sb.Append(BuildArraySuffix(codeTypeRef.ElementType, openBracket, closeBracket))
            End If
        Catch
        End Try
        ' If an error occurs, whatever was built before it is returned.
        Return sb.ToString
    End Function


    ''' <summary>
    ''' Tries to convert short name to full name, e.g. to coerce "IntegerCollection" to "System.Collections.IntegerCollection".
    ''' </summary>
    Protected Overridable Function CoerceToTypeFullName(ByVal link As String, ByVal cmem As CodeMember2, ByRef isReferenceType As TriState) As String
        Dim matchInfo As String = Nothing
        Dim resolvedName As String
        Dim resolvedType As System.Type
        Try
            ' Value type unless a branch below says otherwise. Project members other than classes
            ' and interfaces keep this value.
            isReferenceType = TriState.[False]
            ' String.Equals is ordinal and case-sensitive, so "integer" does not match here.
            If link.Equals("Object") Then
                isReferenceType = TriState.Unknown
                Return "System.Object"
            ElseIf link.Equals("Byte") Then
                Return "System.Byte"
            ElseIf link.Equals("Short") Then
                Return "System.Int16"
            ElseIf link.Equals("Integer") Then
                Return "System.Int32"
            ElseIf link.Equals("Long") Then
                Return "System.Int64"
            ElseIf link.Equals("Single") Then
                Return "System.Single"
            ElseIf link.Equals("Double") Then
                Return "System.Double"
            ElseIf link.Equals("Boolean") Then
                Return "System.Boolean"
            ElseIf link.Equals("Char") Then
                Return "System.Char"
            ElseIf link.Equals("Decimal") Then
                Return "System.Decimal"
            ElseIf link.Equals("String") Then
                isReferenceType = TriState.Unknown
                Return "System.String"
            Else
                ' The project element cache is filled on first use and reused by later calls on
                ' the same repository.
                If cmem.Repository._cachedRepository Is Nothing Then
                    cmem.Repository._cachedRepository = cmem.Repository.CollectProjectElements(cmem.DteApp)
                End If
                Dim member As CodeMember2 = CodeMember2.FindMemberByName(link, cmem.Repository._cachedRepository)
                If member Is Nothing Then
                    ' Names not found among project members are resolved against the imports of
                    ' the containing file. Their kind then comes from the loaded types.
                    resolvedName = _repository._fileRegistry(cmem.ContainingItem).ResolveFieldTypeName(link, cmem, matchInfo)
                    Try
                        resolvedType = _repository.MemberResolverInstance.AllTypes(resolvedName)
                        If Not resolvedType.IsValueType Then
                            isReferenceType = TriState.Unknown
                        Else
                            isReferenceType = TriState.[False]
                        End If
                    Catch
                        isReferenceType = TriState.[True]
                    End Try
                    Return resolvedName
                End If
                If TypeOf member Is ClassElement Or TypeOf member Is InterfaceElement Then
                    isReferenceType = TriState.Unknown
                End If
                Return member.FullName
            End If
        Catch
            Return link
        End Try
    End Function

    ''' <summary>
    ''' Gets, if the reference in class diagram is interface or class.
    ''' </summary>
    Protected Friend Overridable Function IsInterface(ByVal cmem As CodeMember2) As TriState
        ' Unknown means interface, False means not an interface, and True means it could not be
        ' determined.
        Dim result As TriState
        Try
            If cmem.Repository._cachedRepository Is Nothing Then
                cmem.Repository._cachedRepository = cmem.Repository.CollectProjectElements(cmem.DteApp)
            End If
            ' For generic types FullName carries the backtick arity, e.g. "List`1".
            Dim member As CodeMember2 = CodeMember2.FindMemberByName(FullName, cmem.Repository._cachedRepository)
            If member IsNot Nothing Then
                If TypeOf member Is InterfaceElement Then
                    result = TriState.Unknown
                Else
                    result = TriState.[False]
                End If
            Else
                Try
                    Dim resolvedType As System.Type = _repository.MemberResolverInstance.AllTypes(FullName)
                    If Not resolvedType.IsInterface Then
                        result = TriState.[False]
                    Else
                        result = TriState.Unknown
                    End If
                Catch
                    result = TriState.[True]
                End Try
            End If
        Catch
            result = TriState.[True]
        End Try
        Return result
    End Function
End Class
