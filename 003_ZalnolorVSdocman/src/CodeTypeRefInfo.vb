Imports System.Text
Imports EnvDTE
Imports EnvDTE80

''' <summary>
''' Type reference resolved from a VS CodeModel type or from a partial type name.
''' </summary>
Friend Class CodeTypeRefInfo
    Inherits TypeReference

#Region " Public interface "

    ''' <summary>
    ''' Creates the type reference from the VS CodeModel type.
    ''' </summary>
    ''' <param name="typ">Type obtained from VS CodeModel.</param>
    ''' <param name="cm">Code element where the type is used.</param>
    ''' <param name="repository">Code repository.</param>
    Public Sub New(ByVal typ As CodeTypeRef, ByVal cm As CodeMember2, ByVal repository As CommentRepository)
        Try
            _repository = repository
            Dim pos As Integer
            ' For arrays the names come from the innermost element type; the loop stops when
            ' ElementType throws, keeping the last type reached.
            If typ.TypeKind = vsCMTypeRef.vsCMTypeRefArray Then
                Dim elemType As CodeTypeRef = typ
                Try
                    Do While elemType.TypeKind = vsCMTypeRef.vsCMTypeRefArray
                        elemType = elemType.ElementType
                    Loop
                Catch ex As Exception
                End Try
                _fullName = elemType.AsFullName
                _shortName = elemType.AsString
            Else
                _fullName = typ.AsFullName
                _shortName = typ.AsString
                ' Only the text after the first space of AsString is kept as the short name.
                pos = _shortName.IndexOf(" "c)
                If pos >= 0 Then
                    _shortName = _shortName.Substring(pos + 1)
                End If
            End If

            ' An empty AsFullName falls back to the short name, with "void" mapped to
            ' System.Void.
            If FullName.Length = 0 Then
                If ShortName.Equals("void") Then
                    _fullName = "System.Void"
                Else
                    _fullName = ShortName
                End If
            End If

            ' This second pass walks ElementType to the innermost type and overwrites the
            ' names from the first pass; if it throws, the names from the first pass remain.
            Try
                Dim baseType As CodeTypeRef = typ
                Try
                    Do While baseType.ElementType IsNot Nothing
                        baseType = baseType.ElementType
                    Loop
                Catch ex As Exception
                End Try

                If baseType.TypeKind = vsCMTypeRef.vsCMTypeRefVoid Then
                    _fullName = "System.Void"
                    _shortName = "void"
                Else
                    _fullName = baseType.AsFullName
                    If baseType.CodeType Is Nothing Then
                        _shortName = baseType.AsString
                    ElseIf CType(baseType, CodeTypeRef2).IsGeneric Then
                        _shortName = GetShortTypeNameWithoutTypeParams(baseType.AsFullName)
                    Else
                        _shortName = baseType.CodeType.Name
                    End If
                    ' _genericFullName is taken before the name is cut at '<', so it keeps the
                    ' angle-bracket form while FullName gets the arity.
                    ' "System.Collections.Generic.Dictionary<string, int>" becomes
                    ' "System.Collections.Generic.Dictionary`2".
                    _genericFullName = _fullName
                    _isGeneric = CType(baseType, CodeTypeRef2).IsGeneric
                    If IsGeneric Then
                        _typeArguments = GetTypeArguments(baseType.AsFullName, cm)
                        _fullName = FullName.Substring(0, FullName.IndexOf("<"c))
                        _fullName = _fullName & "`" & TypeArguments.Count.ToString()
                    End If
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

        ' These run outside the Try blocks, so the array suffix and kind are set even when
        ' name resolution failed.
        _arraySuffix = BuildArraySuffix2(typ, "(", ")")
        _referenceKind = GetTypeKind(typ, FullName)
    End Sub

    ''' <summary>
    ''' Creates the type reference from the partial type name.
    ''' </summary>
    ''' <param name="partialTypeName">Partially qualified type name.</param>
    ''' <param name="cm">Code element where the type is used.</param>
    ''' <param name="repository">Code repository.</param>
    Public Sub New(ByVal partialTypeName As String, ByVal cm As CodeMember2, ByVal repository As CommentRepository)
        Dim ltPos As Integer
        Dim originalName As String
        Dim argCount As Integer
        Dim typeName, arraySuffix As String
        Dim refKind As TriState
        Try
            ' _repository must be set before CoerceToTypeFullName and GetTypeArguments, which
            ' both use it.
            _repository = repository
            _isGeneric = False
            ltPos = InStr(partialTypeName, "<")
            If ltPos > 0 Then
                _isGeneric = True
            End If

            ' InStr is 1-based, so bracketPos - 1 characters precede the first '['. "int[,]"
            ' gives the name "int" and the suffix "[,]", kept as written rather than rebuilt
            ' as in the other constructor.
            Dim bracketPos As Integer = InStr(1, partialTypeName, "[")
            If bracketPos <= 0 Then
                typeName = partialTypeName
                arraySuffix = String.Empty
            Else
                typeName = Left(partialTypeName, bracketPos - 1)
                arraySuffix = Mid(partialTypeName, bracketPos)
            End If
            _arraySuffix = arraySuffix

            originalName = typeName
            ' The kind comes back through refKind; a Nothing result falls back to the
            ' unresolved text.
            typeName = CoerceToTypeFullName(typeName, cm, refKind)
            _referenceKind = refKind
            If typeName Is Nothing Then
                _fullName = originalName
            Else
                _fullName = typeName
            End If

            ' The short name comes from the text as written, not from the resolved name.
            _shortName = GetShortTypeNameWithoutTypeParams(originalName)
            _genericFullName = _fullName
            If IsGeneric Then
                _typeArguments = GetTypeArguments(originalName, cm)
                ' The resolved name is expected to keep the '<' of the written name;
                ' everything from it on is replaced by the arity.
                _fullName = FullName.Substring(0, FullName.IndexOf("<"c))
                argCount = TypeArguments.Count
                Me._fullName = _fullName & "`" & argCount.ToString()
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Generic names "

    ''' <summary>
    ''' Splits the list of type arguments separated by commas.
    ''' </summary>
    ''' <param name="typeArgs">Type arguments separated by commas.</param>
    ''' <returns>Array of type arguments.</returns>
    Friend Shared Function SplitTypeArgumentList(ByVal typeArgs As String) As String()
        Dim parts As New LineList()
        Dim pos As Integer = 0
        Dim result As String()
        Dim endPos, i, lastIndex As Integer

        ' Example: "int, List<string>" splits into "int" and "List<string>"; a comma inside a
        ' nested argument does not split it.
        Do While pos < typeArgs.Length
            endPos = FindTypeArgumentEnd2(typeArgs, pos)
            Dim part As String = typeArgs.Substring(pos, endPos - pos + 1)
            parts.Add(part.Trim())
            pos = endPos + 1
            If pos < typeArgs.Length Then
                If typeArgs.Chars(pos) = ","c Then
                    pos = pos + 1
                End If
            End If
        Loop

        result = New String(parts.Count - 1) {}
        lastIndex = parts.Count
        ' LineList is indexed from 1 here, so parts(i) goes to result(i - 1). An empty input
        ' leaves parts empty and yields an empty array, since New String(-1) {} has no
        ' elements.
        For i = 1 To lastIndex
            result(i - 1) = parts(i)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Gets the type arguments of the generic type.
    ''' </summary>
    ''' <param name="typeName">Generic type name.</param>
    ''' <param name="cm">Code element where the type is used.</param>
    ''' <returns>List of type arguments.</returns>
    Protected Overrides Function GetTypeArguments(ByVal typeName As String, ByVal cm As CodeMember2) As TypeArgumentList
        Dim args As New TypeArgumentList()
        Dim pos As Integer = typeName.IndexOf("<"c)
        If pos >= 0 Then
            Dim argStart As Integer = pos + 1
            ' Stopping before the last character keeps the closing '>' from being read as an
            ' argument. "Dictionary<string, int>" yields "string" and "int", each resolved
            ' recursively through the string constructor.
            Do While argStart < typeName.Length - 1
                pos = FindTypeArgumentEnd2(typeName, argStart)
                Dim argName As String = typeName.Substring(argStart, pos - argStart + 1)
                Dim arg As New CodeTypeRefInfo(argName.Trim(), cm, _repository)
                args.Add(arg)
                argStart = pos + 1
                If argStart < typeName.Length Then
                    If typeName.Chars(argStart) = ","c Then
                        argStart = argStart + 1
                    End If
                End If
            Loop
        End If
        Return args
    End Function

    ''' <summary>
    ''' Finds the index of the last character of the type argument starting at given position.
    ''' </summary>
    ''' <param name="text">Type argument list.</param>
    ''' <param name="startIndex">Start of the type argument.</param>
    ''' <returns>Index of the last character of the type argument.</returns>
    Friend Shared Function FindTypeArgumentEnd2(ByVal text As String, ByVal startIndex As Integer) As Integer
        Dim commaPos As Integer = text.IndexOf(","c, startIndex)
        Dim ltPos As Integer = text.IndexOf("<"c, startIndex)
        Dim gtPos As Integer = text.IndexOf(">"c, startIndex)
        ' commaPos becomes whichever of ',' and '>' comes first; when only one exists, Max
        ' picks it because the other is -1.
        If commaPos >= 0 AndAlso gtPos >= 0 Then
            commaPos = Math.Min(commaPos, gtPos)
        Else
            commaPos = Math.Max(commaPos, gtPos)
        End If

        Dim endPos As Integer
        ' A '<' before the nearest ',' or '>' means the argument is itself generic, so it ends
        ' at the matching '>' rather than at the first separator.
        If (ltPos > -1 And commaPos > -1 And ltPos < commaPos) Or (ltPos > -1 And commaPos = -1) Then
            'nested generic type
            commaPos = FindMatchingBracket(text, ltPos + 1)
            ' A '.' right after the matching '>' means a type nested in a generic type, e.g.
            ' "Outer<T>.Inner"; the scan continues after the dot so the whole name stays one
            ' argument.
            If commaPos < text.Length - 1 AndAlso text.Chars(commaPos + 1) = "."c Then
                endPos = FindTypeArgumentEnd2(text, commaPos + 1)
            Else
                endPos = commaPos
            End If
        ElseIf commaPos > -1 Then
            ' The argument ends just before the separator; with no separator left, a trailing
            ' '>' is excluded.
            endPos = commaPos - 1
        ElseIf text.Chars(text.Length - 1) = ">"c Then
            endPos = text.Length - 2
        Else
            endPos = text.Length - 1
        End If

        ' Clamping to startIndex makes every caller, which continues at endPos + 1, advance at
        ' least one character, so the scanning loops end even on unbalanced text where
        ' FindMatchingBracket returns -1.
        If endPos < startIndex Then
            endPos = startIndex
        End If
        Return endPos
    End Function

    ''' <summary>
    ''' Finds the closing bracket matching the opening bracket before given position.
    ''' </summary>
    ''' <param name="text">Text to search.</param>
    ''' <param name="startIndex">Position after the opening bracket.</param>
    ''' <returns>Index of the closing bracket or -1 if not found.</returns>
    Private Shared Function FindMatchingBracket(ByVal text As String, ByVal startIndex As Integer) As Integer
        Dim level As Integer = 1
        Dim pos As Integer = startIndex
        Dim result As Integer
        Do
            ' result is reset on each step, so it holds an index only when the last character
            ' read was the closing '>'; -1 is returned when the brackets do not balance.
            result = -1
            ' startIndex must lie inside text, because the first character is read before the
            ' bounds test.
            Select Case text.Chars(pos)
                Case "<"c
                    level = level + 1
                Case ">"c
                    result = pos
                    level = level - 1
            End Select
            pos = pos + 1
        Loop While level > 0 And pos < text.Length

        If level > 0 Then
            result = -1
        End If
        Return result
    End Function

    ''' <summary>
    ''' Replaces the type name and the names of type arguments with their simple names.
    ''' </summary>
    ''' <param name="typeName">Type name.</param>
    ''' <returns>Normalized name.</returns>
    Friend Shared Function NormalizeGenericName(ByVal typeName As String) As String
        Dim sb As New StringBuilder()
        Dim ltPos As Integer = typeName.IndexOf("<"c)
        If ltPos <> -1 Then
            Dim baseName As String = typeName.Substring(0, ltPos)
            baseName = GetSimpleName(baseName)
            sb.Append(baseName)
            sb.Append("<")
            ' argsText stops before the last '>' and is split only at top-level commas; each
            ' argument is normalized recursively, and the text from the last '>' on is kept.
            Dim gtPos As Integer = typeName.LastIndexOf(">"c)
            If gtPos < ltPos Then
                gtPos = typeName.Length
            End If
            Dim argsText As String = typeName.Substring(ltPos + 1, gtPos - (ltPos + 1))
            Dim args As String() = SplitTypeArgumentList(argsText)
            Dim first As Boolean = True
            For Each arg As String In args
                If Not first Then
                    sb.Append(", ")
                End If
                first = False
                sb.Append(NormalizeGenericName(arg.Trim()))
            Next
            sb.Append(typeName.Substring(gtPos))
            Return sb.ToString()
        End If
        Return GetSimpleName(typeName)
    End Function

    ''' <summary>
    ''' Replaces the type parameters with the backtick and the number of type parameters,
    ''' e.g. List&lt;T&gt; becomes List`1.
    ''' </summary>
    ''' <param name="typeName">Generic type name.</param>
    ''' <returns>Name with the number of type parameters.</returns>
    Friend Shared Function ToBacktickArityName(ByVal typeName As String) As String
        Dim ltPos As Integer = typeName.IndexOf("<"c)
        If ltPos >= 0 Then
            Dim i As Integer
            Dim gtPos As Integer = typeName.LastIndexOf(">"c)
            Dim count As Integer = 1
            For i = ltPos + 1 To gtPos - 1
                If typeName.Chars(i) = ","c Then
                    count = count + 1
                Else
                    ' Changing the loop variable skips the whole argument, nested brackets
                    ' included, so only top-level commas are counted and Next lands on the
                    ' separator. "Dictionary<string, List<int>>" becomes "Dictionary`2".
                    i = FindTypeArgumentEnd2(typeName, i)
                End If
            Next
            typeName = typeName.Remove(ltPos, gtPos - ltPos + 1).Trim()
            typeName = typeName & "`" & count.ToString()
        End If
        Return typeName
    End Function

    ''' <summary>
    ''' Converts the generic name to the metadata form with backticks.
    ''' </summary>
    ''' <param name="typeName">Generic name.</param>
    ''' <param name="isTypeName">False if the last generic part is a method, which gets double backtick.</param>
    ''' <returns>Name in metadata form.</returns>
    Friend Shared Function ToMetadataName2(ByVal typeName As String, ByVal isTypeName As Boolean) As String
        Dim lastTickPos As Integer
        Dim sb As StringBuilder
        Dim pos As Integer
        Dim result As String
        Try
            sb = New StringBuilder()
            pos = 0
            Dim dotPos As Integer
            Do While pos < typeName.Length
                Dim segStart As Integer = pos
                pos = typeName.IndexOf("<"c, pos)
                If pos < 0 Then
                    pos = typeName.Length
                    ' A name without any '<' is returned unchanged, so lastTickPos is only
                    ' read after at least one tick was written.
                    If segStart = 0 Then
                        Return typeName
                    End If
                    sb.Append(typeName.Substring(segStart))
                Else
                    Dim argPos As Integer
                    Dim argCount As Integer = 1
                    ' Counting starts at 1 and adds one per top-level comma;
                    ' FindTypeArgumentEnd2 jumps over nested arguments, so their commas are
                    ' not counted.
                    argPos = pos + "<".Length
                    Do While argPos < typeName.Length
                        argPos = FindTypeArgumentEnd2(typeName, argPos) + 1
                        If argPos < typeName.Length Then
                            Dim c As Char = typeName.Chars(argPos)
                            If c = ">"c Then
                                Exit Do
                            End If
                            If c = ","c Then
                                argCount = argCount + 1
                                argPos = argPos + 1
                            End If
                        End If
                    Loop
                    sb.Append(typeName.Substring(segStart, pos - segStart))
                    lastTickPos = sb.Length
                    sb.Append("`")
                    sb.Append(argCount.ToString())
                    ' pos moves past the closing '>', so the next segment starts at the
                    ' following '.' or other text.
                    pos = argPos + 1
                End If
            Loop

            ' Only the last tick is doubled, and only when no '.' follows it, i.e. when the
            ' last generic part is the final segment. "Outer<T>.Inner<U, V>" gives
            ' "Outer`1.Inner``2" for a method and "Outer`1.Inner`2" for a type.
            If Not isTypeName Then
                dotPos = sb.ToString().IndexOf("."c, lastTickPos)
                If dotPos < 0 Then
                    sb.Replace("`", "``", lastTickPos, 1)
                End If
            End If
            result = sb.ToString()
        Catch ex As Exception
            result = typeName
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Converts the generic name to the form with curly braces, e.g. List{Int32}.
    ''' </summary>
    ''' <param name="typeName">Generic name.</param>
    ''' <param name="member">Code element where the type is used.</param>
    ''' <returns>Name with curly braces.</returns>
    Friend Shared Function ToBraceTypeName(ByVal typeName As String, ByVal member As CodeMember2) As String
        Dim sb As New StringBuilder()
        typeName = typeName.Trim()
        Dim pos As Integer = typeName.IndexOf("<"c)
        Dim argStart As Integer
        Dim arg As String
        If pos >= 0 Then
            sb.Append(typeName.Substring(0, pos))
            sb.Append("{")
            argStart = pos + "<".Length
            ' Arguments are converted recursively and joined by "," without a space:
            ' "Dictionary<string, List<int>>" becomes "Dictionary{string,List{int}}" when no
            ' names are mapped.
            Do While argStart < typeName.Length - 1
                pos = FindTypeArgumentEnd2(typeName, argStart)
                arg = typeName.Substring(argStart, pos - argStart + 1)
                arg = ToBraceTypeName(arg, member)
                sb.Append(arg)
                argStart = pos + 1
                If argStart < typeName.Length AndAlso typeName.Chars(argStart) = ","c Then
                    argStart = argStart + 1
                    sb.Append(",")
                End If
            Loop
            sb.Append("}")
            Return sb.ToString()
        End If

        ' Only names without '<' are looked up in TypeNameMap; the part before '<' is copied
        ' as written.
        Dim mapped As String = Nothing
        If Not member.TypeNameMap.TryGetValue(typeName, mapped) Then
            Return typeName
        End If
        Return mapped
    End Function

    ''' <summary>
    ''' Gets the name of the type with curly braces for type arguments.
    ''' </summary>
    ''' <param name="typeRef">Type obtained from VS CodeModel.</param>
    ''' <param name="member">Code element where the type is used.</param>
    ''' <returns>Name with curly braces.</returns>
    Friend Shared Function GetBraceTypeName(ByVal typeRef As CodeTypeRef, ByVal member As CodeMember2) As String
        Return ToBraceTypeName(GetElementFullName(typeRef), member)
    End Function

    ''' <summary>
    ''' Gets the short type name without namespace and type parameters.
    ''' </summary>
    ''' <param name="typeName">Type name.</param>
    ''' <returns>Short type name.</returns>
    Protected Overrides Function GetShortTypeNameWithoutTypeParams(ByVal typeName As String) As String
        ' The name is cut at '<' before searching for '.', so dots inside type arguments are
        ' ignored: "System.Collections.Generic.List<System.String>" gives "List".
        Dim pos As Integer = typeName.IndexOf("<"c)
        If pos >= 0 Then
            typeName = typeName.Substring(0, pos)
        End If
        pos = typeName.LastIndexOf(".")
        If pos < 0 Then
            Return typeName
        End If
        Return typeName.Substring(pos + 1)
    End Function

#End Region

#Region " Arrays "

    ''' <summary>
    ''' Builds the array suffix of the type, e.g. "()" or "(,)".
    ''' </summary>
    ''' <param name="typeRef">Type obtained from VS CodeModel.</param>
    ''' <param name="openBracket">Opening bracket.</param>
    ''' <param name="closeBracket">Closing bracket.</param>
    ''' <returns>Array suffix or empty string if the type is not an array.</returns>
    Friend Shared Function BuildArraySuffix2(ByVal typeRef As CodeTypeRef, _
                                             Optional ByVal openBracket As String = "(", _
                                             Optional ByVal closeBracket As String = ")") As String
        Dim sb As New StringBuilder("")
        Try
            If typeRef.TypeKind = vsCMTypeRef.vsCMTypeRefArray Then
                Dim pos As Integer = typeRef.AsString.IndexOf("["c)
                If pos >= 0 Then
                    Dim prev As String
                    Dim c As Char
                    Dim dims As String = typeRef.AsString.Substring(pos)
                    prev = String.Empty
                    ' The dimension text is read backwards with the brackets swapped, so the
                    ' rank order is reversed: "int[][,]" gives "(,)()".
                    For pos = dims.Length - 1 To 0 Step -1
                        c = dims.Chars(pos)
                        Select Case c
                            Case "]"c
                                sb.Append(openBracket)
                                prev = openBracket
                            Case "["c
                                sb.Append(closeBracket)
                                prev = closeBracket
                            Case ","c
                                ' With "[" as the opening bracket every rank gets lower
                                ' bounds. "0:" goes before a comma only when it directly
                                ' follows the opening bracket, so "[,]" becomes "[0:,0:]" and
                                ' "[,,]" becomes "[0:,0:,0:]".
                                If openBracket.Equals("[") And prev.Equals("[") Then
                                    sb.Append("0:")
                                End If
                                sb.Append(",")
                                If openBracket.Equals("[") Then
                                    sb.Append("0:")
                                End If
                                prev = ","
                        End Select
                    Next
                Else
                    Return String.Empty
                End If
            End If
        Catch ex As Exception
        End Try
        Return sb.ToString()
    End Function

#End Region

#Region " Type resolving "

    ''' <summary>
    ''' Converts the type name or language alias to the full type name.
    ''' </summary>
    ''' <param name="link">Type name.</param>
    ''' <param name="cmem">Code element where the type is used.</param>
    ''' <param name="isReferenceType">Returns the kind of the type.</param>
    ''' <returns>Full type name.</returns>
    Protected Overrides Function CoerceToTypeFullName(ByVal link As String, ByVal cmem As CodeMember2, _
                                                      ByRef isReferenceType As TriState) As String
        Dim resolvedLink As String = Nothing
        Dim fullName As String
        Dim sysType As Type
        Try
            isReferenceType = TriState.[False]
            ' Aliases are matched case-sensitively in both spellings, e.g. "Integer" and
            ' "int"; Object and String report Unknown, the other aliases False.
            If link.Equals("Object") Then
                isReferenceType = TriState.Unknown
                Return "System.Object"
            ElseIf link.Equals("object") Then
                isReferenceType = TriState.Unknown
                Return "System.Object"
            ElseIf link.Equals("Byte") Then
                Return "System.Byte"
            ElseIf link.Equals("byte") Then
                Return "System.Byte"
            ElseIf link.Equals("Short") Then
                Return "System.Int16"
            ElseIf link.Equals("short") Then
                Return "System.Int16"
            ElseIf link.Equals("Integer") Then
                Return "System.Int32"
            ElseIf link.Equals("int") Then
                Return "System.Int32"
            ElseIf link.Equals("Long") Then
                Return "System.Int64"
            ElseIf link.Equals("long") Then
                Return "System.Int64"
            ElseIf link.Equals("Single") Then
                Return "System.Single"
            ElseIf link.Equals("float") Then
                Return "System.Single"
            ElseIf link.Equals("Double") Then
                Return "System.Double"
            ElseIf link.Equals("double") Then
                Return "System.Double"
            ElseIf link.Equals("Boolean") Then
                Return "System.Boolean"
            ElseIf link.Equals("bool") Then
                Return "System.Boolean"
            ElseIf link.Equals("Char") Then
                Return "System.Char"
            ElseIf link.Equals("char") Then
                Return "System.Char"
            ElseIf link.Equals("Decimal") Then
                Return "System.Decimal"
            ElseIf link.Equals("decimal") Then
                Return "System.Decimal"
            ElseIf link.Equals("String") Then
                isReferenceType = TriState.Unknown
                Return "System.String"
            ElseIf link.Equals("string") Then
                isReferenceType = TriState.Unknown
                Return "System.String"
            Else
                ' The project element list is collected once and cached on the repository for
                ' later lookups.
                If cmem.Repository._cachedRepository Is Nothing Then
                    cmem.Repository._cachedRepository = cmem.Repository.CollectProjectElements(cmem.DteApp)
                End If
                Dim found As CodeMember2 = CodeMember2.FindMemberByName(link, cmem.Repository._cachedRepository)
                If found Is Nothing Then
                    fullName = _repository._fileRegistry(cmem.ContainingItem).ResolveFieldTypeName(link, cmem, resolvedLink)
                    Try
                        ' A loaded value type reports False and any other loaded type Unknown;
                        ' if the lookup throws, or returns Nothing so that IsValueType throws,
                        ' the kind becomes True.
                        sysType = _repository.MemberResolverInstance.AllTypes(fullName)
                        If sysType.IsValueType Then
                            isReferenceType = TriState.[False]
                        Else
                            isReferenceType = TriState.Unknown
                        End If
                    Catch ex As Exception
                        isReferenceType = TriState.[True]
                    End Try
                    Return fullName
                End If

                ' Project classes and interfaces report Unknown; any other member found keeps
                ' False.
                If TypeOf found Is ClassElement Or TypeOf found Is InterfaceElement Then
                    isReferenceType = TriState.Unknown
                End If
                Return found.FullName
            End If
        Catch ex As Exception
            ' On any exception the name is returned unchanged, with the kind as set so far.
            Return link
        End Try
    End Function

#End Region

End Class
