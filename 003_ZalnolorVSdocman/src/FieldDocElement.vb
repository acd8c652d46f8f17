' Represents a field or an enum member by wrapping an EnvDTE CodeVariable, lazily caching its
' attributes, initializer text, type, shared flag, parent, namespace and accessibility.
' ComputedValue combines IsEnumItem, InitExpression and the enclosing EnumDocElement's FieldNames,
' looking up the enum and earlier members in the repository to number members that have no
' initializer. Start and end edit points are widened from the code model's range to the whole
' statement, unless a caller has stored explicit points. Compile expands the constant body
' template.
Option Explicit On
Imports EnvDTE

Friend Class FieldDocElement
    Inherits CodeMember2

    Private isEnumItemState As TriState = TriState.[True]

    Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As Settings.ProjectProfile)
        MyBase.New(repository, projProfile)
    End Sub

    Protected Friend Overrides Property DteDocComment() As String
        Get
            Return Me.CodeVariable.DocComment
        End Get
        Set(ByVal Value As String)
            Me.CodeVariable.DocComment = Value
        End Set
    End Property

    Protected Friend Overrides ReadOnly Property IsEnumItem() As Boolean
        Get
            ' TriState.True is the not-yet-computed marker; because CInt(True) is -1, which equals
            ' TriState.True, only a False result (0) is cached and a True result is worked out
            ' again on each call.
            If Me.isEnumItemState = TriState.[True] Then Me.isEnumItemState = CType(CInt(Me.ParentKind = EnvDTE.vsCMElement.vsCMElementEnum), TriState)
            Return CBool(Me.isEnumItemState)
        End Get
    End Property

    Private attributeList As List(Of AttributeInfo)
    Protected Friend Overrides ReadOnly Property Attributes() As List(Of AttributeInfo)
        Get
            Try
                If attributeList Is Nothing Then
                    attributeList = AttributeInfo.ReadAttributes(Me.CodeVariable.Attributes)
                End If
                Return attributeList
            Catch
            End Try
            Return Nothing
        End Get
    End Property

	Private initExpressionText As String = Nothing
	Protected Friend Overrides ReadOnly Property InitExpression() As String
		Get
			Try
                If initExpressionText Is Nothing Then
                    ' If reading or converting the initializer throws, String.Empty is returned
                    ' and nothing is cached, so the next call tries again.
                    Me.initExpressionText = Me.CodeVariable.InitExpression.ToString()
                End If
                Return initExpressionText
            Catch
            End Try
            Return String.Empty
        End Get
    End Property

    Private returnType As ParamInfo = Nothing
    Protected Friend Overrides ReadOnly Property ReturnTypeParameter() As ParamInfo
        Get
            Try
                If (Me.returnType Is Nothing) Then
                    Me.returnType = New ParamInfo(Me.CodeVariable.Type, Me)
                End If
                Return Me.returnType
            Catch
            End Try
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Uses the same TriState marker as isEnumItemState: a shared field (True, -1) is re-read each
    ''' time, while a non-shared one is cached as False.
    ''' </summary>
    Private isSharedState As TriState = TriState.[True]
    Protected Friend Overrides ReadOnly Property IsShared() As Boolean
        Get
            Try
                If (Me.isSharedState = TriState.[True]) Then
                    Me.isSharedState = CType(CInt(Me.CodeVariable.IsShared), TriState)
                End If
                Return CBool(Me.isSharedState)
            Catch
            End Try
            Return False
        End Get
    End Property

	Private startEditPoint As EditPoint = Nothing
	Protected Friend Overrides Property StartPoint() As EditPoint
		Get
            Dim ep As EditPoint = Nothing
			Try
                If Me.startEditPoint IsNot Nothing Then
                    Return Me.startEditPoint
                End If
                ' Without a stored point, the start is recomputed on each call by moving to the
                ' first line of the statement found by FindStatementStartLine, at column 1. If any
                ' step throws, the point reached so far, possibly Nothing, is returned.
                ep = Me.MemberElement.StartPoint.CreateEditPoint()
                ep.MoveToLineAndOffset(CodeMember2.FindStatementStartLine(ep, ep.Line, Me), 1)
                ep.StartOfLine()
            Catch
            End Try
            Return ep
        End Get
		Set(ByVal value As EditPoint)
			' Stores a separate edit point, so later moves of the caller's point do not shift the
			' stored start.
			Me.startEditPoint = value.CreateEditPoint
		End Set
	End Property

	Private endEditPoint As EditPoint = Nothing
    Protected Friend Overrides Property EndPoint() As EditPoint
        Get
            Dim ep As EditPoint = Nothing
            Try
                If (Me.endEditPoint IsNot Nothing) Then
                    Return Me.endEditPoint
                End If
                ep = Me.MemberElement.EndPoint.CreateEditPoint()
                ' The code model's end point is widened with FindStatementEnd to the end of the
                ' whole statement; as with StartPoint, nothing is cached unless the setter is
                ' used.
                ep = CodeMember2.FindStatementEnd(ep)
            Catch
            End Try
            Return ep
        End Get
        Set(ByVal Value As EditPoint)
            Me.endEditPoint = Value.CreateEditPoint()
        End Set
    End Property

    Private computedValueText As String = Nothing
	Friend ReadOnly Property ComputedValue() As String
		Get
			If (Me.computedValueText Is Nothing) Then
				Try
                    ' Set to String.Empty first, so any failure below, such as an initializer that
                    ' Long.Parse cannot read, leaves an empty value cached.
                    Me.computedValueText = String.Empty
                    ' An explicit initializer is used as written; a non-enum field without one
                    ' stays empty.
                    If Me.InitExpression IsNot Nothing AndAlso Me.InitExpression.Trim.Length <> 0 Then
                        Me.computedValueText = Me.InitExpression
                        Exit Try
                    ElseIf Not Me.IsEnumItem() Then
                        Exit Try
                    End If
                    Dim previousName As String = String.Empty
                    Dim enumElement As EnumDocElement = CType(Me.Repository._enumerations(TopicNameResolver.NormalizeElementName(Me.ParentFullName, Me.IsVisualBasic)), EnumDocElement)
                    ' Finds the member just before this one in the enum's declaration order.
                    ' Example: in Enum E with A, B = 5, C, the loop for C stops at C with
                    ' previousName B; B's ComputedValue is its initializer "5", so C becomes "6".
                    ' For A there is no earlier name, so its value is "0".
                    For index As Integer = 0 To enumElement.FieldNames.Count - 1
                        Dim fieldName As String = CStr(enumElement.FieldNames(index))
                        If (fieldName = Me.FullName) Then
                            Exit For
                        End If
                        previousName = fieldName
                    Next
                    If (previousName.Length <> 0) Then
                        Dim previousField As FieldDocElement = CType(Me.Repository._constants(TopicNameResolver.NormalizeElementName(previousName, Me.IsVisualBasic)), FieldDocElement)
                        ' Recurses through the earlier members' ComputedValue; each result is
                        ' cached on its own element.
                        Dim previousValue As Long = Long.Parse(previousField.ComputedValue)
                        Me.computedValueText = CStr(previousValue + 1)
                    Else
                        Me.computedValueText = "0"
                    End If
                Catch
                End Try
            End If
            Return Me.computedValueText
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property CrefPrefix() As String
        Get
            ' Prefix used for fields in XML documentation ID strings.
            Return "F:"
        End Get
    End Property

    Friend ReadOnly Property CodeVariable() As EnvDTE.CodeVariable
        Get
            Try
                Return CType(MemberElement, EnvDTE.CodeVariable)
            Catch
            End Try
            Return Nothing
        End Get
    End Property

    Private cachedNamespace As CodeNamespace = Nothing
    Protected Friend Overrides ReadOnly Property Namespac() As CodeNamespace
        Get
            Try
                Dim codeElement As CodeElement
                If Me.cachedNamespace Is Nothing Then
                    codeElement = Me.GetParentElement()
                    ' The namespace is taken only when the parent is a code type; otherwise it
                    ' stays Nothing and is looked up again on the next call.
                    If (codeElement.IsCodeType) Then
                        Me.cachedNamespace = (CType(codeElement, CodeType)).Namespace
                    End If
                End If
                Return Me.cachedNamespace
            Catch
            End Try
        End Get
    End Property

    Private cachedAccessibility As vsCMAccess = vsCMAccess.vsCMAccessAssemblyOrFamily
    Protected Friend Overrides ReadOnly Property Accessibility() As vsCMAccess
        Get
            ' vsCMAccessAssemblyOrFamily marks an uncomputed value; a default access falls back to
            ' GetDefaultAccessibility.
            If Me.cachedAccessibility = vsCMAccess.vsCMAccessAssemblyOrFamily Then
                Dim access As vsCMAccess = Me.CodeVariable.Access
                If access <> Global.EnvDTE.vsCMAccess.vsCMAccessDefault Then
                    Me.cachedAccessibility = access
                Else
                    Me.cachedAccessibility = GetDefaultAccessibility()
                End If
            End If
            Return Me.cachedAccessibility
        End Get
    End Property
    
    Private parentElement As CodeElement = Nothing

    Friend Function GetParentElement() As CodeElement
        If Me.parentElement Is Nothing Then
            Try
                ' The element itself is assigned first as a fallback, so if both parent lookups
                ' throw, the element is returned as its own parent.
                Me.parentElement = Me.MemberElement
                Me.parentElement = Me.CodeVariable.Parent
            Catch
                Try
                    ' When Parent cannot be assigned as a CodeElement, it is treated as a
                    ' CodeElements collection and that collection's Parent is used.
                    Me.parentElement = CType(Me.CodeVariable.Parent, EnvDTE.CodeElements).Parent
                Catch
                End Try
            End Try
        End If
        Return Me.parentElement
    End Function

    Protected Overrides Function GetDefaultAccessibility() As vsCMAccess
        ' Private by default and Public when the parent is a structure; if reading the parent kind
        ' throws, Private is kept.
        Dim access As vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessPrivate
        Try
            If (Me.ParentKind = EnvDTE.vsCMElement.vsCMElementStruct) Then
                access = EnvDTE.vsCMAccess.vsCMAccessPublic
            End If
        Catch
        End Try
        Return access
    End Function

    Protected Friend Overrides Function Compile(ByVal template As TemplateExpander) As String
        CompileBasicMacros(template)
        Return template.GetValue("vbdoc-constant-body", False)

    End Function


    Protected Friend Overrides Function GenerateXmlComment() As LineList
        Try
            ' Uses the field auto-comment settings; a failure returns Nothing.
            Return UserPreferences.fieldAutoCommentSettings.GetComment(Me)
        Catch

        End Try
        Return Nothing
    End Function
End Class
