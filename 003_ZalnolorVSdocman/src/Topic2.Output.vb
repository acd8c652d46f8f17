''' <summary>
''' The output side of a topic: the page compiled from its code member or from its own comment.
''' </summary>
Partial Friend Class Topic2

    ''' <summary>
    ''' The page kept by Generate for the single-file output.
    ''' </summary>
    Private m_content As String = String.Empty

    Friend ReadOnly Property Content() As String
        Get
            Return m_content
        End Get
    End Property

    ''' <summary>
    ''' Compiles the topic's page: a code topic through its member's Compile, a custom topic
    ''' through the template's custom topic body.
    ''' </summary>
    Friend Function Render(ByVal repository As CommentRepository, ByVal context As TemplateExpander) As String
        Dim page As String = Me.CompileTopicTitle(repository, context)
        If page Is Nothing Then page = String.Empty
        Return page
    End Function

    ''' <summary>
    ''' Compiles the page now and keeps it in Content, which the single-file output appends later.
    ''' </summary>
    Friend Sub Generate(ByVal repository As CommentRepository, ByVal context As TemplateExpander)
        m_content = Me.Render(repository, context)
    End Sub

    ''' <summary>
    ''' Fills the member macros from the custom topic's title and XML comment and expands the
    ''' template's custom topic body.
    ''' </summary>
    Private Function CompileTitleText(ByVal repository As CommentRepository, ByVal context As TemplateExpander) As String
        Dim reader As New XmlCommentReader(Me.ProjectProfile, repository.Preferences, repository)
        reader.CommentLines = Me.Comment
        reader.Member = Nothing
        context.SetValue("MEMBER-NAME", Me.Title)
        context.SetValue("MEMBER-FULLNAME", Me.Title)
        context.SetValue("MEMBER-LINK", Me.EncodedLink)
        context.SetValue("MEMBER-CREF", Me.Id)
        context.SetValue("MEMBER-DESCRIPTION", reader.GetSummary())
        context.SetValue("MEMBER-REMARKS", reader.GetRemarks())
        context.SetValue("MEMBER-EXAMPLE", reader.GetExample())
        context.SetObjectValue("SEE-LINK-LIST", reader.GetSeeAlso())
        Return context.GetValue("vbdoc-custom-topic-body", False)
    End Function

End Class
