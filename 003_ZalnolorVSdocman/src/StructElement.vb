''' <summary>
''' Documents a structure from the code model's CodeStruct, adding its implemented interfaces,
''' generic type parameters, one-line declaration and default accessibility. Each collection or
''' string is computed on first use and stored in a field. A failed collection read caches an empty
''' collection. A failed declaration read returns an empty string without caching it.
''' </summary>
Friend Class StructElement
  Inherits StructureDocElement

#Region "Constructor"

  Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As Zalnolor.VSdocman.Settings.ProjectProfile)
    MyBase.New(repository, projProfile)
  End Sub
#End Region '/Constructor

#Region "Declarations"
  ' Collections
  Private m_ImplementedInterfaces As TypeArgumentList
  Private m_TypeParamCollection As TypeParamCollection = Nothing
  ' Others
  Private m_OneLineDeclaration As String = Nothing
#End Region '/Declarations

#Region "Properties"
  Protected Friend Overrides Property DteDocComment() As String
    Get
      Return TrimDocTags(CodeStruct.DocComment)
    End Get
    Set(ByVal value As String)
      CodeStruct.DocComment = WrapInDocTag(value)
    End Set
  End Property

  '' Returns implemented interfaces collection (BaseInterface(i) items)
  Protected Friend Overrides ReadOnly Property ImplementedInterfaces() As TypeArgumentList
    Get
      Try
        If m_ImplementedInterfaces Is Nothing Then
          Dim implIntCol As New TypeArgumentList()
          ' Each implemented interface becomes a CodeTypeRefInfo, built from its full name and
          ' bound to this element and the repository.
          For Each member As EnvDTE.CodeElement In CodeStruct.ImplementedInterfaces
            Dim inheritClass As New CodeTypeRefInfo(member.FullName, Me, Repository)
            implIntCol.Add(inheritClass)
          Next
          m_ImplementedInterfaces = implIntCol
        End If
        Return m_ImplementedInterfaces
      Catch ex As Exception
        ' An empty list is cached on failure, so the code model is not queried again.
        m_ImplementedInterfaces = New TypeArgumentList()
        Return m_ImplementedInterfaces
      End Try
    End Get
  End Property

#End Region '/Properties

#Region "Functions & Procedures"

  Protected Friend Overrides Function GetTypeParamCollection() As TypeParamCollection
    Try
      If (m_TypeParamCollection Is Nothing) Then
        If Not Me.IsGeneric Then
          m_TypeParamCollection = New TypeParamCollection()
        Else
          ' Parsing uses the cached declaration text, so the source statement is read only once
          ' for both.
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
    ' A nested structure defaults to private and a top-level one to project (Friend) access.
    If Me.IsNested Then Return EnvDTE.vsCMAccess.vsCMAccessPrivate
    Return EnvDTE.vsCMAccess.vsCMAccessProject
  End Function

  Protected Friend Overrides Function GetOneLineDeclaration() As String
    Try
      If (m_OneLineDeclaration Is Nothing) Then m_OneLineDeclaration = CodeMember2.ReadStatementText(Me.StartPoint, Me)
      Return m_OneLineDeclaration
    Catch ex As Exception
      Return String.Empty
    End Try
  End Function

#End Region '/Functions & Procedures

End Class
