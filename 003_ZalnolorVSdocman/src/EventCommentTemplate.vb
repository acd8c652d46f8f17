''' <summary>
''' Comment rule for events. Its template is an empty summary followed, only when the event has
''' parameters, by one &lt;param&gt; element per parameter. OnSetMacros fills these in through the
''' PARAMETERS macro after the base class has set the common macros.
''' </summary>
Friend Class EventCommentTemplate
    Inherits CommentRule

    Public Overrides ReadOnly Property Kind() As String
        Get
            Return "event"
        End Get
    End Property

    Public Sub New()
        Name = "Event"
        CommentTemplate = "<summary>" + ControlChars.CrLf + ControlChars.CrLf + "</summary>"
        ' Add parameters.
        CommentTemplate = CommentTemplate + "$IFNOTEMPTY$ $PARAMETERS$"
        CommentTemplate = CommentTemplate + ControlChars.CrLf + "$PARAMETERS$$END-IFNOTEMPTY$"

        NameCondition = New CommentCondition("", "")
        NameCondition.DisplayName = "Event Name"
        NameCondition.Enabled = True
        TypeCondition = New CommentCondition("", "")
        TypeCondition.DisplayName = "Return Type"
        TypeCondition.Enabled = False
    End Sub

    Protected Overrides Sub OnSetMacros(ByVal tpl As TemplateExpander, ByVal parametersCommentSettings As CommentSettings2)
        MyBase.OnSetMacros(tpl, parametersCommentSettings)
        If Me.CodeMember Is Nothing OrElse Not TypeOf Me.CodeMember Is EventMember Then Exit Sub

        Dim member As EventMember = CType(Me.CodeMember, EventMember)
        ' Builds one <param name="x">…</param> per parameter, separated by CRLF, with the settings
        ' text between the tags; parameters a and b with no settings give two empty elements on
        ' two lines.
        Dim strParams As String = String.Empty
        For Each param As ParamInfo In member.GetParamCollection()
            ' A failure on one parameter does not stop the others. That parameter is left
            ' out of the text.
            Try
                Dim paramText As String = "<param name=" & """" & param.Name & """" & ">"
                If Not parametersCommentSettings Is Nothing Then
                    paramText = paramText & parametersCommentSettings.GetDocumentComment(param, Me.CodeMember)
                End If
                If strParams.Length > 0 Then strParams = strParams + ControlChars.CrLf
                strParams = strParams + paramText + "</param>"
            Catch
            End Try
        Next
        ' Dollar signs are doubled before storing, as GetParameterNote also does for default
        ' values.
        tpl.SetValue("PARAMETERS", strParams.Replace("$", "$$"))
    End Sub

    Friend Overrides Function Clone() As CommentRule
        Dim copy As New EventCommentTemplate
        CopyTo(copy)
        Return copy
    End Function

End Class
