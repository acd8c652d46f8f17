' Documents a delegate declared in the code model, reading and writing its doc comment through
' CodeDelegate the same way the enum element does. The return type, type parameters and parameters
' are each built on first request, cached in instance fields and reused on later calls. Type
' parameters are parsed from the one-line declaration text only when the delegate is generic.
' Default accessibility follows the same nesting rule as the enum element.
Imports EnvDTE

Friend Class CodeFunction3
    Inherits DelegateMember

#Region "Instance fields"

    ''' <summary>
    ''' All three caches start as Nothing in the constructor, and each accessor below fills its own
    ''' cache the first time it is called.
    ''' </summary>
    Private _returnType As ParamInfo
    Private _typeParams As TypeParamCollection
    Private _params As MemberEntryCollection

#End Region

#Region "Constructor"

    Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As Zalnolor.VSdocman.Settings.ProjectProfile)
        MyBase.New(repository, projProfile)
        _returnType = Nothing
        _typeParams = Nothing
        _params = Nothing
        Return
    End Sub

#End Region

#Region "class overrides"

#Region "DteDocComment"

    Protected Friend Overrides Property DteDocComment() As String
        Get
            Return TrimDocTags(CodeDelegate.DocComment)
        End Get
        Set(ByVal value As String)
            CodeDelegate.DocComment = WrapInDocTag(value)
            Return
        End Set
    End Property

#End Region

#Region "ReturnTypeParameter"

    Protected Friend Overrides ReadOnly Property ReturnTypeParameter() As ParamInfo
        Get
            ' Any failure while building the return-type info is swallowed and Nothing is
            ' returned. The cache stays empty in that case, so the next call tries again.
            Try
                If _returnType Is Nothing Then
                    _returnType = New MethodParameterInfo(CodeDelegate.Type, Me)
                End If
                Return _returnType
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
    End Property

#End Region

    Protected Friend Overrides Function GetTypeParamCollection() As TypeParamCollection
        ' A non-generic delegate gets an empty collection. If parsing throws, an empty collection
        ' is cached as well, so a failed parse is not retried.
        Try
            If _typeParams Is Nothing Then
                If Not IsGeneric Then
                    _typeParams = New TypeParamCollection()
                Else
                    _typeParams = GenericParameterInfo.ParseTypeParams(GetOneLineDeclaration(), Me)
                End If
            End If
            Return _typeParams
        Catch ex As Exception
            _typeParams = New TypeParamCollection()
        End Try
        Return _typeParams
    End Function

#End Region

#Region "class overrides"

#Region "GetParamCollection"

    Protected Friend Overrides Function GetParamCollection() As MemberEntryCollection
        Dim result As MemberEntryCollection
        ' Each code-model parameter is cast to CodeParameter and wrapped in order. This method has
        ' no exception guard, so a failure during the build leaves the cache empty and reaches the
        ' caller.
        If _params Is Nothing Then
            Dim parameter As MethodParameterInfo
            result = New MemberEntryCollection()
            For Each element As CodeElement In CodeDelegate.Parameters
                parameter = New MethodParameterInfo(DirectCast(element, CodeParameter), Me)
                result.Add(parameter)
            Next
            _params = result
        Else
            result = _params
        End If
        Return result
    End Function

#End Region

    Protected Overrides Function GetDefaultAccessibility() As vsCMAccess

        If IsNested() Then
            Return vsCMAccess.vsCMAccessPrivate
        End If
        Return vsCMAccess.vsCMAccessProject

    End Function

#End Region

End Class
