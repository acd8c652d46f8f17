''' <summary>
''' Comment rule for fields with a blank summary template; both name and type conditions start
''' enabled.
''' </summary>
Friend Class FieldCommentTemplate
    Inherits CommentRule

    Public Overrides ReadOnly Property Kind() As String
        Get
            Return "field"
        End Get
    End Property

    Public Sub New()
        Name = "Field"
        CommentTemplate = "<summary>" + ControlChars.CrLf + ControlChars.CrLf + "</summary>"
        NameCondition = New CommentCondition("", "")
        NameCondition.DisplayName = "Name"
        NameCondition.Enabled = True
        TypeCondition = New CommentCondition("", "")
        TypeCondition.DisplayName = "Type"
        TypeCondition.Enabled = True
    End Sub

    ''' <summary>
    ''' A fresh instance receives the configured state through CopyTo.
    ''' </summary>
    Friend Overrides Function Clone() As CommentRule
        Dim copy As New FieldCommentTemplate
        CopyTo(copy)
        Return copy
    End Function

End Class
