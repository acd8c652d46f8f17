''' <summary>
''' Documents a field backed by the code model's Variable object. On top of VariableElement it adds
''' read-only detection, the field type, the end position, generic type parameters and default
''' accessibility. Values are computed on first use and cached. Read-only status and type parameters
''' come from the text returned by GetOneLineDeclaration rather than from the code model.
''' </summary>
Friend Class FieldElement
  Inherits VariableElement

#Region "Constructor"
  Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As Zalnolor.VSdocman.Settings.ProjectProfile)
    MyBase.New(repository, projProfile)
  End Sub
#End Region '/Constructor

#Region "Declarations"
  Private m_IsReadOnly As TriState = TriState.True
  Private m_ReturnTypeParameter As MethodParameterInfo = Nothing
  Private m_EndPoint As EnvDTE.EditPoint = Nothing
  Private m_TypeParamCollection As TypeParamCollection = Nothing
#End Region '/Declarations

#Region "Properties"
  Protected Friend Overrides Property DteDocComment() As String
    Get
      Return TrimDocTags(Variable.DocComment)
    End Get
    Set(ByVal value As String)
      Variable.DocComment = WrapInDocTag(value)
    End Set
  End Property

  Protected Friend Overrides ReadOnly Property IsReadOnly() As Boolean
    Get
      Try
        If (m_IsReadOnly = TriState.True) Then
          ' The check is a case-sensitive text search for the lowercase C# keyword followed by a
          ' space, so a VB ReadOnly declaration does not match. CInt(True) equals TriState.True,
          ' so only a False result stays cached.
          m_IsReadOnly = CType(CInt(GetOneLineDeclaration().IndexOf("readonly ") >= 0), TriState)
        End If
        Return CBool(m_IsReadOnly)
      Catch ex As Exception
        Return False
      End Try
    End Get
  End Property

  Protected Friend Overrides ReadOnly Property IsWithEvents() As Boolean
    Get
      Return False
    End Get
  End Property

  Protected Friend Overrides ReadOnly Property ReturnTypeParameter() As ParamInfo
    Get
      Try
        If (m_ReturnTypeParameter Is Nothing) Then _
        m_ReturnTypeParameter = New MethodParameterInfo(Variable.Type, Me)
        Return m_ReturnTypeParameter
      Catch ex As Exception
        Return Nothing
      End Try
    End Get
  End Property

  Protected Friend Overrides Property EndPoint() As EnvDTE.EditPoint
    Get
      Try
        If (m_EndPoint Is Nothing) Then m_EndPoint = MemberElement.EndPoint.CreateEditPoint()
        ' Returns a copy of the cached edit point, so a caller that moves it cannot shift the
        ' stored one. If reading the member's end point throws, the getter returns Nothing. The
        ' setter discards its value.
        Return m_EndPoint.CreateEditPoint()
      Catch : End Try
    End Get
    Set(ByVal value As EnvDTE.EditPoint)
    End Set
  End Property

#End Region '/Properties

#Region "Functions & Procedures"
  Protected Friend Overrides Function GetTypeParamCollection() As TypeParamCollection
    Try
      If (m_TypeParamCollection Is Nothing) Then
        If Not Me.IsGeneric Then
          m_TypeParamCollection = New TypeParamCollection()
        Else
          ' Type parameters are parsed from the declaration text. Any failure caches an empty
          ' collection, so parsing is not retried.
          m_TypeParamCollection = GenericParameterInfo.ParseTypeParams(GetOneLineDeclaration(), Me)
        End If
      End If
      Return m_TypeParamCollection
    Catch ex As Exception
      m_TypeParamCollection = New TypeParamCollection()
      Return m_TypeParamCollection
    End Try
  End Function

  Protected Overrides Function GetDefaultAccessibility() As EnvDTE.vsCMAccess
    Try
      ' Members of an enum default to public and all other fields to private. An exception while
      ' reading ParentKind also gives private.
      If (ParentKind = EnvDTE.vsCMElement.vsCMElementEnum) Then
        Return EnvDTE.vsCMAccess.vsCMAccessPublic
      Else
        Return EnvDTE.vsCMAccess.vsCMAccessPrivate
      End If
    Catch ex As Exception
      Return EnvDTE.vsCMAccess.vsCMAccessPrivate
    End Try
  End Function
#End Region '/Functions & Procedures

End Class
