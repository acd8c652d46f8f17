' Describes a single parameter (its name, type reference, ByVal/ByRef, Optional, ParamArray,
' default value and attributes) taken from a code-model parameter, a bare type, or raw declaration
' text. `ParseParameters` cuts a member declaration into the text between its outer parentheses.
' It then splits that text with `FindParamEnd` and builds one `ParamInfo` per piece through the
' string constructor, which calls `ParseParamString`. The scanning helpers use 1-based positions
' in the manner of `InStr`, with 0 meaning not found, and `FindMatchingClose` tracks nesting depth
' and skips quoted text. Every public constructor swallows exceptions, so a failed parse leaves
' the field defaults in place.
Imports EnvDTE
Imports EnvDTE80

Friend Class ParamInfo

#Region "Properties"

  Protected _attributes As New List(Of AttributeInfo)
  Friend ReadOnly Property Attributes() As List(Of AttributeInfo)
    Get
      Return _attributes
    End Get
  End Property

  Protected _typeRef As TypeReference
  Public ReadOnly Property TypeRef() As TypeReference
    Get
      Return _typeRef
    End Get
  End Property


  Protected _isOptional As Boolean = False
  Friend ReadOnly Property IsOptional() As Boolean
    Get
      Return _isOptional
    End Get
  End Property

  ''' <summary>
  ''' Defaults to True, so an instance whose parsing failed reports ByVal.
  ''' </summary>
  Protected _isByVal As Boolean = True
  Friend ReadOnly Property IsByVal() As Boolean
    Get
      Return _isByVal
    End Get
  End Property

  Protected _isParamArray As Boolean = False
  Friend ReadOnly Property IsParamArray() As Boolean
    Get
      Return _isParamArray
    End Get
  End Property

  Protected _name As String = String.Empty
  Protected Friend Overridable ReadOnly Property Name() As String
    Get
      Return _name
    End Get
  End Property

  Protected _defaultValue As String = String.Empty
  Friend ReadOnly Property DefaultValue() As String
    Get
      Return _defaultValue
    End Get
  End Property

#End Region 'Properties

  Protected Sub New()
  End Sub


  ''' <summary>
  ''' Each constructor ignores any exception from parsing. The instance then keeps whatever fields
  ''' were set before the failure, and `TypeRef` may stay Nothing.
  ''' </summary>
  Public Sub New(ByVal type As CodeTypeRef, ByVal cm As CodeMember2)
    Try
      Parse(type, cm)
    Catch
    End Try
  End Sub

  Public Sub New(ByVal param As CodeParameter, ByVal cm As CodeMember2)
    Try
      Parse(param, cm)
    Catch
    End Try
  End Sub

  Public Sub New(ByVal paramDeclaration As String, ByVal cm As CodeMember2)
    Try
      ParseParamString(paramDeclaration, cm)
    Catch
    End Try
  End Sub

  ''' <summary>
  ''' Flags and the default value come from the parameter's source text, read between its start and
  ''' end points, while name and type come from the code model. A missing keyword shows as index 0,
  ''' so for example "ByRef x As Integer" makes `_isByVal` False.
  ''' </summary>
  Protected Overridable Sub Parse(ByVal param As CodeParameter, ByVal cm As CodeMember2)
    Dim paramDeclarationString As String = String.Empty
    paramDeclarationString = GetParamDeclarationString(param)

    _attributes = AttributeInfo.ReadAttributes(param.Attributes)

    If Zalnolor.VSdocman.StringHelper.IndexOfOutsideQuotes(paramDeclarationString, "ByRef ", 1) = 0 Then
      _isByVal = True
    Else
      _isByVal = False
    End If

    If Zalnolor.VSdocman.StringHelper.IndexOfOutsideQuotes(paramDeclarationString, "Optional ", 1) = 0 Then
      _isOptional = False
    Else
      _isOptional = True
    End If

    If Zalnolor.VSdocman.StringHelper.IndexOfOutsideQuotes(paramDeclarationString, "ParamArray ", 1) = 0 Then
      _isParamArray = False
    Else
      _isParamArray = True
    End If

    _typeRef = New TypeReference(param.Type, cm, cm.Repository)
    _name = param.Name

    Dim pos As Integer
    ' Everything after the first "= " outside quotes, trimmed, is the default value. For "Optional
    ' x As Integer = 5" this gives "5".
    pos = Zalnolor.VSdocman.StringHelper.IndexOfOutsideQuotes(paramDeclarationString, "= ", 1)
    If pos <> 0 Then
      _defaultValue = Mid(paramDeclarationString, pos + 2)
      _defaultValue = Trim(_defaultValue)
    Else
      _defaultValue = String.Empty
    End If

    ' A ParamArray parameter is always reported as optional, even without the Optional keyword.
    If IsParamArray Then _isOptional = True
  End Sub

  Protected Overridable Function GetParamDeclarationString(ByVal param As CodeParameter) As String
    Dim res As String = String.Empty
    Try
      Dim startPoint As EditPoint = param.StartPoint.CreateEditPoint()
      Dim endPoint As EditPoint = param.EndPoint.CreateEditPoint()

      res = startPoint.GetText(endPoint)
      res = Zalnolor.VSdocman.CodeMember2.JoinLines(res, vbCrLf, startPoint.DTE.Version)
    Catch
    End Try
    Return res
  End Function

  ''' <summary>
  ''' Used for a parameter known only by its type: it has no name or default, and all modifier flags
  ''' are reset.
  ''' </summary>
  Protected Overridable Sub Parse(ByVal type As CodeTypeRef, ByVal cm As CodeMember2)
    _isByVal = True
    _isOptional = False
    _isParamArray = False
    _typeRef = New TypeReference(type, cm, cm.Repository)
    _name = String.Empty
    _defaultValue = String.Empty
  End Sub

  ''' <summary>
  ''' Returns the 1-based position of the ')' matching the first '(', or 0 if it is unbalanced. For
  ''' "Sub F(a As Integer)" the '(' is at 6 and the result is 19.
  ''' </summary>
  Protected Shared Function GetParamListEnd(ByVal declaration As String) As Integer
    Dim openPos As Integer = InStr(1, declaration, "(")
    Return FindMatchingClose(declaration, openPos + 1, "("c, ")"c)
  End Function

  ''' <summary>
  ''' `startPos` is the 1-based position just after an opening char that is already counted (depth
  ''' 1). The result is the 1-based position of the close that brings depth to 0, or 0 if the text
  ''' ends first.
  ''' </summary>
  Protected Shared Function FindMatchingClose(ByVal text As String, _
   ByVal startPos As Integer, ByVal openChar As Char, ByVal closeChar As Char) As Integer

    Dim depth As Integer = 1
    Dim pos As Integer = startPos - 1
    Dim section As Integer

    Do
      section = 0
      Dim c As Char = text.Chars(pos)
      If c = closeChar Then
        section = pos + 1
        depth -= 1
      Else
        If c = openChar Then
          depth += 1
        Else
          If c = """"c Then
            ' Quoted strings are jumped over with `FindClosingQuote`, so brackets inside string
            ' literals do not change the depth.
            pos = Zalnolor.VSdocman.StringHelper.FindClosingQuote(text, pos + 1) - 1
          End If
        End If
      End If
      pos += 1
    Loop While depth > 0 And pos < text.Length
    If depth > 0 Then section = 0
    Return section
  End Function

  ''' <summary>
  ''' Leading attributes are skipped first so the '(' found belongs to the parameter list. For "Sub
  ''' F(a, b)" the list text is "a, b", split into "a" and "b". If an exception occurs, the
  ''' parameters parsed so far are returned.
  ''' </summary>
  Friend Shared Function ParseParameters(ByVal declaration As String, _
      ByVal member As CodeMember2) As MemberEntryCollection

    Dim params As MemberEntryCollection = Nothing
    Try
      params = New MemberEntryCollection()
      declaration = Zalnolor.VSdocman.AttributeInfo2.SkipLeadingAttributes(declaration)
      Dim startPos As Integer = InStr(1, declaration, "(") + 1
      Dim endPos As Integer = GetParamListEnd(declaration) - 1
      Dim paramsStr As String = Left(declaration, endPos)
      paramsStr = Mid(paramsStr, startPos)

      While paramsStr <> String.Empty
        endPos = FindParamEnd(paramsStr, 1)
        Dim newParam As ParamInfo = _
         New ParamInfo(Left(paramsStr, endPos), member)
        ' Skips the parameter plus the two characters of the ", " separator. Past the end, `Mid`
        ' yields an empty string and the loop stops.
        paramsStr = Mid(paramsStr, endPos + 2)
        params.Add(newParam)
      End While
    Catch
    End Try
    Return params
  End Function

  ''' <summary>
  ''' Parses text such as "Optional ByVal x As Integer = 5". It reads the modifiers, then the type
  ''' after " As ", then the name as the first word left after the modifiers, then the default after
  ''' "= ".
  ''' </summary>
  Protected Overridable Sub ParseParamString(ByVal paramDeclaration As String, ByVal cm As CodeMember2)
    _attributes = Zalnolor.VSdocman.AttributeInfo2.ParseAttributes(paramDeclaration)
    paramDeclaration = Zalnolor.VSdocman.AttributeInfo2.SkipLeadingAttributes(paramDeclaration)
    paramDeclaration = paramDeclaration.Trim()

    Dim byValUsed As Boolean = False

    ' `byValUsed` records that a six-character passing keyword is present. "ByVal " and "ByRef "
    ' have the same length, so skipping `Len("ByVal ")` later strips either one.
    If Zalnolor.VSdocman.StringHelper.IndexOfOutsideQuotes(paramDeclaration, "ByVal ", 1) <> 0 Then byValUsed = True
    If Zalnolor.VSdocman.StringHelper.IndexOfOutsideQuotes(paramDeclaration, "ByRef ", 1) = 0 Then
      _isByVal = True
    Else
      _isByVal = False
      byValUsed = True
    End If
    If Zalnolor.VSdocman.StringHelper.IndexOfOutsideQuotes(paramDeclaration, "Optional ", 1) = 0 Then
      _isOptional = False
    Else
      _isOptional = True
    End If
    If Zalnolor.VSdocman.StringHelper.IndexOfOutsideQuotes(paramDeclaration, "ParamArray ", 1) = 0 Then
      _isParamArray = False
    Else
      _isParamArray = True
    End If

    '' GET TYPE STRING
    Dim typeString As String
    ' For "x As Integer = 5", " As " is at 2, so the type starts at 6. `FindEndOfTypeName` returns
    ' 12 and the type is "Integer".
    Dim pos As Integer = Zalnolor.VSdocman.StringHelper.IndexOfOutsideQuotes(paramDeclaration, " As ", 1)
    Dim typeEnd As Integer
    If pos <> 0 Then
      pos += 4
      typeEnd = FindEndOfTypeName(paramDeclaration, pos)
      If typeEnd = 0 Then
        typeString = Mid(paramDeclaration, pos)
      Else
        typeString = Left(paramDeclaration, typeEnd)
        typeString = Mid(typeString, pos)
        ' For "x As New Foo" the first word is "New", so the type is taken from the next word
        ' instead, giving "Foo".
        If typeString.Equals("New") Then
          pos = typeEnd + 2
          typeEnd = Zalnolor.VSdocman.StringHelper.IndexOfOutsideQuotes(paramDeclaration, " ", pos)
          If typeEnd = 0 Then
            typeString = Mid(paramDeclaration, pos)
          Else
            typeString = Left(paramDeclaration, typeEnd - 1)
            typeString = Mid(typeString, pos)
          End If
        End If
      End If
      typeString = Trim(typeString)
    Else
      ' With no As clause the type is "Object", which a type character on the name may still
      ' refine below.
      typeString = "Object"
    End If

    ' The modifier prefix is removed by adding up the lengths of the keywords found, so they are
    ' expected to lead the text, each followed by one space.
    pos = 1
    If _isOptional Then pos += Len("Optional ")
    If byValUsed Then pos += Len("ByVal ")
    If _isParamArray Then pos += Len("ParamArray ")

    paramDeclaration = Mid(paramDeclaration, pos)
    paramDeclaration = LTrim(paramDeclaration)

    '' GET NAME STRING
    pos = 1
    typeEnd = Zalnolor.VSdocman.StringHelper.IndexOfOutsideQuotes(paramDeclaration, " ", 1)
    If typeEnd = 0 Then
      _name = Mid(paramDeclaration, pos)
    Else
      _name = Left(paramDeclaration, typeEnd - 1)
      _name = Mid(_name, pos)
    End If

    ' An array suffix on the name moves to the type: "arr() As Integer" gives the name "arr" and
    ' the type "Integer()".
    Dim typeCharPos As Integer = InStr(_name, "(")
    If typeCharPos > 0 Then
      typeString += Mid(_name, typeCharPos)
      _name = Left(_name, typeCharPos - 1)
    End If

    ' A trailing type character is removed from the name. If no As clause gave a type, it sets the
    ' type, e.g. "count%" becomes `Integer`. An empty name throws here, and the constructor
    ' swallows it.
    Select Case _name(_name.Length - 1)
      Case "!"c
        _name = Left(Me.Name, Len(Name) - 1)
        If typeString.Equals("Object") Then typeString = "Single"
      Case "#"c
        _name = Left(Me.Name, Len(Name) - 1)
        If typeString.Equals("Object") Then typeString = "Double"
      Case "$"c
        _name = Left(Me.Name, Len(Name) - 1)
        If typeString.Equals("Object") Then typeString = "String"
      Case "%"c
        _name = Left(Me.Name, Len(Name) - 1)
        If typeString.Equals("Object") Then typeString = "Integer"
      Case "&"c
        _name = Left(Me.Name, Len(Name) - 1)
        If typeString.Equals("Object") Then typeString = "Long"
      Case "@"c
        _name = Left(Me.Name, Len(Name) - 1)
        If typeString.Equals("Object") Then typeString = "Decimal"
    End Select


    _typeRef = New TypeReference(typeString, cm, cm.Repository)

    pos = Zalnolor.VSdocman.StringHelper.IndexOfOutsideQuotes(paramDeclaration, "= ", 1)
    If pos <> 0 Then
      _defaultValue = Mid(paramDeclaration, pos + 2)
      _defaultValue = Trim(_defaultValue)
    Else
      _defaultValue = String.Empty
    End If

    If IsParamArray Then _isOptional = True
  End Sub

  ''' <summary>
  ''' Returns the 1-based position of the type name's last character. A generic "(Of " that starts
  ''' before the next space extends the name to its matching ')'. The result is 0 only when that
  ''' generic is unbalanced.
  ''' </summary>
  Protected Overridable Function FindEndOfTypeName(ByVal line As String, ByVal typeStart As Integer) As Integer
    Dim spaceIdx As Integer = Zalnolor.VSdocman.StringHelper.IndexOfOutsideQuotes(line, " ", typeStart)
    Dim ofIndex As Integer = Zalnolor.VSdocman.StringHelper.IndexOfOutsideQuotes(line, "(Of ", typeStart)

    If ofIndex > 0 And ofIndex < spaceIdx Then
      spaceIdx = FindMatchingClose(line, ofIndex + 1, "("c, ")"c)
      Return spaceIdx
    End If

    If spaceIdx > 0 Then Return spaceIdx - 1
    Return line.Length
  End Function

  ''' <summary>
  ''' Returns the length of the first parameter in `text`. The search starts past any leading
  ''' attribute block, so commas inside attribute arguments are not taken as separators. A "(Of "
  ''' before the next ", " makes the parameter end at that generic's closing ')'. With no separator,
  ''' the whole text is one parameter.
  ''' </summary>
  Protected Shared Function FindParamEnd(ByVal text As String, ByVal startPos As Integer) As Integer
    startPos += Zalnolor.VSdocman.AttributeInfo2.GetLeadingAttributes(text).Length
    Dim endPos As Integer = Zalnolor.VSdocman.StringHelper.IndexOfOutsideQuotes(text, ", ", startPos)
    Dim ofIndex As Integer = Zalnolor.VSdocman.StringHelper.IndexOfOutsideQuotes(text, "(Of ", startPos)

    If ofIndex > 0 And ofIndex < endPos Then
      endPos = FindMatchingClose(text, ofIndex + 1, "("c, ")"c)
    Else
      If endPos > 0 Then
        Return endPos - 1
      End If
      Return text.Length
    End If

    Return endPos
  End Function

End Class
