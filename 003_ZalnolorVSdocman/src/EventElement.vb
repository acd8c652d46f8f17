''' <summary>
''' Adapts an EnvDTE80.CodeEvent from the Visual Studio code model to the documentation API of its
''' base class. Each read casts MemberElement to CodeEvent inside a Try, so a failed cast or COM
''' call becomes Nothing, False or a fallback value instead of an exception. The return type, shared
''' flag and accessibility are read once and kept in fields. Parameters, implemented members and the
''' cref parameter list are always empty for events.
''' </summary>
Friend Class EventElement
  Inherits EventMember

#Region "Constructor"
  Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As Zalnolor.VSdocman.Settings.ProjectProfile)
    MyBase.New(repository, projProfile)
  End Sub
#End Region

#Region "Declarations"
  Private m_ReturnTypeParameter As ParamInfo = Nothing
  ''' <summary>
  ''' TriState.True marks a value that has not been read yet. CInt(True) is -1, the same value as
  ''' TriState.True, so a shared event is read again on every call. A non-shared event is stored as
  ''' TriState.False (0) and kept.
  ''' </summary>
  Private m_IsShared As TriState = TriState.True
  ''' <summary>
  ''' vsCMAccessAssemblyOrFamily serves as the not-yet-read marker. An event whose real access is
  ''' that value is therefore looked up on every call.
  ''' </summary>
  Private m_Accessibility As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily
#End Region '/Declarations

#Region "Properties"
  Protected Friend Overrides Property DteDocComment() As String
    Get
      Return TrimDocTags(CodeEventElement.DocComment)
    End Get
    Set(ByVal value As String)
      CodeEventElement.DocComment = WrapInDocTag(value)
    End Set
  End Property

  Protected Friend Overrides ReadOnly Property ReturnTypeParameter() As ParamInfo
    Get
      Try
        ' Built on first use. If construction throws, the field stays Nothing and the next call
        ' tries again.
        If (m_ReturnTypeParameter Is Nothing) Then _
        m_ReturnTypeParameter = New MethodParameterInfo(RealMemberType, Me)
        Return m_ReturnTypeParameter
      Catch ex As Exception
        Return Nothing
      End Try
    End Get
  End Property

  Protected Overrides ReadOnly Property RealMemberType() As EnvDTE.CodeTypeRef
    Get
      Try
        Return CType(MemberElement, EnvDTE80.CodeEvent).Type
      Catch ex As Exception
        Return Nothing
      End Try
    End Get
  End Property

  Protected Overrides ReadOnly Property RealMemberAttributes() As EnvDTE.CodeElements
    Get
      Try
        Return CType(MemberElement, EnvDTE80.CodeEvent).Attributes
      Catch ex As Exception
        Return Nothing
      End Try
    End Get
  End Property

  Protected Friend Overrides ReadOnly Property IsShared() As Boolean
    Get
      Try
        If (m_IsShared = TriState.True) Then
          Dim isSharedValue As Boolean = False
          Try
            isSharedValue = CType(MemberElement, EnvDTE80.CodeEvent).IsShared
          Catch
          End Try
          m_IsShared = CType(CInt(isSharedValue), TriState)
        End If
        Return CBool(m_IsShared)
      Catch ex As Exception
        Return False
      End Try
    End Get
  End Property

  Protected Friend Overrides ReadOnly Property Accessibility() As EnvDTE.vsCMAccess
    Get
      If (m_Accessibility = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily) Then
        Dim access As EnvDTE.vsCMAccess
        Try
          access = CType(MemberElement, EnvDTE80.CodeEvent).Access
        Catch ex As Exception
          access = EnvDTE.vsCMAccess.vsCMAccessDefault
        End Try
        ' Default access, and a failed read, are resolved through GetDefaultAccessibility, so the
        ' cached value then comes from the subclass instead of the code model.
        If (access <> EnvDTE.vsCMAccess.vsCMAccessDefault) Then
          m_Accessibility = access
        Else
          m_Accessibility = GetDefaultAccessibility()
        End If
      End If
      Return m_Accessibility
    End Get
  End Property

  Protected Overrides ReadOnly Property RealMemberParent() As Object
    Get
      Try
        Return CType(MemberElement, EnvDTE80.CodeEvent).Parent
      Catch ex As Exception
        Return Nothing
      End Try
    End Get
  End Property

  Protected Overrides ReadOnly Property RealMemberParameters() As EnvDTE.CodeElements
    Get
      Try
        ' No parameter elements are exposed for events, so callers get Nothing, the same as after
        ' a failed read.
        Return Nothing
      Catch ex As Exception
        Return Nothing
      End Try
    End Get
  End Property
#End Region '/Properties

#Region "Functions & Procedures"
  Protected Friend Overrides Function GetImplements() As EntryCollection
    Return New EntryCollection()
  End Function
  Protected Friend Overrides Function GetCrefParamList() As String
    Return String.Empty
  End Function
  Protected Friend Overrides Function GetParamCollection() As MemberEntryCollection
    Return New MemberEntryCollection()
  End Function
#End Region '/Functions & Procedures

End Class
