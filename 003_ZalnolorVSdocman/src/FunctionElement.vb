''' <summary>
''' Documents a method from the code model's CodeFunction, including P/Invoke details taken from its
''' DllImport attribute. DllImportArguments fetches the attribute's argument text once. Alias,
''' Library and TextConversion each split that text on commas and pick out their own part, so they
''' rely on it staying in source form. Each property caches its result in a field that starts as
''' Nothing, or as TextConversionMode.Unknown. Most of them swallow exceptions and fall back to an
''' empty or default value.
''' </summary>
Friend Class FunctionElement
  Inherits MethodDocumentation

#Region "Constructor"
  Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As Zalnolor.VSdocman.Settings.ProjectProfile)
    MyBase.New(repository, projProfile)
  End Sub
#End Region

#Region "Declarations"
  Private m_DllImportArguments As String = Nothing
  Private m_Alias As String = Nothing
  Private m_Library As String = Nothing
  Private m_TextConversion As TextConversionMode = TextConversionMode.Unknown
  Private m_ReturnTypeParameter As MethodParameterInfo = Nothing
  Private m_DeclarationWithoutParams As String = Nothing
  Private m_UniqueCrefId As String = Nothing
  Private m_ParamCollection As MemberEntryCollection = Nothing

#End Region '/Declarations

#Region "Properties"
  Protected Friend Overrides Property DteDocComment() As String
    Get
      Return TrimDocTags(CodeFunctionElement.DocComment)
    End Get
    Set(ByVal value As String)
      CodeFunctionElement.DocComment = WrapInDocTag(value)
    End Set
  End Property

  '' Returns the arguments of the DllImport attribute
  Friend ReadOnly Property DllImportArguments() As String
    Get
      Try
        If m_DllImportArguments Is Nothing Then
          ' Set to empty before the lookup. A function without DllImport is then cached as empty,
          ' and the dependent properties see an empty string, not Nothing.
          m_DllImportArguments = String.Empty
          Dim attr As AttributeInfo = FindAttribute("System.Runtime.InteropServices.DllImportAttribute")
          If Not (attr Is Nothing) Then
            Dim attrStr As String = attr.Value
            If (attrStr.Length = 0) Then m_DllImportArguments = String.Empty _
            Else m_DllImportArguments = attrStr
          End If
        End If
        Return m_DllImportArguments
      Catch ex As Exception
        m_DllImportArguments = String.Empty
        Return String.Empty
      End Try
    End Get
  End Property

  '' Returns Alias property of DllImportAttribute
  Protected Friend Overrides ReadOnly Property [Alias]() As String
    Get
      Try
        If (m_Alias Is Nothing) Then
          m_Alias = String.Empty
          Dim attrStr As String = DllImportArguments
          ' Example: for "user32.dll", EntryPoint:="MessageBoxW", the second piece holds an =
          ' (from :=). The text after it is "MessageBoxW" with its quotes, and dropping the first
          ' and last character gives MessageBoxW. Only the first EntryPoint piece is used.
          For Each param As String In attrStr.Split(",")
            param = param.Trim()
            If param.StartsWith("EntryPoint") Then
              Dim equPos As Integer = param.IndexOf("="c)
              If equPos >= 0 Then
                m_Alias = param.Substring(equPos + 1).Trim()
                m_Alias = m_Alias.Substring(1, m_Alias.Length - 2)
              End If
              Exit For
            End If
          Next
        End If
        Return m_Alias
      Catch ex As Exception
        Return m_Alias
      End Try
    End Get
  End Property

  '' Returns Library property of DllImportAttribute
  Protected Friend Overrides ReadOnly Property Library() As String
    Get
      Try
        If (m_Library Is Nothing) Then
          m_Library = String.Empty
          Dim params() As String = DllImportArguments.Split(",")
          Dim dllName As String = params(0)
          dllName = dllName.Trim()
          ' The first argument is taken as the quoted library name, and its outer characters are
          ' cut, so "kernel32" becomes kernel32. Without DllImport the piece is empty, Substring
          ' throws, and the catch returns the empty string set just above.
          m_Library = dllName.Substring(1, dllName.Length - 2)
        End If
        Return m_Library
      Catch ex As Exception
        Return m_Library
      End Try
    End Get
  End Property


  Protected Friend Overrides ReadOnly Property TextConversion() As TextConversionMode
    Get
      Try
        If (m_TextConversion = TextConversionMode.Unknown) Then
          ' Auto is kept when there is no CharSet argument or its value ends in neither Unicode
          ' nor Ansi. EndsWith lets both CharSet:=CharSet.Ansi and a fully qualified enum name
          ' match.
          m_TextConversion = TextConversionMode.Auto
          For Each param As String In DllImportArguments.Split(",")
            param = param.Trim()
            If param.StartsWith("CharSet") Then
              Dim equPos As Integer = param.IndexOf("="c)
              If equPos >= 0 Then
                param = param.Substring(equPos + 1).Trim()
                Select Case True
                  Case param.EndsWith("Unicode")
                    m_TextConversion = TextConversionMode.Unicode
                  Case param.EndsWith("Ansi")
                    m_TextConversion = TextConversionMode.Ansi
                End Select
              End If
              Exit For
            End If
          Next
        End If
        Return m_TextConversion
      Catch ex As Exception
        Return m_TextConversion
      End Try
    End Get
  End Property

  Protected Friend Overrides ReadOnly Property ReturnTypeParameter() As ParamInfo
    Get
      Try
        If (m_ReturnTypeParameter Is Nothing) Then _
        m_ReturnTypeParameter = New MethodParameterInfo(CodeFunctionElement.Type, Me)
        Return m_ReturnTypeParameter
      Catch ex As Exception
        Return Nothing
      End Try
    End Get
  End Property

  Protected Friend Overrides ReadOnly Property DeclarationWithoutParams() As String
    Get
      Try
        If (m_DeclarationWithoutParams Is Nothing) Then
          m_DeclarationWithoutParams = GetOneLineDeclaration()
          m_DeclarationWithoutParams = StringHelper.CollapseWhitespace(m_DeclarationWithoutParams)
          ' Strips each leading attribute block in turn. A closing-bracket position of zero or
          ' less ends the loop, so an unmatched [ cannot keep it running.
          While m_DeclarationWithoutParams.StartsWith("[")
            Dim rightBracketPos As Integer = StringHelper.IndexOfOutsideQuotes(m_DeclarationWithoutParams, "]", 1)
            If (rightBracketPos <= 0) Then Exit While
            m_DeclarationWithoutParams = Mid(m_DeclarationWithoutParams, rightBracketPos + 1).TrimStart()
          End While
          Dim openBracketPos As Integer = m_DeclarationWithoutParams.IndexOf("("c)
          ' Cuts at the first (, so Public Function Foo(ByVal x As Integer) As Integer becomes
          ' Public Function Foo. A ( at index 0 is left alone.
          If (openBracketPos > 0) Then m_DeclarationWithoutParams = m_DeclarationWithoutParams.Substring(0, openBracketPos).Trim()
        End If
        Return m_DeclarationWithoutParams
      Catch ex As Exception
        Return String.Empty
      End Try
    End Get
  End Property


  Protected Friend Overrides ReadOnly Property UniqueCrefId() As String
    Get
      Try
        If m_UniqueCrefId Is Nothing Then
          ' The metadata name of the function followed by its cref parameter list. If building it
          ' throws, the field stays Nothing and Nothing is returned, so the next call tries again.
          m_UniqueCrefId = CodeTypeRefInfo.ToMetadataName2(FullName, False) & GetCrefParamList()
        End If
      Catch ex As Exception
      End Try
      Return m_UniqueCrefId

    End Get
  End Property

#End Region '/Properties

#Region "Functions & Procedures"
  Protected Friend Overrides Function GetParamCollection() As MemberEntryCollection
    ' There is no Try here, so a code-model failure reaches the caller and nothing is cached.
    If (m_ParamCollection IsNot Nothing) Then Return m_ParamCollection
    Dim col As New MemberEntryCollection()
    Dim member As EnvDTE.CodeElement
    For Each member In CodeFunctionElement.Parameters
      Dim param As ParamInfo = New MethodParameterInfo(CType(member, EnvDTE.CodeParameter), Me)
      col.Add(param)
    Next
    m_ParamCollection = col
    Return col
  End Function


  Protected Overrides Function GetDefaultAccessibility() As EnvDTE.vsCMAccess
    Return EnvDTE.vsCMAccess.vsCMAccessPrivate
  End Function

#End Region '/Functions & Procedures

End Class
