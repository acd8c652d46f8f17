Namespace Global.Zalnolor.CommentEditor2

    ''' <summary>The &lt;threadsafety static="" instance=""&gt; element of a comment.</summary>
    Public Class ThreadSafetyInfo

        ''' <summary>True when the comment has the element.</summary>
        Public Property IsDefined() As Boolean
        Public Property [Static]() As Boolean
        Public Property Instance() As Boolean
        Public Property CustomText() As String = String.Empty

    End Class

End Namespace
