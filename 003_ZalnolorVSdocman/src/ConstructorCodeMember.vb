''' <summary>
''' Represents a <c>constructor</c> type object.
''' </summary>
Friend Class ConstructorCodeMember
    Inherits CommentRule

#Region " Public properties "

    ''' <summary>
    ''' Gets the object's kind.
    ''' </summary>
    ''' <value>"constructor" keyword.</value>
    Public Overrides ReadOnly Property Kind() As String
        Get
            Return "constructor"
        End Get
    End Property

    ''' <summary>
    ''' The setter stores the member and, when it is a MethodMember, points both conditions at it.
    ''' The name condition gets an empty input and the type condition gets the declaring type's full
    ''' name. Other member kinds leave both inputs as they were.
    ''' </summary>
    Public Overrides Property CodeMember() As CodeMember2
        Get
            Return _codeMember
        End Get
        Set(value As CodeMember2)
            _codeMember = value
            If (Not Me.CodeMember Is Nothing) AndAlso (TypeOf Me.CodeMember Is MethodMember) Then
                Dim method As MethodMember = DirectCast(Me.CodeMember, MethodMember)
                NameCondition.Input = String.Empty
                TypeCondition.Input = method.ParentFullName
            End If
        End Set
    End Property

#End Region

#Region " Private fields "

    Private _codeMember As CodeMember2

#End Region

#Region " Construction "

    Public Sub New()
        MyBase.New()
        Me.Name = "Constructor"
        Me.CommentTemplate = "<summary>" & vbCrLf & vbCrLf & "</summary>"
        Me.CommentTemplate = Me.CommentTemplate & "$IFNOTEMPTY$ $PARAMETERS$"
        Me.CommentTemplate = Me.CommentTemplate & vbCrLf & "$PARAMETERS$$END-IFNOTEMPTY$"
        ' Both conditions start with an empty pattern, which makes Applies return True for any
        ' input. The type condition is enabled but filters only after a pattern is set.
        NameCondition = New CommentCondition("", "")
        NameCondition.DisplayName = "Name"
        NameCondition.Enabled = False
        TypeCondition = New CommentCondition("", "")
        TypeCondition.DisplayName = "Declaring Type"
        TypeCondition.Enabled = True
    End Sub

#End Region

#Region " Protected methods "

    Protected Overrides Sub OnSetMacros(tpl As TemplateExpander, parametersCommentSettings As CommentSettings2)
        MyBase.OnSetMacros(tpl, parametersCommentSettings)
        If (Not Me.CodeMember Is Nothing) AndAlso (TypeOf Me.CodeMember Is MethodMember) Then
            Dim classMemberMethod As MethodMember = DirectCast(Me.CodeMember, MethodMember)
            ' Only constructors get the type and parameter macros; other methods receive just the
            ' base macros.
            If (classMemberMethod.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor) Then
                tpl.SetValue("TYPE-NAME", classMemberMethod.ReturnTypeParameter.TypeRef.ShortName)
                tpl.SetValue("TYPE-FULLNAME", classMemberMethod.ReturnTypeParameter.TypeRef.FullNameWithSuffix)
                tpl.SetValue("TYPE-CREF", "T:" & classMemberMethod.ReturnTypeParameter.TypeRef.FullName)

                Dim params As String = String.Empty
                ' Entries are joined with CRLF. For parameters a and b, the text is a param
                ' element for a, a line break, then one for b. Each element is empty inside when
                ' no parameter settings are passed.
                For Each classParam As ParamInfo In classMemberMethod.GetParamCollection()
                    ' If a step throws, that parameter is left out, and the loop goes on to the
                    ' next parameter.
                    Try
                        Dim paramText As String = "<param name=""" & classParam.Name & """>"

                        If (Not parametersCommentSettings Is Nothing) Then paramText += parametersCommentSettings.GetDocumentComment(classParam, Me.CodeMember)

                        If (params.Length > 0) Then params = params & vbCrLf
                        params = params & paramText & "</param>"
                    Catch
                    End Try
                Next
                ' Every $ in the parameter text is doubled before it is set, since the template
                ' marks macros with $ signs.
                tpl.SetValue("PARAMETERS", params.Replace("$", "$$"))
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The new object runs its constructor, so it starts with the default name, template and
    ''' conditions before base CopyTo copies this rule's values onto it.
    ''' </summary>
    Friend Overrides Function Clone() As CommentRule
        Dim newObj As New ConstructorCodeMember()
        MyBase.CopyTo(newObj)
        Return newObj
    End Function
End Class
