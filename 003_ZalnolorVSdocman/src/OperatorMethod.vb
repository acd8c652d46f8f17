' Models an operator member on top of the general method representation, replacing its naming and
' cref rules. The operator's kind is derived once from the code model's function name and
' parameter count, and every name depends on it. PureName is the display name for that kind, Name
' adds the source and target types for cast operators, and FullName prefixes the parent path.
' UniqueCrefId instead joins the parent name with the kind's metadata name, the parameter list
' and, for casts, the return type. Compile fills the method template with the operator's label.
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Represents a VB Operator.
''' </summary>
''' <remarks></remarks>
Friend Class OperatorMethod
    Inherits MethodMember2

#Region " Fields "

    Private _kind As OperatorKind = OperatorKind.None
    Private _name As String = Nothing
    Private _pureName As String = Nothing
    Private _fullName As String = Nothing
    Private _uniqueCrefId As String = Nothing

#End Region

#Region "Various properties"

    Friend ReadOnly Property Kind() As OperatorKind
        Get
            ' Cast operator names carry more text after the keyword, so only the "implicit
            ' operator" or "explicit operator" prefix is kept before lookup; other names are
            ' matched whole.
            If _kind = OperatorKind.None Then
                Dim opName As String = NativeFunction.Name
                If opName.StartsWith("implicit operator") Then
                    opName = "implicit operator"
                ElseIf opName.StartsWith("explicit operator") Then
                    opName = "explicit operator"
                End If
                _kind = GetOperatorKind(opName, NativeFunction.Parameters.Count)
            End If
            Return _kind
        End Get
    End Property

#End Region

#Region " Members of VdmCodeFunction "

    ''' <summary>
    ''' Name of the operator (in the same format as shown in Reflector). 
    ''' However, for cast operators, this name is extended as follows:
    '''    implicit operator (parameter type to return type)
    '''    explicit operator (parameter type to return type)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Overrides ReadOnly Property Name() As String
        Get
            If _name Is Nothing Then
                _name = PureName
                Try
                    ' Only cast operators with exactly one parameter get the type pair appended.
                    ' With short names Int32 and Decimal the result is PureName + " (Int32 to
                    ' Decimal)". Errors are swallowed, and the name built so far is kept.
                    If Kind = OperatorKind.Explicit OrElse Kind = OperatorKind.Implicit Then    ' cast operator
                        If GetParamCollection.Count = 1 Then
                            _name &= " (" + GetParamCollection(1).TypeRef.ShortName
                            _name &= " to " + ReturnTypeParameter.TypeRef.ShortName & ")"
                        End If
                    End If
                Catch
                End Try
            End If
            Return _name
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property PureName() As String
        Get
            If _pureName Is Nothing Then
                _pureName = OperatorNames.GetOperatorDisplayName(Kind)
            End If
            Return _pureName
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property FullName() As String
        Get
            If _fullName Is Nothing Then
                Dim elementFullName As String = MemberElement.FullName
                Dim parentFullName As String = String.Empty
                ' Only the path before the last dot of the code model name is reused, and the
                ' operator's own Name is appended; with no dot the result starts with a bare ".".
                Dim i As Int32 = elementFullName.LastIndexOf("."c)
                If i >= 0 Then
                    parentFullName = elementFullName.Substring(0, i)
                End If
                _fullName = parentFullName + "." + Name
            End If
            Return _fullName
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property UniqueCrefId() As String
        Get
            Try
                If _uniqueCrefId Is Nothing Then

                    ' The cref id uses the kind's metadata name rather than the display name. For
                    ' an explicit cast from Int32 in NS.C, if the type names resolve to
                    ' System.Int32 and System.Decimal, the id ends with
                    ' "(System.Int32)~System.Decimal".
                    Dim fullName As String = ParentFullName + "." + OperatorNames.GetOperatorMetadataName(Kind)
                    Dim id As String = CodeTypeRefInfo.ToMetadataName2(fullName, False)
                    ' Parameters will follow here.
                    id &= GetCrefParamList()

                    ' For cast operators usually the return type is part of the <cref> string.
                    If (Kind = OperatorKind.Explicit Or Kind = OperatorKind.Implicit) Then
                        id &= "~" & GetTypeRefFullName(NativeFunction.Type, Me)
                    End If
                    _uniqueCrefId = id
                End If
            Catch
            End Try
            Return _uniqueCrefId
        End Get
    End Property

#End Region

#Region " Constructor "

    Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As Settings.ProjectProfile)
        MyBase.New(repository, projProfile)
    End Sub

#End Region

#Region " Methods "

    ''' <inheritdoc />
    Protected Friend Overrides Function Compile(ByVal template As TemplateExpander) As String
        CompileBasicMacros(template)

        ' Marks the member as an operator for the template.
        template.SetValue("MEMBER-IS-OPERATOR", "y")

        ' VB Insert the name of the class where the operator is implemented.
        Dim tmpName As String = ParentFullName
        ' InStrRev returns 0 when there is no dot, so Mid starts at position 1 and keeps the whole
        ' name; for "NS.Money" it keeps "Money".
        Dim pos As Integer = VB.InStrRev(tmpName, ".")
        tmpName = VB.Mid(tmpName, pos + 1)

        Dim tmpFullName As String = tmpName + "." + Name

        ' Overloaded operators get a short parameter list appended so their labels differ.
        If ExistsOverloaded() Then
            tmpFullName &= " " + GetParamListShort()
        End If

        template.SetValue("MEMBER-NAME", tmpFullName)

        Return template.GetValue("vbdoc-method-body", False)
    End Function

    Private Function GetOperatorKind(ByVal operatorName As String, ByVal paramCount As Int32) As OperatorKind
        ' Matching is case-insensitive. The + and - operators are split into unary and binary
        ' forms by the parameter count, and a name that matches no Case falls through to the
        ' function's default return value.
        operatorName = operatorName.ToLower
        Select Case operatorName
            Case "operator +"
                If paramCount = 1 Then Return OperatorKind.UnaryPlus
                Return OperatorKind.Addition
            Case "operator &"
                Return OperatorKind.BitwiseAnd
            Case "operator |"
                Return OperatorKind.BitwiseOr
            Case "operator --"
                Return OperatorKind.Decrement
            Case "operator /"
                Return OperatorKind.Division
            Case "operator =="
                Return OperatorKind.Equality
            Case "operator ^"
                Return OperatorKind.ExclusiveOr
            Case "explicit operator"    ' cast operator
                Return OperatorKind.Explicit
            Case "operator false"
                Return OperatorKind.False
            Case "operator >"
                Return OperatorKind.GreaterThan
            Case "operator >="
                Return OperatorKind.GreaterThanOrEqual
            Case "implicit operator"    ' cast operator
                Return OperatorKind.Implicit
            Case "operator ++"
                Return OperatorKind.Increment
            Case "operator !="
                Return OperatorKind.Inequality
            Case "operator <<"
                Return OperatorKind.LeftShift
            Case "operator <"
                Return OperatorKind.LessThan
            Case "operator <="
                Return OperatorKind.LessThanOrEqual
            Case "operator !"
                Return OperatorKind.LogicalNot
            Case "operator %"
                Return OperatorKind.Modulus
            Case "operator *"
                Return OperatorKind.Multiply
            Case "operator ~"
                Return OperatorKind.OnesComplement
            Case "operator >>"
                Return OperatorKind.RightShift
            Case "operator -"
                If paramCount = 1 Then Return OperatorKind.UnaryNegation
                Return OperatorKind.Subtraction
            Case "operator true"
                Return OperatorKind.True
        End Select
    End Function

#End Region


End Class
