' Documents a variable or enum item from the code model's CodeVariable. InitExpression replaces
' the initializer text with the value computed by the shared s_CodeEvaler. For enum items,
' GetOneLineDeclaration rebuilds the declaration from the attributes, the name and that value. The
' start point set from outside, the end point, the type parameter and the declaration are kept in
' fields after first use.
Partial Friend Class VariableElement2
  Inherits FieldDocElement

#Region "Constructor"

  Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As Zalnolor.VSdocman.Settings.ProjectProfile)
    MyBase.New(repository, projProfile)
  End Sub

#End Region '/Constructor

#Region "Declarations"
  Private m_StartPoint As EnvDTE.EditPoint = Nothing
  Private m_InitExpression As String = Nothing
  Private m_ReturnTypeParameter As MethodParameterInfo = Nothing
  Private m_EndPoint As EnvDTE.EditPoint = Nothing
  Private m_OneLineDeclaration As String = Nothing
#End Region '/Declarations

#Region "Properties"
  Protected Friend Overrides Property DteDocComment() As String
    Get
      Return TrimDocTags(CodeVariable.DocComment)
    End Get
    Set(ByVal value As String)
      CodeVariable.DocComment = WrapInDocTag(value)
    End Set
  End Property

  Protected Friend Overrides Property StartPoint() As EnvDTE.EditPoint
    Get
      Dim startPt As EnvDTE.EditPoint = Nothing
      Try
        ' A point stored through the setter takes precedence. Otherwise a new point at the start
        ' of the member's line is made on every call and not stored. On failure the result is
        ' Nothing.
        If (Not (m_StartPoint Is Nothing)) Then Return m_StartPoint
        startPt = MemberElement.StartPoint.CreateEditPoint()
        startPt.StartOfLine()
      Catch : End Try
      Return startPt
    End Get
    Set(ByVal value As EnvDTE.EditPoint)
      ' Stores a copy, so later moves of the caller's point do not affect it.
      m_StartPoint = value.CreateEditPoint()
    End Set
  End Property

  Protected Friend Overrides ReadOnly Property InitExpression() As String
    Get
      Try
        If Not (m_InitExpression Is Nothing) Then Return m_InitExpression
        ' If the code model has no initializer, ToString on Nothing throws. The outer catch then
        ' returns an empty string, and the field stays Nothing, so the next call retries.
        m_InitExpression = CodeVariable.InitExpression.ToString()
        If m_InitExpression IsNot Nothing AndAlso m_InitExpression.Trim().Length > 0 Then
          Dim resultObject As Object = Nothing
          Try
            ' Evaluation compiles C#, so an initializer written in VB-only syntax fails and the
            ' raw text is kept. Examples: 1 << 4 becomes 16, "a" + "b" becomes ab and gets its
            ' quotes back below, and an enum constant becomes its member name.
            resultObject = s_CodeEvaler.EvaluateExpression(CodeVariable.InitExpression.ToString())
          Catch : End Try
          If Not (resultObject Is Nothing) Then
            m_InitExpression = resultObject.ToString()
            If (TypeOf resultObject Is String) Then m_InitExpression = """" & m_InitExpression & """"
          End If
        End If
        Return m_InitExpression
      Catch ex As Exception
        Return String.Empty
      End Try
    End Get
  End Property

  Protected Friend Overrides ReadOnly Property ReturnTypeParameter() As ParamInfo
    Get
      Try
        If (m_ReturnTypeParameter Is Nothing) Then _
        m_ReturnTypeParameter = New MethodParameterInfo(CodeVariable.Type, Me)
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
        ' Returns a copy of the cached end point. The setter ignores its value.
        Return m_EndPoint.CreateEditPoint()
      Catch : End Try
    End Get
    Set(ByVal value As EnvDTE.EditPoint)
    End Set
  End Property

#End Region '/Properties

#Region "Functions & Procedures"
  Protected Overrides Function GetDefaultAccessibility() As EnvDTE.vsCMAccess
    Try
      ' Enum items default to public and other variables to private. An exception while checking
      ' also gives private.
      If (Me.IsEnumItem) Then
        Return EnvDTE.vsCMAccess.vsCMAccessPublic
      Else
        Return EnvDTE.vsCMAccess.vsCMAccessPrivate
      End If
    Catch ex As Exception
      Return EnvDTE.vsCMAccess.vsCMAccessPrivate
    End Try
  End Function

  Protected Friend Overrides Function GetOneLineDeclaration() As String
    Dim sb As String = String.Empty
    Try
      If (Me.m_OneLineDeclaration Is Nothing) Then
        ' Enum items are rebuilt as "[Attr(args)] Name=Value" using the evaluated InitExpression,
        ' e.g. [System.Obsolete("x")] Red=1; an item without a value gives just its name.
        If Not Me.IsEnumItem Then
          m_OneLineDeclaration = MyBase.GetOneLineDeclaration()
        Else
          m_OneLineDeclaration = String.Empty
          If Not (Attributes Is Nothing) Then
            For Each attr As AttributeInfo In Attributes
              Try
                Try
                  m_OneLineDeclaration &= "[" & attr.FullName
                Catch
                  m_OneLineDeclaration &= "[" & attr.Name
                End Try
                m_OneLineDeclaration &= "("
                m_OneLineDeclaration &= attr.Value
                m_OneLineDeclaration &= ")] "
              Catch
              End Try
            Next
          End If
          m_OneLineDeclaration = m_OneLineDeclaration & Name
          Dim initExpr As String = InitExpression
          ' The evaluated value is fetched only while building, and the finished declaration is
          ' cached, so later calls do not evaluate again.
          If Not String.IsNullOrEmpty(initExpr) Then m_OneLineDeclaration = m_OneLineDeclaration & "=" & initExpr
        End If
      End If
      ' If building throws before this point, sb keeps its empty value and that call returns an
      ' empty string.
      sb = m_OneLineDeclaration
    Catch ex As Exception
    End Try
    Return sb
  End Function
#End Region '/Functions & Procedures

End Class '/VariableClass
