''' <summary>
''' Defines the comment rule for methods, delegates and method documentation. The template is a
''' summary block followed by an IFNOTEMPTY section built around the PARAMETERS macro. Assigning
''' CodeMember feeds the member's full name and its return type to the two conditions created in the
''' constructor. OnSetMacros later fills the type and parameter macros for that same member, so the
''' member must be assigned before expansion. Clone builds a fresh instance and copies the settings
''' across with CopyTo.
''' </summary>
Friend Class MethodCommentTemplate : Inherits CommentRule

    Public Overrides ReadOnly Property Kind() As String
        Get
            Return "method"
        End Get
    End Property

    Private _member As CodeMember2
    Public Overrides Property CodeMember() As CodeMember2
        Get
            Return _member
        End Get
        Set(ByVal Value As CodeMember2)
            _member = Value
            ' Only a non-null member updates the conditions. A member that is not a method, method
            ' documentation or delegate gives an empty return-type input.
            If Not Me.CodeMember Is Nothing Then
                NameCondition.Input = Value.FullName
                Dim info As TypeReference = GetReturnTypeRef(Me.CodeMember)
                If info IsNot Nothing Then
                    TypeCondition.Input = info.FullNameWithSuffix
                Else
                    TypeCondition.Input = String.Empty
                End If
            End If
        End Set
    End Property

    ' For adding a comment to a class member - for example method.

    Public Sub New()

        Me.Name = "Method"
        CommentTemplate = "<summary>" & vbCrLf & vbCrLf & "</summary>"
        CommentTemplate += "$IFNOTEMPTY$ $PARAMETERS$"
        CommentTemplate += vbCrLf & "$PARAMETERS$$END-IFNOTEMPTY$"

        NameCondition = New CommentCondition("", "")
        NameCondition.DisplayName = "Method Name"
        NameCondition.Enabled = True

        TypeCondition = New CommentCondition("", "")
        TypeCondition.DisplayName = "Return Type"
        TypeCondition.Enabled = True

    End Sub

    Protected Overrides Sub OnSetMacros(ByVal tpl As TemplateExpander, ByVal parametersCommentSettings As CommentSettings2)

        MyBase.OnSetMacros(tpl, parametersCommentSettings)

        If Me.CodeMember IsNot Nothing Then

            ' type info
            Dim typeInfo As TypeReference = Me.GetReturnTypeRef(Me.CodeMember)
            tpl.SetValue("TYPE-NAME", typeInfo.ShortName)
            tpl.SetValue("TYPE-FULLNAME", typeInfo.FullNameWithSuffix)
            tpl.SetValue("TYPE-CREF", "T:" & typeInfo.FullName)

            ' parameters
            Dim parametersText As String = String.Empty

            ' Each parameter becomes a param tag holding its name, plus text from the settings
            ' when settings are given. Tags are joined by CRLF, so parameters a and b without
            ' settings give two empty tags on two lines. A parameter that throws is left out.
            For Each arg As ParamInfo In Me.CodeMember.GetParamCollection
                Try
                    Dim paramText As String = "<param name=" & Chr(34) & arg.Name & Chr(34) & ">"
                    If parametersCommentSettings IsNot Nothing Then
                        paramText += parametersCommentSettings.GetDocumentComment(arg, Me.CodeMember)
                    End If
                    If parametersText.Length > 0 Then parametersText += vbCrLf
                    parametersText += paramText & "</param>"
                Catch

                End Try
            Next
            ' Each $ is doubled so that dollar signs inside the parameter text are not read as
            ' macro markers by the expander.
            tpl.SetValue("PARAMETERS", parametersText.Replace("$", "$$"))

        End If

    End Sub

    ''' <summary>
    ''' Returns the return type reference for methods, method documentation and delegates, and
    ''' Nothing for any other member kind.
    ''' </summary>
    Private Function GetReturnTypeRef(ByVal member As CodeMember2) As TypeReference

        If TypeOf member Is MethodMember Then Return (CType(Me.CodeMember, MethodMember)).ReturnTypeParameter.TypeRef
        If TypeOf member Is MethodDocumentation Then Return (CType(Me.CodeMember, MethodDocumentation)).ReturnTypeParameter.TypeRef
        If TypeOf member Is DelegateMember Then Return (CType(Me.CodeMember, DelegateMember)).ReturnTypeParameter.TypeRef
        Return Nothing

    End Function

    Friend Overrides Function Clone() As CommentRule
        Dim result As New MethodCommentTemplate
        CopyTo(result)
        Return result
    End Function

End Class
