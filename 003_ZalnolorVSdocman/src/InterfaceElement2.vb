''' <summary>
''' Documents an interface from the code model's DeclaredInterface. GetInherits reads the base
''' interfaces once from DeclaredInterface.Bases. BaseTypeCodeMembers turns that list into the
''' matching entries of the repository's _interfaces, keyed by metadata name. The one-line
''' declaration text, and the generic type parameters parsed from it, are likewise cached after
''' their first successful read.
''' </summary>
Friend Class InterfaceElement2
  Inherits InterfaceElement

#Region "Constructor"
  Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As Zalnolor.VSdocman.Settings.ProjectProfile)
    MyBase.New(repository, projProfile)
  End Sub
#End Region '/Constructor

#Region "Declarations"
  Private m_TypeParamCollection As TypeParamCollection = Nothing
  Private m_BaseTypeCodeMembers As CodeMemberCollection = Nothing
  Private m_OneLineDeclaration As String = Nothing
  Private m_InheritsCollection As TypeArgumentList = Nothing
#End Region '/Declarations

#Region "Properties"
  Protected Friend Overrides Property DteDocComment() As String
    Get
      Return TrimDocTags(DeclaredInterface.DocComment)
    End Get
    Set(ByVal value As String)
      DeclaredInterface.DocComment = WrapInDocTag(value)
    End Set
  End Property

#End Region '/Properties

#Region "Functions & Procedures"
  Protected Friend Overrides Function GetTypeParamCollection() As TypeParamCollection
    Try
      If (m_TypeParamCollection Is Nothing) Then
        If (Me.IsGeneric) Then
          m_TypeParamCollection = GenericParameterInfo.ParseTypeParams(GetOneLineDeclaration(), Me)
        Else
          m_TypeParamCollection = New TypeParamCollection()
        End If
      End If
      Return m_TypeParamCollection
    Catch ex As Exception
      m_TypeParamCollection = New TypeParamCollection()
      Return m_TypeParamCollection
    End Try
  End Function

  Protected Friend Overrides ReadOnly Property BaseTypeCodeMembers() As CodeMemberCollection
    Get
      Dim baseTypeCollection As CodeMemberCollection = Nothing
      Try
        If (m_BaseTypeCodeMembers Is Nothing) Then
          baseTypeCollection = New CodeMemberCollection()
          For Each inheritClass As TypeReference In Me.GetInherits()
            Try
              ' Each base is looked up by its metadata name. A base whose lookup or add throws is
              ' skipped, so this collection can hold fewer entries than GetInherits returns.
              baseTypeCollection.Add(Repository._interfaces(CodeTypeRefInfo.ToMetadataName2(inheritClass.FullName, True)))
            Catch : End Try
          Next
          m_BaseTypeCodeMembers = baseTypeCollection
          Return baseTypeCollection
        Else
          Return m_BaseTypeCodeMembers
        End If
      Catch ex As Exception
      End Try
      ' Reached only when something outside the per-item Try throws. Whatever was built so far, or
      ' Nothing, is returned, and nothing is cached.
      Return baseTypeCollection
    End Get
  End Property

  Protected Friend Overrides Function GetOneLineDeclaration() As String
    Try

      If (m_OneLineDeclaration Is Nothing) Then
        m_OneLineDeclaration = CodeMember2.ReadStatementText(Me.StartPoint, Me)

      End If
      Return m_OneLineDeclaration
    Catch ex As Exception
      ' A failure is not cached, so the next call reads the statement text again.
      Return String.Empty
    End Try
  End Function

  Protected Friend Overrides Function GetInherits() As TypeArgumentList
    Dim col As New TypeArgumentList()
    If (m_InheritsCollection IsNot Nothing) Then Return m_InheritsCollection

    Try
      Dim member As EnvDTE.CodeElement
      For Each member In DeclaredInterface.Bases
        Dim inheritsClass As New CodeTypeRefInfo(member.FullName, Me, Repository)
        col.Add(inheritsClass)
      Next
    Catch

    End Try
    ' Cached even when enumerating Bases threw partway, so later calls keep the partial list.
    m_InheritsCollection = col
    Return col
  End Function

#End Region '/Functions & Procedures

End Class
