''' <summary>
''' A parameter of a C# method or indexer, built from an EnvDTE CodeParameter, a bare CodeTypeRef or
''' declaration text.
''' </summary>
Friend Class MethodParameterInfo
    Inherits ParamInfo

#Region "Private variables"

    ' Determines whether parameter is a "this" parameter of an extension method
    Private m_isThis As Boolean = False
    ' Determines whether parameter is of out type parameter
    Private m_isOut As Boolean = False

#End Region

#Region "Properties"

    ' Determines whether parameter is a "this" parameter of an extension method
    Friend ReadOnly Property IsThis() As Boolean
        Get
            Return m_isThis
        End Get
    End Property

    Friend ReadOnly Property IsOut() As Boolean
        Get
            Return m_isOut
        End Get
    End Property

#End Region

#Region "Constructors"

    Protected Sub New()
        MyBase.New()
    End Sub

    Sub New(ByVal type As EnvDTE.CodeTypeRef, ByVal cm As CodeMember2)
        MyBase.New()

        ' Parse failures are swallowed, leaving whatever fields were set before the error.
        Try
            Parse(type, cm)
        Catch

        End Try
    End Sub

    Sub New(ByVal param As EnvDTE.CodeParameter, ByVal cm As CodeMember2)
        MyBase.New()

        Try
            Parse(param, cm)
        Catch

        End Try
    End Sub

    Sub New(ByVal paramDeclaration As String, ByVal cm As CodeMember2)
        MyBase.New(paramDeclaration, cm)

    End Sub

#End Region

#Region "Parsing support"

    Protected Overrides Sub Parse(ByVal param As EnvDTE.CodeParameter, _
        ByVal cm As CodeMember2)

        ' Get declaration string directly from source
        Dim paramDecl As String = String.Empty
        paramDecl = GetParamDeclarationString(param)
        ' 11-02-2010: Get also attributes
        _attributes = AttributeInfo.ReadAttributes(param.Attributes)
        ' 27-01-2006: Check for parameter type by out of ref
        If StringHelper.IndexOfOutsideQuotes(paramDecl, "ref ", 1) = 0 Then
            If StringHelper.IndexOfOutsideQuotes(paramDecl, "out ", 1) <> 0 Then
                _isByVal = False
                m_isOut = True
            Else
                _isByVal = True
            End If
        Else
            _isByVal = False
        End If

        If StringHelper.IndexOfOutsideQuotes(paramDecl, "=", 1) = 0 Then
            _isOptional = False
        Else
            _isOptional = True
        End If

        ' 20-12-2006: Read also "params" keyword
        If StringHelper.IndexOfOutsideQuotes(paramDecl, "params ", 1) Then
            _isParamArray = True
        Else
            _isParamArray = False
        End If

        ' 18-01-2006: C# "this" extension method fix
        If paramDecl.StartsWith("this") Then
            ' Must set "IsThis" flag
            m_isThis = True
        End If

        ' Create type reference from type
        _typeRef = New CodeTypeRefInfo(param.Type, cm, cm.Repository)

        ' Get parameter name
        _name = param.Name

        ' Get default value from parameter declaration (working bug workaround)
        Dim p As Integer = StringHelper.IndexOfOutsideQuotes(paramDecl, "=", 1)
        ' This uses the same Integer-to-Boolean test. The default is the trimmed text after the
        ' first "=" outside quotes, so "int x = 5" gives "5".
        If p Then
            _defaultValue = Mid(paramDecl, p + 1)
            _defaultValue = Trim(_defaultValue)
        Else
            _defaultValue = String.Empty
        End If

        ' 13-07-2008: Set parameter array flag
        If IsParamArray Then
            ' Placed last so it overrides the "=" check above.
            _isOptional = True   ' array parameter is always optional
        End If
    End Sub

    ' Gets param declaration string from CodeParameter without default value!
    Protected Overloads Overrides Function GetParamDeclarationString( _
        ByVal param As EnvDTE.CodeParameter) As String

        Dim paramDecl As String = String.Empty

        Try
            ' 11-02-2010: Added attributes here
            Dim sPoint As EnvDTE.EditPoint
            ' With attributes present, reading starts after the attribute that ends last, so
            ' attribute text stays out of the declaration.
            If (param.Attributes IsNot Nothing AndAlso param.Attributes.Count > 0) Then
                ' There are some attributes defined
                sPoint = param.StartPoint.CreateEditPoint
                For Each attr As EnvDTE.CodeAttribute In param.Attributes
                    If attr.EndPoint.GreaterThan(sPoint) Then
                        sPoint.MoveToAbsoluteOffset(attr.EndPoint.AbsoluteCharOffset)
                    End If
                Next
                sPoint.CharRight()

            Else
                ' No attribute defined
                sPoint = param.StartPoint.CreateEditPoint
            End If

            Dim ePoint As EnvDTE.EditPoint = param.EndPoint.CreateEditPoint
            paramDecl = sPoint.GetText(ePoint).Trim()
            ' Collapsing whitespace lets the keyword searches match single spaces, as in "ref ".
            paramDecl = StringHelper.CollapseWhitespace(paramDecl)
        Catch

        End Try

        ' A failure returns an empty string, which Parse reads as a by-value, non-optional
        ' parameter without a default.
        Return paramDecl
    End Function  ' GetParamDeclarationString()

    ' Parse simplified parameter
    Protected Overrides Sub Parse(ByVal type As EnvDTE.CodeTypeRef, ByVal cm As CodeMember2)
        ' Type-only parameter: no name, no default, passed by value.
        _isByVal = True
        _isOptional = False
        Me._isParamArray = False

        _typeRef = New CodeTypeRefInfo(type, cm, cm.Repository)
        _name = String.Empty
        _defaultValue = String.Empty
    End Sub

    ' Finds the closing bracket that matches the first opening bracket
    Protected Shared Function FindMatchingBracket(ByVal text As String, _
        ByVal openChar As Char, ByVal closeChar As Char) As Integer

        ' start is the 1-based position of the first openChar, or 0 when it is absent. Callers
        ' treat the result as the 1-based position of the closing character.
        Dim start As Integer = InStr(1, text, openChar)
        Return ParamInfo.FindMatchingClose(text, start + 1, openChar, closeChar)
    End Function

    ' Parses parameter list
    Friend Shared Function ParseParamList(ByVal str As String, _
        ByVal cm As CodeMember2) As MemberEntryCollection

        Dim params As MemberEntryCollection = Nothing
        Try
            str = StringHelper.CollapseWhitespace(str)
            params = New MemberEntryCollection
            Dim paramList As String
            Dim e As Integer
            Dim param As MethodParameterInfo
            Dim openChar As Char
            Dim closeChar As Char

            ' 09-02-2011: Added while loop to skip useless attribute definitions (e.g. sub Test([MyAttr("WhizBang", Size:=100, Frob:=True)] a As Integer) )
            While str.StartsWith("[")
                Dim p As Integer = StringHelper.IndexOfOutsideQuotes(str, "]", 1)
                If p <= 0 Then Exit While
                str = Mid(str, p + 1).TrimStart()
            End While

            ' 18-01-2007: Parse indexer parameters (this)
            Dim t As Integer
            If TypeOf (cm) Is PropertyMember Then
                ' Indexers declare parameters inside "this[...]", with or without a space before
                ' the bracket.
                t = InStr(1, str, " this[")
                If t <= 0 Then
                    t = InStr(1, str, " this [")
                    If t > 0 Then
                        ' t then points at the first character inside the brackets. For "int
                        ' this[int i]", the match at 4 gives 10.
                        t += 7 ' " this [" length
                    End If

                Else
                    t += 6  ' " this[" length
                End If
                ' An indexer without "this[" has nothing to parse and returns the empty
                ' collection.
                If t = 0 Then
                    ' Nothing to parse
                    Exit Try
                End If
                openChar = "["c
                closeChar = "]"c
            Else
                ' With no "(", InStr gives 0 and t becomes 1.
                t = InStr(1, str, "(") + 1
                openChar = "("c
                closeChar = ")"c
            End If

            ' e is the last character before the closing bracket, so Left then Mid keep only the
            ' text between the brackets. "()" leaves an empty list and no parameters.
            e = FindMatchingBracket(str, openChar, closeChar) - 1
            paramList = Left(str, e)
            paramList = Mid(paramList, t)
            While paramList <> String.Empty
                e = FindEndOfParamType(paramList, 1)
                param = New MethodParameterInfo(Left(paramList, e), cm)
                ' Skips the comma after the parameter; the next piece keeps its leading space. For
                ' the last parameter e is the length, so Mid returns an empty string and the loop
                ' ends.
                paramList = Mid(paramList, e + 2)
                params.Add(param)
            End While

        Catch

        End Try

        ' After a failure this holds the parameters parsed so far.
        Return params
    End Function

    ' Parsing parameter string.
    Protected Overrides Sub ParseParamString(ByVal line As String, _
    ByVal cm As CodeMember2)

        line = line.Trim
        line = line.Replace("]", "] ")
        line = StringHelper.CollapseWhitespace(line)
        line = line.Replace(" [", "[")

        ' 27-01-2007: Check just for "ref" keyword
        If StringHelper.IndexOfOutsideQuotes(line, "ref ", 1) Then
            _isByVal = False
        ElseIf StringHelper.IndexOfOutsideQuotes(line, "out ", 1) = 0 Then
            _isByVal = True
        Else
            _isByVal = False
            m_isOut = True
        End If

        If StringHelper.IndexOfOutsideQuotes(line, "=", 1) = 0 Then
            _isOptional = False
        Else
            _isOptional = True
        End If

        ' 20-12-2006: Read also "params" keyword
        If StringHelper.IndexOfOutsideQuotes(line, "params ", 1) Then
            _isParamArray = True
        Else
            _isParamArray = False
        End If

        Dim p As Integer = 1
        If line.StartsWith("this ") Then
            m_isThis = True
            p = p + Len("this ")
        End If
        ' "out " has the same length as "ref ", so this offset also skips an out modifier. It
        ' assumes the modifier begins the line or follows "this ".
        If Not IsByVal Then p = p + Len("ref ")
        If IsParamArray Then p = p + Len("params ")
        Dim prmType As String
        ' For "ref int n", p is 5 and the type ends at 7, giving "int".
        Dim endOfType As Integer = Me.FindEndOfTypeName(line, p)

        If endOfType = 0 Then
            ' Simplified parameter - fill just a type
            prmType = Mid(line, p)
        Else
            prmType = Left(line, endOfType)
            prmType = Mid(prmType, p)
            p = endOfType + 1
        End If

        prmType = Trim(prmType)
        _name = Mid(line, p)
        If StringHelper.IndexOfOutsideQuotes(_name, "=", 1) > 0 Then
            _name = Left(_name, StringHelper.IndexOfOutsideQuotes(_name, "=", 1) - 1)
        End If
        _name = Trim(_name)

        ' 29-06-2006: Parses default value
        _typeRef = New CodeTypeRefInfo(prmType, cm, cm.Repository)
        p = StringHelper.IndexOfOutsideQuotes(line, "=", 1)
        If p = 0 Then
            _defaultValue = String.Empty
        Else
            _defaultValue = Mid(line, p + 1)
            _defaultValue = Trim(_defaultValue)
        End If

        ' Parameter array is always optional
        If IsParamArray Then
            ' Placed after the "=" check so a params array is always optional.
            _isOptional = True
        End If

    End Sub  ' ParseParamString()

    ' Find end of type name
    Protected Overrides Function FindEndOfTypeName(ByVal line As String, _
    ByVal typeStart As Integer) As Integer

        Dim r As Integer = StringHelper.IndexOfOutsideQuotes(line, " ", typeStart)
        Dim t As Integer = StringHelper.IndexOfOutsideQuotes(line, "<", typeStart)
        ' A "<" before the first space means a generic type, which ends at its matching ">". With
        ' no space at all, the whole line is the type. "List<int> x" gives 9 and "int x" gives 3.
        If (t > 0) And (t < r) Then
            ' Generic type
            r = ParamInfo.FindMatchingClose(line, t + 1, "<"c, ">"c)
        Else
            If (r > 0) Then r -= 1 Else r = line.Length()
        End If

        Return r
    End Function ' FindEndOfTypeName()

    ' Find end of one parameter in a parameter list
    Protected Shared Function FindEndOfParamType(ByVal text As String, _
    ByVal start As Integer) As Integer

        Dim r As Integer = StringHelper.IndexOfOutsideQuotes(text, ", ", start)
        Dim t As Integer = StringHelper.IndexOfOutsideQuotes(text, "<", start)
        ' Commas inside generic arguments are skipped by resuming the ", " search after the
        ' matching ">". For "Dictionary<int, string> d, int n" the result is 25, the last
        ' character of "d".
        If (t > 0) And (t < r) Then
            ' Generic type
            r = ParamInfo.FindMatchingClose(text, t + 1, "<"c, ">"c)
            r = StringHelper.IndexOfOutsideQuotes(text, ", ", r)
            If r > 0 Then Return r - 1
            Return text.Length
        End If

        If r > 0 Then Return r - 1
        ' The last parameter runs to the end of the text.
        Return text.Length
    End Function ' FindEndOfParamType()

#End Region


End Class
