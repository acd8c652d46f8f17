' Wraps a Visual Studio code-model function (EnvDTE.CodeFunction) for a Visual Basic method and
' supplies the names, signatures, cref ids and parameter lists used to build its documentation.
' Most properties compute on first read and cache the result in a private field, with Nothing or a
' sentinel value meaning "not yet computed". Alias, Library and TextConversion all parse
' DeclarationWithoutParams, the one-line declaration with any leading attribute block and the
' parameter list cut away. Parameter data flows from CodeFunctionElement.Parameters through
' GetParamCollection into GetParamList, GetParamListShort and GetTypesOfReturnAndArgs, while
' GetCrefParamList reads the parameters directly. Nothing in the class resets these caches, so
' later reads keep the values taken at first access.
Imports Zalnolor.VSdocman.Settings

''' <summary>
''' Documentation model for one method, backed by the EnvDTE.CodeFunction returned through
''' CodeFunctionElement.
''' </summary>
Friend Class MethodDocumentation : Inherits CodeMember2   ' Visual Basic method

    ''' <summary>
    ''' Reads and writes the doc comment straight through the code model on every access, without
    ''' caching.
    ''' </summary>
    Protected Friend Overrides Property DteDocComment() As String
        Get
            Return CodeFunctionElement.DocComment
        End Get
        Set(ByVal value As String)
            CodeFunctionElement.DocComment = value
        End Set
    End Property

    ''' <summary>Alias e.g. "Alias "ShellExecuteA"".</summary>
    Protected Friend Overridable ReadOnly Property [Alias]() As String
        Get
            ' An exception falls through the Catch without a Return, so the getter then yields
            ' Nothing. Nothing in aliasValue means "not parsed yet", while an empty string records
            ' that no alias was found.
            Try
                If aliasValue Is Nothing Then
                    Dim pos As Integer = DeclarationWithoutParams.IndexOf(" Alias ")

                    If pos < 0 Then
                        aliasValue = String.Empty
                    Else
                        ' The 7 skips the length of " Alias ". The opening quote must come after
                        ' the keyword, not before it.
                        pos = DeclarationWithoutParams.IndexOf(""""c, pos + 7)

                        If pos < 0 Then
                            aliasValue = String.Empty
                        Else
                            ' If FindClosingQuote returns zero or less, the decrement below makes
                            ' endPos negative and the alias is stored as empty.
                            Dim endPos As Integer = StringHelper.FindClosingQuote(DeclarationWithoutParams, pos + 1)

                            endPos -= 1

                            If endPos >= 0 Then
                                aliasValue = DeclarationWithoutParams.Substring(pos + 1, endPos - (pos + 1))
                            Else
                                aliasValue = String.Empty
                            End If
                        End If
                    End If
                End If

                Return aliasValue
            Catch
            End Try
        End Get
    End Property
    Dim aliasValue As String = Nothing

    ''' <summary>Library e.g. "Lib "user32"".</summary>
    Protected Friend Overridable ReadOnly Property Library() As String
        Get
            ' Parsed the same way as Alias, but it searches for "Lib " with no leading space. The
            ' 4 added below skips the keyword, so the quote search starts after it.
            Try
                If libraryValue Is Nothing Then
                    Dim pos As Integer = DeclarationWithoutParams.IndexOf("Lib ")

                    If pos >= 0 Then
                        pos = DeclarationWithoutParams.IndexOf(""""c, pos + 4)

                        If pos < 0 Then
                            libraryValue = String.Empty
                        Else
                            Dim endPos As Integer = StringHelper.FindClosingQuote(DeclarationWithoutParams, pos + 1)

                            endPos -= 1

                            If endPos < 0 Then
                                libraryValue = String.Empty
                            Else
                                libraryValue = DeclarationWithoutParams.Substring(pos + 1, endPos - (pos + 1))
                            End If
                        End If
                    Else
                        libraryValue = String.Empty
                    End If
                End If

                Return libraryValue
            Catch
            End Try
        End Get
    End Property
    Dim libraryValue As String = Nothing

    Protected Friend Overrides ReadOnly Property ReturnTypeParameter() As ParamInfo
        Get
            Try
                If returnTypeParam Is Nothing Then
                    ' Built once from the code model's return type and then reused by
                    ' IsSubprocedure on every call.
                    returnTypeParam = New ParamInfo(CodeFunctionElement.Type, Me)
                End If

                Return returnTypeParam
            Catch
                Return Nothing
            End Try
        End Get
    End Property
    Dim returnTypeParam As ParamInfo = Nothing

    ''' <summary>
    ''' Returns true unless the member is a function with a non-void return type.
    ''' </summary>
    Friend ReadOnly Property IsSubprocedure() As Boolean
        Get
            ' FunctionKind is a bit mask, so And keeps only the Function flag, and any nonzero
            ' result counts as True. Non-function kinds, such as Sub, fall to the Else branch and
            ' count as subprocedures.
            If (CodeFunctionElement.FunctionKind And EnvDTE.vsCMFunction.vsCMFunctionFunction) Then
                ' Or (not OrElse) evaluates both comparisons. Either spelling of void marks the
                ' function as returning nothing.
                If ReturnTypeParameter.TypeRef.FullName.Equals("void") Or _
                    ReturnTypeParameter.TypeRef.FullName.Equals("System.Void") Then Return True Else Return False
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>CharSet specification on function.</summary>
    Protected Friend Overridable ReadOnly Property TextConversion() As TextConversionMode
        Get
            ' Unknown serves as the "not computed" marker. Unicode is tested before Auto, and Ansi
            ' is the fallback when neither keyword appears with a space on both sides. For
            ' example, "Declare Auto Function F Lib ..." yields Auto.
            If textConversionValue = TextConversionMode.Unknown Then
                If DeclarationWithoutParams.IndexOf(" Unicode ") < 0 Then
                    If DeclarationWithoutParams.IndexOf(" Auto ") < 0 Then
                        textConversionValue = TextConversionMode.Ansi
                    Else
                        textConversionValue = TextConversionMode.Auto
                    End If
                Else
                    textConversionValue = TextConversionMode.Unicode
                End If
            End If

            Return textConversionValue
        End Get
    End Property
    Dim textConversionValue As TextConversionMode = TextConversionMode.Unknown

    ''' <summary>Method definition without method parameters (with access modifier, return type, name).</summary>
    Protected Friend Overridable ReadOnly Property DeclarationWithoutParams() As String
        Get
            Try
                If declarationWithoutParamsValue Is Nothing Then
                    ' The declaration is reduced once and cached, so Alias, Library and
                    ' TextConversion all parse the same string.
                    declarationWithoutParamsValue = GetOneLineDeclaration()
                    If declarationWithoutParamsValue.StartsWith("<") Then
                        ' A declaration that starts with "<" carries attributes. The search for
                        ' ">" starts at index 1 and ignores quoted text, so a ">" inside an
                        ' attribute string argument does not end the block. Mid is 1-based and
                        ' keeps the text from position pos + 1 onward.
                        Dim pos As Integer = StringHelper.IndexOfOutsideQuotes(declarationWithoutParamsValue, ">", 1)
                        If pos > 0 Then declarationWithoutParamsValue = Mid(declarationWithoutParamsValue, pos + 1)
                    End If

                    ' The text is cut at the first "(" and trimmed. For example, "Public Function
                    ' Foo(ByVal x As Integer) As String" becomes "Public Function Foo". The test
                    ' is > 0, so text that starts with "(" is left whole.
                    Dim parenIndex As Integer = declarationWithoutParamsValue.IndexOf("("c)
                    If parenIndex > 0 Then declarationWithoutParamsValue = declarationWithoutParamsValue.Substring(0, parenIndex).Trim
                End If

                Return declarationWithoutParamsValue
            Catch
                ' On failure the empty string is returned but not cached, so the next read tries
                ' again.
                Return String.Empty
            End Try
        End Get
    End Property
    Dim declarationWithoutParamsValue As String = Nothing

    Protected Friend Overrides ReadOnly Property Attributes() As System.Collections.Generic.List(Of AttributeInfo)
        Get
            Try
                If attributeList Is Nothing Then
                    attributeList = AttributeInfo.ReadAttributes(CodeFunctionElement.Attributes)
                End If

                Return attributeList
            Catch
                Return Nothing
            End Try
        End Get
    End Property
    Dim attributeList As System.Collections.Generic.List(Of AttributeInfo)

    Protected Friend Overrides ReadOnly Property IsShared() As Boolean
        Get
            Try
                ' The field starts at TriState.True and is re-read only while it holds True. A
                ' shared method stores -1 (True) and is queried again on every call. A non-shared
                ' one stores 0, which is TriState.False, and stays cached. The Return converts -1
                ' and 0 back to True and False.
                If isSharedState = TriState.True Then isSharedState = CodeFunctionElement.IsShared
                Return isSharedState
            Catch
                Return False
            End Try
        End Get
    End Property
    Dim isSharedState As TriState = TriState.True

    Protected Friend Overrides ReadOnly Property UniqueCrefId() As String
        Get
            Try
                If uniqueCrefIdValue Is Nothing Then
                    ' Combines the metadata form of FullName with the cref parameter list. An
                    ' exception leaves the field Nothing, so it is retried on the next read.
                    uniqueCrefIdValue = TypeReference.ToMetadataName(FullName, False) + GetCrefParamList()
                End If
            Catch
            End Try

            Return uniqueCrefIdValue
        End Get
    End Property
    Dim uniqueCrefIdValue As String = Nothing

    Protected Friend Overrides ReadOnly Property UniqueCrefIdParameterless() As String
        Get
            If uniqueCrefIdParameterlessValue Is Nothing Then
                ' The text is cut at the first "(". For example, "N.C.Foo(System.String)" becomes
                ' "N.C.Foo", and an id without parameters is kept whole.
                uniqueCrefIdParameterlessValue = UniqueCrefId

                Dim pos As Integer = uniqueCrefIdParameterlessValue.IndexOf("("c)
                If pos >= 0 Then
                    uniqueCrefIdParameterlessValue = uniqueCrefIdParameterlessValue.Substring(0, pos)
                End If
            End If

            Return uniqueCrefIdParameterlessValue
        End Get
    End Property
    Dim uniqueCrefIdParameterlessValue As String = Nothing

    Protected Friend Overrides ReadOnly Property Prototype() As String
        Get
            Try
                If prototypeValue Is Nothing Then
                    ' The two flags are summed to request the return type and the parameter types
                    ' in one prototype string.
                    prototypeValue = CodeFunctionElement.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeType + _
                        EnvDTE.vsCMPrototype.vsCMPrototypeParamTypes)
                End If
            Catch
            End Try

            Return prototypeValue
        End Get
    End Property
    Dim prototypeValue As String = Nothing

    Protected Friend Overrides ReadOnly Property CrefPrefix() As String
        Get
            ' "M:" is the documentation-id prefix for methods.
            Const prefix As String = "M:"
            Return prefix
        End Get
    End Property


#Region "Methods and Properties for code model"

    ''' <summary>Gets selected code model member.</summary>
    Friend ReadOnly Property CodeFunctionElement() As EnvDTE.CodeFunction
        Get
            Try
                ' The member element is converted to CodeFunction here. If that fails, the result
                ' is Nothing.
                Return MemberElement
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property Namespac() As EnvDTE.CodeNamespace
        Get
            If namespaceValue Is Nothing Then
                Dim cme As EnvDTE.CodeElement
                Try
                    ' The namespace is taken only when the parent is a code type. Otherwise the
                    ' field stays Nothing and the lookup is repeated on the next read.
                    cme = GetParentElement()
                    If cme.IsCodeType Then
                        namespaceValue = DirectCast(cme, EnvDTE.CodeType).Namespace
                    End If
                Catch
                End Try
            End If

            Return namespaceValue
        End Get
    End Property
    Dim namespaceValue As EnvDTE.CodeNamespace = Nothing

    Protected Friend Overrides ReadOnly Property Accessibility() As EnvDTE.vsCMAccess
        Get
            ' vsCMAccessAssemblyOrFamily serves as the "not computed" marker, so a member whose
            ' real access has that value is re-read on every call. vsCMAccessDefault is resolved
            ' through GetDefaultAccessibility.
            If accessValue = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily Then
                Dim access As EnvDTE.vsCMAccess = CodeFunctionElement.Access
                If access = EnvDTE.vsCMAccess.vsCMAccessDefault Then
                    accessValue = GetDefaultAccessibility()
                Else
                    accessValue = access
                End If
            End If
            Return accessValue
        End Get
    End Property
    Dim accessValue As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily

    Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As ProjectProfile)
        MyBase.New(repository, projProfile)
    End Sub

    Friend Function GetParentElement() As EnvDTE.CodeElement
        If parentElement Is Nothing Then
            Try
                ' The member itself is stored first, so it is what gets returned if both parent
                ' lookups below fail.
                parentElement = MemberElement
                parentElement = DirectCast(CodeFunctionElement.Parent, EnvDTE.CodeElement)
            Catch
                Try
                    ' When Parent is not a CodeElement, it is treated as a CodeElements
                    ' collection, and that collection's own Parent is used.
                    parentElement = DirectCast(DirectCast(CodeFunctionElement.Parent, _
                        EnvDTE.CodeElements).Parent, EnvDTE.CodeElement)
                Catch
                End Try
            End Try

        End If
        Return parentElement
    End Function
    Dim parentElement As EnvDTE.CodeElement = Nothing

#End Region

    ''' <summary>
    ''' Builds the parameter part of the cref id, with types separated by commas and no spaces. For
    ''' example, if the type names come back as System.String and System.Int32, "(ByVal s As String,
    ''' ByRef n As Integer)" gives "(System.String,System.Int32@)". A method without parameters gets
    ''' no parentheses at all.
    ''' </summary>
    Protected Friend Overrides Function GetCrefParamList() As String
        Dim comma As Boolean = False

        If CodeFunctionElement.Parameters.Count = 0 Then
            Return String.Empty
        End If

        Dim result As String = "("

        For Each param As EnvDTE.CodeElement In CodeFunctionElement.Parameters
            Dim arg As EnvDTE80.CodeParameter2 = DirectCast(param, EnvDTE80.CodeParameter2)

            If comma Then result += ","
            result += GetTypeRefFullName(arg.Type, Me)
            ' Any extra type text for the parameter is requested with square brackets as
            ' delimiters.
            result += GetParamTypeText(arg, "[", "]")
            ' "@" is appended after the type text whenever IsByRefParameter reports True.
            If IsByRefParameter(arg) Then result += "@"

            comma = True
        Next

        result += ")"

        Return result
    End Function

    ''' <summary>
    ''' Joins each parameter's GenericNameWithSuffix with ", " inside parentheses and caches the
    ''' result. With no parameters the cached value is empty, so no "()" is added to names built
    ''' from it.
    ''' </summary>
    Protected Friend Overrides Function GetParamList() As String
        Dim result As String
        Dim param As ParamInfo, comma As Boolean = False

        If paramListValue Is Nothing Then
            If GetParamCollection().Count = 0 Then
                result = String.Empty
                paramListValue = result
            Else
                result = "("

                For Each param In GetParamCollection()
                    If comma Then result += ", "
                    result += param.TypeRef.GenericNameWithSuffix
                    comma = True
                Next

                result += ")"
                paramListValue = result
            End If
        Else
            result = paramListValue
        End If

        Return result

    End Function
    Dim paramListValue As String = Nothing

    ''' <summary>
    ''' Like GetParamList, but it uses DisplayName and rewrites the array suffix from parentheses to
    ''' brackets, so "Integer()" is shown as "Integer[]".
    ''' </summary>
    Protected Friend Overrides Function GetParamListShort() As String
        Dim param As ParamInfo, comma As Boolean = False

        If paramListShortValue Is Nothing Then
            If GetParamCollection().Count = 0 Then
                paramListShortValue = String.Empty
                Return String.Empty
            End If

            Dim sb As New System.Text.StringBuilder

            sb.Append("("c)

            For Each param In GetParamCollection()
                If comma Then sb.Append(", ")
                sb.Append(param.TypeRef.DisplayName)
                Dim suffix As String = param.TypeRef.ArraySuffix
                suffix = suffix.Replace("("c, "["c)
                suffix = suffix.Replace(")"c, "]"c)
                sb.Append(suffix)
                comma = True
            Next

            sb.Append(")"c)
            paramListShortValue = sb.ToString
        End If
        Return paramListShortValue

    End Function
    Dim paramListShortValue As String = Nothing

    ''' <summary>
    ''' Wraps each code-model parameter in a ParamInfo once. The cached collection is shared by the
    ''' list builders and by GetTypesOfReturnAndArgs.
    ''' </summary>
    Protected Friend Overrides Function GetParamCollection() As MemberEntryCollection
        Dim result As MemberEntryCollection
        Dim ep As ParamInfo

        If paramCollection Is Nothing Then
            result = New MemberEntryCollection

            Dim cme As EnvDTE.CodeElement
            For Each cme In CodeFunctionElement.Parameters
                ep = New ParamInfo(DirectCast(cme, EnvDTE.CodeParameter), Me)
                result.Add(ep)
            Next

            paramCollection = result
        Else
            result = paramCollection
        End If

        Return result
    End Function
    Dim paramCollection As MemberEntryCollection = Nothing

    Protected Friend Overrides Function GenerateXmlComment() As LineList
        Try
            ' Comment text comes from the method settings in UserPreferences. On an exception the
            ' function returns Nothing.
            Return UserPreferences.methodAutoCommentSettings.GetComment(Me)
        Catch
        End Try
    End Function

    Protected Friend Overrides Function GetTypesOfReturnAndArgs() As EntryCollection
        Try
            Dim types As New EntryCollection
            Dim typeName As String

            ' Each parameter has its own Try, so a type that fails to resolve skips only that
            ' parameter.
            For Each param As ParamInfo In GetParamCollection()
                Try
                    ' get argument type
                    typeName = param.TypeRef.FullNameWithSuffix
                    ' Anything from the first "(" onward, such as an array suffix, is dropped
                    ' before the name is resolved.
                    Dim pos As Integer = InStr(typeName, "(")
                    If pos > 0 Then typeName = Left(typeName, pos - 1)
                    typeName = ResolveFullName(typeName)
                    If Not typeName Is Nothing Then
                        Dim typeReference As New DocReference(Repository)
                        typeReference.CrefName = typeName
                        ' Entries are keyed by the resolved type name. The return type is added
                        ' after all parameters.
                        types.AddWithKey(typeReference, typeName)
                    End If
                Catch
                End Try
            Next

            Try
                ' get type of return value
                typeName = GetTypeName(CodeFunctionElement.Type)
                typeName = ResolveFullName(typeName)
                If Not typeName Is Nothing Then
                    Dim typeReference As New DocReference(Repository)
                    typeReference.CrefName = typeName
                    types.AddWithKey(typeReference, typeName)
                End If
            Catch
            End Try

            Return types
        Catch
        End Try
    End Function

    Protected Friend Overrides Function IsNested() As Boolean

        ' Always reports the member as nested.
        Return True

    End Function

    Protected Friend Overrides Function Compile(ByVal template As TemplateExpander) As String
        Dim memberName As String

        ' fill in basic macros in template
        CompileBasicMacros(template)

        ' Basic macros are filled in first, and then MEMBER-NAME is set before the body template
        ' is expanded.
        memberName = ParentFullName

        ' now get only class name - class nested in class
        Dim pos As Integer = InStrRev(memberName, ".")
        ' InStrRev returns 0 when there is no dot, and Mid from position 1 keeps the whole name.
        ' For example, "NS.Outer.Inner" becomes "Inner", then "Inner.Foo", and "Inner.Foo (String,
        ' Integer)" if overloads exist.
        memberName = Mid(memberName, pos + 1)

        ' determine non overloaded 'short' method name
        memberName += "." + Name

        ' if method has overloaded versions, we must add parameter list
        If ExistsOverloaded() Then
            memberName += " " + GetParamList()
        End If

        template.SetValue("MEMBER-NAME", memberName)

        Return template.GetValue("vbdoc-method-body", False)
    End Function

    ''' <summary>
    ''' Unknown is the "not yet computed" marker used by TextConversion.
    ''' </summary>
    Friend Enum TextConversionMode
        Ansi
        Unicode
        Auto
        Unknown
    End Enum

End Class
