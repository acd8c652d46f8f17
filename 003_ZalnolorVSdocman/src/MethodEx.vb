' Describes Visual Basic operator methods for the documentation generator, and maps between
' operator metadata names, an OperatorKind and readable titles. OperatorMember works out its
' OperatorKind lazily from the member prototype. It then builds the display name, full name and
' cref identifier from that kind, caching each in a field on first access. Conversion operators
' get extra handling: their name shows the source and target types, and their cref id ends with
' the return type. OperatorNames holds three parallel Select tables that must stay in step when an
' operator kind is added.
Imports EnvDTE
Imports Zalnolor.VSdocman.Settings

#Region " VB method items "
''' <summary>
''' Because it inherits MethodMember, an operator takes the method branch in LoadInheritedComment
''' and is walked with the base methods.
''' </summary>
Friend Class OperatorMember
    Inherits MethodMember

    ''' <summary>
    ''' None marks the cache in OperatorName as not yet parsed.
    ''' </summary>
    Private enOperatorName As OperatorKind = OperatorKind.None
#Region "-- friend read-only properties ------------------------------------"

    ''' <summary>
    ''' Example: a prototype Ns.Money.op_Addition(Money, Money) is cut at the first parenthesis to
    ''' Ns.Money.op_Addition, so dots inside parameter types are ignored, then after the last dot to
    ''' op_Addition, which parses to Addition. If the parse gives None, the cache stays unset and
    ''' the parse repeats on every read.
    ''' </summary>
    Friend ReadOnly Property OperatorName() As OperatorKind
        Get
            If enOperatorName = OperatorKind.None Then
                Dim methodName As String = Me.Prototype
                ' Remove the param part.
                Dim i As Integer = methodName.IndexOf("("c)
                If i >= 0 Then methodName = methodName.Substring(0, i)

                ' Remove namespace.
                i = methodName.LastIndexOf("."c)
                If i >= 0 Then
                    methodName = methodName.Substring(i + 1)
                End If

                enOperatorName = OperatorNames.ParseOperatorName(methodName)
            End If
            Return enOperatorName
        End Get
    End Property

#End Region

    Private sName As String = Nothing
    ''' <summary>
    ''' Starts from PureName and, for a conversion with exactly one parameter, appends the short
    ''' source and target type names, e.g. Explicit Conversion (Money to Decimal). Parameters are
    ''' indexed from 1. An exception while reading type names is swallowed, and whatever text was
    ''' built so far is cached.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property Name() As String
        Get
            If sName Is Nothing Then
                sName = Me.PureName
                Try
                    Select Case Me.OperatorName
                        Case OperatorKind.CtypeNarrowing, OperatorKind.CtypeWidening
                            If Me.GetParamCollection().Count <> 1 Then Exit Select
                            sName += " (" + Me.GetParamCollection()(1).TypeRef.ShortName
                            sName += " to " + Me.ReturnTypeParameter.TypeRef.ShortName + ")"
                    End Select
                Catch
                End Try

            End If
            Return sName
        End Get
    End Property
    Private sPureName As String = Nothing
    ''' <summary>
    ''' A kind without a display name leaves the cache Nothing, so the lookup is repeated on each
    ''' read.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property PureName() As String
        Get
            If sPureName Is Nothing Then
                sPureName = OperatorNames.GetOperatorDisplayName(Me.OperatorName)
            End If
            Return sPureName
        End Get
    End Property

    Private sFullName As String = Nothing
    ''' <summary>
    ''' Square brackets are removed from the element's full name, the part before the last dot is
    ''' kept and the readable Name is appended: Ns.[Money].op_Addition gives Ns.Money and then
    ''' Ns.Money.Addition. A full name with no dot gives an empty prefix and a result that begins
    ''' with a dot.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property FullName() As String
        Get
            Dim s As String

            If sFullName Is Nothing Then
                s = Me.MemberElement.FullName
                Dim sNamespace As String = String.Empty

                s = s.Replace("[", String.Empty)
                s = s.Replace("]", String.Empty)
                Dim i As Integer = s.LastIndexOf("."c)
                If i >= 0 Then sNamespace = s.Substring(0, i)
                sFullName = sNamespace & "." & Me.Name
            End If
            s = sFullName
            Return s
        End Get
    End Property

    Private sUniqueCrefId As String = Nothing
    ''' <summary>
    ''' Joins the parent's full name with the operator's metadata name (such as op_Explicit),
    ''' converts the result with TypeReference.ToMetadataName and appends the cref parameter list.
    ''' Conversion operators also get a tilde and the return type's full name, as XML documentation
    ''' ids require, because two conversions can differ only by result type. An exception leaves the
    ''' cache Nothing, so the next read tries again.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property UniqueCrefId() As String
        Get
            Try
                If sUniqueCrefId Is Nothing Then
                    Dim s As String = Me.ParentFullName & "." & OperatorNames.GetOperatorMetadataName(Me.OperatorName)
                    Dim id As String = TypeReference.ToMetadataName(s, False)
                    id += Me.GetCrefParamList()

                    ' If method is conversion method, append its type.
                    If (OperatorName = OperatorKind.CtypeNarrowing) Or _
                      (OperatorName = OperatorKind.CtypeWidening) Then

                        id &= "~" & GetTypeRefFullName(NativeFunction.Type, Me)
                    End If
                    sUniqueCrefId = id
                End If
            Catch
            End Try
            Return sUniqueCrefId
        End Get
    End Property

    Friend Sub New(ByVal repository As CommentRepository, _
                   ByVal projProfile As ProjectProfile)
        MyBase.New(repository, projProfile)
    End Sub

    ''' <summary>
    ''' Fills the method-body template. MEMBER-IS-OPERATOR is set to y, and MEMBER-NAME is set to
    ''' the last segment of the parent name followed by the readable Name.
    ''' </summary>
    Protected Friend Overrides Function Compile(ByVal template As TemplateExpander) As String
        CompileBasicMacros(template)

        template.SetValue("MEMBER-IS-OPERATOR", "y")
        Dim parentFullname As String = Me.ParentFullName
        ' For parent Ns.Money, InStrRev returns 3 and Mid from 4 gives Money, so the name becomes
        ' Money.Addition; with no dot InStrRev returns 0 and Mid keeps the whole parent name.
        Dim i As Integer = InStrRev(parentFullname, ".")
        parentFullname = Mid(parentFullname, i + 1)
        Dim memberName As String = parentFullname & "." & Me.Name
        ' Overloaded operators get the short parameter list appended so that their titles differ.
        If Me.ExistsOverloaded() Then _
            memberName += " " & Me.GetParamListShort()
        template.SetValue("MEMBER-NAME", memberName)

        Return template.GetValue("vbdoc-method-body", False)

    End Function
End Class

''' <summary>
''' Three lookup tables over the same operator set; a kind added to only one of them makes names or
''' cref ids for that operator come out as Nothing.
''' </summary>
Friend Class OperatorNames
    ''' <summary>
    ''' Matching ignores case because the name is lowered first, so op_ADDITION also maps to
    ''' Addition; op_Explicit and op_Implicit map to the narrowing and widening CType kinds. A name
    ''' that is not listed falls out of the Select, and the function returns the default
    ''' OperatorKind value.
    ''' </summary>
    Friend Shared Function ParseOperatorName(ByVal name As String) As OperatorKind
        Dim lowerName As String = name.ToLower()
        Select Case lowerName
            Case ("op_addition")
                Return OperatorKind.Addition
            Case ("op_bitwiseand")
                Return OperatorKind.BitwiseAnd
            Case ("op_bitwiseor")
                Return OperatorKind.BitwiseOr
            Case ("op_concatenate")
                Return OperatorKind.Concatenate
            Case ("op_decrement")
                Return OperatorKind.Decrement
            Case ("op_division")
                Return OperatorKind.Division
            Case ("op_equality")
                Return OperatorKind.Equality
            Case ("op_exclusiveor")
                Return OperatorKind.ExclusiveOr
            Case ("op_explicit")
                Return OperatorKind.CtypeNarrowing
            Case ("op_exponent")
                Return OperatorKind.Exponent
            Case ("op_false")
                Return OperatorKind.False
            Case ("op_greaterthan")
                Return OperatorKind.GreaterThan
            Case ("op_greaterthanorequal")
                Return OperatorKind.GreaterThanOrEqual
            Case ("op_implicit")
                Return OperatorKind.CtypeWidening
            Case ("op_increment")
                Return OperatorKind.Increment
            Case ("op_inequality")
                Return OperatorKind.Inequality
            Case ("op_integerdivision")
                Return OperatorKind.IntegerDivision
            Case ("op_leftshift")
                Return OperatorKind.LeftShift
            Case ("op_lessthan")
                Return OperatorKind.LessThan
            Case ("op_lessthanorequal")
                Return OperatorKind.LessThanOrEqual
            Case ("op_like")
                Return OperatorKind.Like
            Case ("op_logicalnot")
                Return OperatorKind.OperatorNot
            Case ("op_modulus")
                Return OperatorKind.Modulus
            Case ("op_multiply")
                Return OperatorKind.Multiply
            Case ("op_onescomplement")
                Return OperatorKind.OnesComplement
            Case ("op_rightshift")
                Return OperatorKind.RightShift
            Case ("op_subtraction")
                Return OperatorKind.Subtraction
            Case ("op_true")
                Return OperatorKind.True
            Case ("op_unarynegation")
                Return OperatorKind.UnaryNegation
            Case ("op_unaryplus")
                Return OperatorKind.UnaryPlus
        End Select
    End Function

    ''' <summary>
    ''' Reverses ParseOperatorName, giving the mixed-case metadata method name used in cref ids, and
    ''' returns Nothing for kinds it does not list.
    ''' </summary>
    Friend Shared Function GetOperatorMetadataName(ByVal name As OperatorKind) As String
        Select Case name
            Case OperatorKind.Addition : Return "op_Addition"
            Case OperatorKind.BitwiseAnd : Return "op_BitwiseAnd"
            Case OperatorKind.BitwiseOr : Return "op_BitwiseOr"
            Case OperatorKind.Concatenate : Return "op_Concatenate"
            Case OperatorKind.Decrement : Return "op_Decrement"
            Case OperatorKind.Division : Return "op_Division"
            Case OperatorKind.Equality : Return "op_Equality"
            Case OperatorKind.ExclusiveOr : Return "op_ExclusiveOr"
            Case OperatorKind.CtypeNarrowing : Return "op_Explicit"
            Case OperatorKind.Exponent : Return "op_Exponent"
            Case OperatorKind.False : Return "op_False"
            Case OperatorKind.GreaterThan : Return "op_GreaterThan"
            Case OperatorKind.GreaterThanOrEqual : Return "op_GreaterThanOrEqual"
            Case OperatorKind.CtypeWidening : Return "op_Implicit"
            Case OperatorKind.Increment : Return "op_Increment"
            Case OperatorKind.Inequality : Return "op_Inequality"
            Case OperatorKind.IntegerDivision : Return "op_IntegerDivision"
            Case OperatorKind.LeftShift : Return "op_LeftShift"
            Case OperatorKind.LessThan : Return "op_LessThan"
            Case OperatorKind.LessThanOrEqual : Return "op_LessThanOrEqual"
            Case OperatorKind.Like : Return "op_Like"
            Case OperatorKind.OperatorNot : Return "op_LogicalNot"
            Case OperatorKind.Modulus : Return "op_Modulus"
            Case OperatorKind.Multiply : Return "op_Multiply"
            Case OperatorKind.OnesComplement : Return "op_OnesComplement"
            Case OperatorKind.RightShift : Return "op_RightShift"
            Case OperatorKind.Subtraction : Return "op_Subtraction"
            Case OperatorKind.True : Return "op_True"
            Case OperatorKind.UnaryNegation : Return "op_UnaryNegation"
            Case OperatorKind.UnaryPlus : Return "op_UnaryPlus"
            Case Else : Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Gives the title used as PureName. The two conversion kinds read Explicit Conversion and
    ''' Implicit Conversion, and Name then adds the types to them; unlisted kinds give Nothing.
    ''' </summary>
    Friend Shared Function GetOperatorDisplayName(ByVal name As OperatorKind) As String
        Select Case name
            Case OperatorKind.Addition : Return "Addition"
            Case OperatorKind.BitwiseAnd : Return "BitwiseAnd"
            Case OperatorKind.BitwiseOr : Return "BitwiseOr"
            Case OperatorKind.Concatenate : Return "Concatenate"
            Case OperatorKind.Decrement : Return "Decrement"
            Case OperatorKind.Division : Return "Division"
            Case OperatorKind.Equality : Return "Equality"
            Case OperatorKind.ExclusiveOr : Return "ExclusiveOr"
            Case OperatorKind.CtypeNarrowing : Return "Explicit Conversion"
            Case OperatorKind.Exponent : Return "Exponent"
            Case OperatorKind.False : Return "False"
            Case OperatorKind.GreaterThan : Return "GreaterThan"
            Case OperatorKind.GreaterThanOrEqual : Return "GreaterThanOrEqual"
            Case OperatorKind.CtypeWidening : Return "Implicit Conversion"
            Case OperatorKind.Increment : Return "Increment"
            Case OperatorKind.Inequality : Return "Inequality"
            Case OperatorKind.IntegerDivision : Return "IntegerDivision"
            Case OperatorKind.LeftShift : Return "LeftShift"
            Case OperatorKind.LessThan : Return "LessThan"
            Case OperatorKind.LessThanOrEqual : Return "LessThanOrEqual"
            Case OperatorKind.Like : Return "Like"
            Case OperatorKind.OperatorNot : Return "LogicalNot"
            Case OperatorKind.Modulus : Return "Modulus"
            Case OperatorKind.Multiply : Return "Multiply"
            Case OperatorKind.OnesComplement : Return "OnesComplement"
            Case OperatorKind.RightShift : Return "RightShift"
            Case OperatorKind.Subtraction : Return "Subtraction"
            Case OperatorKind.True : Return "True"
            Case OperatorKind.UnaryNegation : Return "UnaryNegation"
            Case OperatorKind.UnaryPlus : Return "UnaryPlus"
            Case Else : Return Nothing
        End Select
    End Function
End Class


#End Region
