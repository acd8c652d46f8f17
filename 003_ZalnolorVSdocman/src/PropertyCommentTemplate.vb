''' <summary>
''' Comment rule for properties. Its template holds an empty summary, a &lt;param&gt; block shown
''' only when parameters exist, and an empty &lt;value&gt; element. Assigning CodeMember fills the
''' name and type conditions from a PropertyDocumenter. OnSetMacros adds return-type, parameter and
''' get/set macros on top of those set by the base class.
''' </summary>
Friend Class PropertyCommentTemplate
    Inherits CommentRule

    Public Overrides ReadOnly Property Kind() As String
        Get
            Return "property"
        End Get
    End Property

    Private _codeMember As CodeMember2

    Public Overrides Property CodeMember() As CodeMember2
        Get
            Return _codeMember
        End Get
        Set(ByVal value As CodeMember2)
            _codeMember = value
            ' Only a PropertyDocumenter updates the conditions; any other member is stored without
            ' touching them. Name takes the full name, and type takes the return type with its
            ' suffix.
            If Not Me.CodeMember Is Nothing AndAlso TypeOf Me.CodeMember Is PropertyDocumenter Then
                Dim prop As PropertyDocumenter = CType(Me.CodeMember, PropertyDocumenter)
                NameCondition.Input = value.FullName
                TypeCondition.Input = prop.ReturnTypeParameter.TypeRef.FullNameWithSuffix
            End If
        End Set
    End Property

    Public Sub New()
        Name = "Property"
        CommentTemplate = "<summary>" + ControlChars.CrLf + ControlChars.CrLf + "</summary>"
        ' Add parameters.
        CommentTemplate = CommentTemplate + "$IFNOTEMPTY$ $PARAMETERS$"
        CommentTemplate = CommentTemplate + ControlChars.CrLf + "$PARAMETERS$$END-IFNOTEMPTY$"
        ' Add property value.
        CommentTemplate = CommentTemplate + ControlChars.CrLf + "<value></value>"
        NameCondition = New CommentCondition("", "")
        NameCondition.DisplayName = "Property Name"
        NameCondition.Enabled = True
        TypeCondition = New CommentCondition("", "")
        TypeCondition.DisplayName = "Value Type"
        TypeCondition.Enabled = True
    End Sub

    Protected Overrides Sub OnSetMacros(ByVal tpl As TemplateExpander, ByVal parametersCommentSettings As CommentSettings2)
        MyBase.OnSetMacros(tpl, parametersCommentSettings)
        If Me.CodeMember Is Nothing OrElse Not TypeOf Me.CodeMember Is PropertyDocumenter Then Exit Sub
        Dim member As PropertyDocumenter = CType(Me.CodeMember, PropertyDocumenter)
        ' Replaces the type macros with the property's return type after the base class has set
        ' them.
        tpl.SetValue("TYPE-NAME", member.ReturnTypeParameter.TypeRef.ShortName)
        tpl.SetValue("TYPE-FULLNAME", member.ReturnTypeParameter.TypeRef.FullNameWithSuffix)
        tpl.SetValue("TYPE-CREF", "T:" + member.ReturnTypeParameter.TypeRef.FullName)

        Dim strParams As String = String.Empty
        ' Parameter elements are built as for events: one <param> per parameter, CRLF-separated,
        ' with a failing parameter skipped and $ doubled.
        For Each param As ParamInfo In member.GetParamCollection()
            ' A failure on one parameter does not stop the others. That parameter is left
            ' out of the text.
            Try
                Dim paramText As String = "<param name=" & """" & param.Name & """" & ">"
                If Not parametersCommentSettings Is Nothing Then
                    paramText += parametersCommentSettings.GetDocumentComment(param, Me.CodeMember)
                End If
                If strParams.Length > 0 Then strParams = strParams + ControlChars.CrLf
                strParams = strParams & paramText & "</param>"
            Catch
            End Try
        Next
        tpl.SetValue("PARAMETERS", strParams.Replace("$", "$$"))

        Dim getOrSet As String
        ' Getter and setter give "Gets or sets" and setter only gives "Sets"; every other case,
        ' including no accessor, gives "Gets".
        If member.HasGetter And member.HasSetter Then
            getOrSet = "Gets or sets"
        Else
            If member.HasSetter Then
                getOrSet = "Sets"
            Else
                getOrSet = "Gets"
            End If
        End If
        tpl.SetValue("PROPERTY-GET-OR-SET", getOrSet)

    End Sub

    Friend Overrides Function Clone() As CommentRule
        Dim copy As New PropertyCommentTemplate
        CopyTo(copy)
        Return copy
    End Function

End Class
