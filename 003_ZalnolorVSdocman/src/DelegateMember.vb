''' <summary>
''' Represents a VB Delegate.
''' </summary>
Friend Class DelegateMember
    Inherits CodeMember2

#Region " Fields "

    ''' <summary>
    ''' Caches the generic check. TriState.True means not yet evaluated, TriState.Unknown records a
    ''' generic delegate and TriState.False a non-generic one, and IsGeneric maps Unknown back to
    ''' True.
    ''' </summary>
    Private _isGeneric As TriState = TriState.True
    Private _returnTypeParameter As ParamInfo = Nothing
    Private _attributes As Generic.List(Of AttributeInfo)
    Private _namespace As EnvDTE.CodeNamespace = Nothing
    ''' <summary>
    ''' vsCMAccessAssemblyOrFamily also serves as the not-yet-read marker for Accessibility, so a
    ''' delegate whose real access is that value is read again from the code model on each call.
    ''' </summary>
    Private _accessibility As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily
    Private _typeParams As TypeParamCollection = Nothing
    ''' <summary>
    ''' Built once by GetParamCollection and then reused, so GetTypesOfReturnAndArgs walks the same
    ''' instance.
    ''' </summary>
    Private _params As MemberEntryCollection = Nothing

#End Region

#Region "Various properties"

    ''' <summary>
    ''' Reads and writes go straight to the code model's CodeDelegate with no caching, so a value
    ''' set here is what the next read returns.
    ''' </summary>
    Protected Friend Overrides Property DteDocComment() As String
        Get
            Return CodeDelegate.DocComment
        End Get
        Set(ByVal value As String)
            CodeDelegate.DocComment = value
        End Set
    End Property

    Friend Overrides ReadOnly Property IsGeneric() As Boolean
        Get
            ' Asks the code model only while the field still holds TriState.True; later calls
            ' return the stored answer.
            If _isGeneric = TriState.True Then
                If CodeDelegate2.IsGeneric Then
                    _isGeneric = TriState.Unknown
                Else
                    _isGeneric = TriState.False
                End If
            End If
            Return (_isGeneric = TriState.Unknown)
        End Get
    End Property

    Friend ReadOnly Property CodeDelegate2() As EnvDTE80.CodeDelegate2
        Get
            ' MemberElement is cast to the richer CodeDelegate2 interface, and a failed cast
            ' returns Nothing instead of throwing.
            Try
                Return DirectCast(MemberElement, EnvDTE80.CodeDelegate2)
            Catch
                Return Nothing
            End Try
        End Get
    End Property

#End Region

#Region " Members of VdmCodeFunction "

    Protected Friend Overrides ReadOnly Property ReturnTypeParameter() As ParamInfo
        Get
            Try
                ' The return type wrapper is created once from CodeDelegate.Type. Any failure,
                ' including a missing CodeDelegate, yields Nothing and leaves the cache empty, so
                ' the next call tries again.
                If _returnTypeParameter Is Nothing Then
                    _returnTypeParameter = New ParamInfo(CodeDelegate.Type, Me)
                End If
                Return _returnTypeParameter
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Friend ReadOnly Property ReturnsVoid() As Boolean
        Get
            ' True only when the return type's full name is exactly System.Void; the comparison is
            ' case-sensitive.
            Return (ReturnTypeParameter.TypeRef.FullName = "System.Void")
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property Attributes() As Generic.List(Of AttributeInfo)
        Get
            Try
                If _attributes Is Nothing Then
                    ' Attributes are parsed from the code model once. An exception returns Nothing
                    ' without caching, so the next call retries.
                    _attributes = AttributeInfo.ReadAttributes(CodeDelegate.Attributes)
                End If
                Return _attributes
            Catch
                Return Nothing
            End Try
        End Get
    End Property

#End Region

#Region " Members of CodeDelegate "

    Friend ReadOnly Property CodeDelegate() As EnvDTE.CodeDelegate
        Get
            Try
                Return DirectCast(MemberElement, EnvDTE.CodeDelegate)
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property Namespac() As EnvDTE.CodeNamespace
        Get
            ' The Catch is empty, so a failure falls through to the end of the getter and returns
            ' Nothing.
            Try
                If _namespace Is Nothing Then
                    _namespace = CodeDelegate.Namespace
                End If
                Return _namespace
            Catch
            End Try
        End Get
    End Property

#End Region

    Protected Friend Overrides ReadOnly Property Accessibility() As EnvDTE.vsCMAccess
        Get
            ' The code model is queried only while the field holds the marker value.
            ' vsCMAccessDefault is replaced by GetDefaultAccessibility, so callers get Public or
            ' Project rather than the default flag.
            If _accessibility = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily Then
                Dim access As EnvDTE.vsCMAccess = CodeDelegate.Access
                Select Case access
                    Case EnvDTE.vsCMAccess.vsCMAccessDefault
                        _accessibility = GetDefaultAccessibility()
                    Case Else
                        _accessibility = access
                End Select
            End If

            Return _accessibility
        End Get
    End Property

    Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As Settings.ProjectProfile)
        MyBase.New(repository, projProfile)
    End Sub

    Protected Friend Overrides Function GetTypeParamCollection() As TypeParamCollection
        Try
            If _typeParams Is Nothing Then
                ' Non-generic delegates get an empty collection without parsing; generic ones have
                ' their type parameters parsed from the one-line declaration text.
                If Not IsGeneric Then
                    _typeParams = New TypeParamCollection
                Else
                    _typeParams = VbParameter.ParseTypeParameters(GetOneLineDeclaration(), Me)
                End If
            End If
            Return _typeParams
        Catch
            ' A parse failure is cached as an empty collection, so the parse is not retried and
            ' callers never receive Nothing.
            _typeParams = New TypeParamCollection
            Return _typeParams
        End Try
    End Function

    Protected Friend Overrides Function GetCrefParamList() As String
        Dim result As String
        Dim needComma As Boolean = False
        Dim element As EnvDTE.CodeElement
        Dim parameter As EnvDTE80.CodeParameter2
        Dim paramText As String

        ' With no parameters the result is an empty string rather than "()", so the cref id
        ' carries no parentheses at all.
        If (CodeDelegate.Parameters.Count = 0) Then
            result = String.Empty
        Else
            result = "("
            For Each element In CodeDelegate.Parameters
                parameter = DirectCast(element, EnvDTE80.CodeParameter2)
                If (needComma) Then
                    result = (result + ",")
                End If

                ' Each entry is the parameter's full type name plus the suffix GetParamTypeText
                ' builds with square brackets as delimiters. Entries are joined by commas without
                ' spaces.
                paramText = GetTypeRefFullName(parameter.Type, Me)
                paramText += GetParamTypeText(parameter, "[", "]")
                ' Example: Int32 followed by a String parameter that passes IsByRefParameter gives
                ' "(System.Int32,System.String@)".
                If IsByRefParameter(parameter) Then paramText = paramText & "@"
                result = (result + paramText)
                needComma = True
            Next element
            result = (result + ")")
        End If
        Return result
    End Function

    Protected Friend Overrides Function GetParamCollection() As MemberEntryCollection
        Dim coll As MemberEntryCollection
        Dim element As EnvDTE.CodeElement
        Dim param As ParamInfo

        If _params IsNot Nothing Then
            coll = _params
        Else
            coll = New MemberEntryCollection
            For Each element In CodeDelegate.Parameters
                param = New ParamInfo(DirectCast(element, EnvDTE.CodeParameter), Me)
                coll.Add(param)
            Next
            _params = coll
        End If

        Return coll
    End Function

    Protected Friend Overrides Function GenerateXmlComment() As LineList
        Try
            Return UserPreferences.methodAutoCommentSettings.GetComment(Me)
        Catch
        End Try
    End Function

    Protected Friend Overrides Function GetTypesOfReturnAndArgs() As EntryCollection
        Dim resultList As EntryCollection = Nothing
        Try
            resultList = New EntryCollection
            Dim paramCollection As MemberEntryCollection
            Dim param As ParamInfo, text As String

            paramCollection = Me.GetParamCollection
            For Each param In paramCollection
                Try
                    ' Gets just the full name of @param type, without methods.
                    text = param.TypeRef.FullNameWithSuffix
                    ' InStr is 1-based and returns 0 when the character is absent: for "List(Of
                    ' String)" pos is 5 and Left keeps "List".
                    Dim pos As Int32 = InStr(text, "(") ' Remove parameters.
                    If pos > 0 Then text = Left(text, pos - 1)

                    ' Only names that ResolveFullName can resolve are added, each keyed by its
                    ' resolved name. An exception for one parameter is swallowed, so only that
                    ' entry is dropped.
                    text = ResolveFullName(text)
                    If Not (text Is Nothing) Then
                        Dim reference As New DocReference(Me.Repository)
                        reference.CrefName = text
                        resultList.AddWithKey(reference, text)
                    End If
                Catch
                End Try
            Next param

            ' Process return type.
            Try
                ' The return type is handled after the parameters in its own Try, so a failure
                ' here keeps the parameter references already collected.
                text = Me.GetTypeName(CodeDelegate.Type)
                text = ResolveFullName(text)
                If Not (text Is Nothing) Then
                    Dim reference As New DocReference(Me.Repository)
                    reference.CrefName = text
                    resultList.AddWithKey(reference, text)
                End If
            Catch
            End Try
        Catch
        End Try
        ' Nothing is returned only if creating the collection itself failed; otherwise the result
        ' is a collection that may be empty.
        Return resultList
    End Function

    Protected Overrides Function GetDefaultAccessibility() As EnvDTE.vsCMAccess
        ' When no modifier is written, the delegate is treated as Public if IsNested is true and
        ' as Project level otherwise.
        If IsNested() Then
            Return EnvDTE.vsCMAccess.vsCMAccessPublic
        Else
            Return EnvDTE.vsCMAccess.vsCMAccessProject
        End If
    End Function

    Protected Friend Overrides Function Compile(ByVal template As TemplateExpander) As String
        ' The shared macros are filled in first, so the delegate body template can expand them.
        CompileBasicMacros(template)
        Return template.GetValue("vbdoc-delegate-body", False)
    End Function
End Class
