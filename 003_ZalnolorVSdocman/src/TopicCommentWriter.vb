' Sends an edited comment to a Topic2 object instead of to source code. WriteInfo turns the base
' class's UpdateCommentXML result into a string list, stores it on the topic, and marks the member
' as having had a comment. AddLines splits text into lines.
Imports Zalnolor.CommentEditor

Friend Class TopicCommentWriter
    Inherits MemberInfoWriter

    Private _projectProfile As Settings.ProjectProfile
    Private _preferences As Settings.Preferences
    Private _topic As Topic2

    Public Overrides ReadOnly Property SupportsSourceCode() As Boolean
        Get
            Return False
        End Get
    End Property

    Friend Sub New(ByVal topic As Topic2, ByVal projectProfile As Settings.ProjectProfile, ByVal preferences As Settings.Preferences)
        Me._topic = topic
        Me._projectProfile = projectProfile
        Me._preferences = preferences
    End Sub

    Public Overrides Sub WriteInfo(Optional ByVal moveCursor As Boolean = False)
        Me._topic.Comment = ListMemberConverter.ToStringList(UpdateCommentXML())
        MemberInfo.HadComment = True
    End Sub

    Protected Overrides Sub AddLines(ByVal text As String, ByVal c As CommentEditor.StringCollection)
        ' With autoInsertEol = 1, "a" CRLF "b" becomes the lines "a$EOL$" and "b". The last line
        ' gets no marker.
        If _preferences.autoInsertEol = 1 Then text = text.Replace(vbCrLf, "$EOL$" & vbCrLf)
        For Each s In Split(text, vbCrLf)
            c.Add(s)
        Next
    End Sub

End Class
