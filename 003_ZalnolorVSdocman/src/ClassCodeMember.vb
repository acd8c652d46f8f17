''' <summary>
''' Represents a <c>class</c> type object.
''' </summary>
Friend Class ClassCodeMember
    Inherits CommentRule

    ''' <summary>
    ''' Gets the object's kind.
    ''' </summary>
    ''' <value>"class" keyword.</value>
    Public Overrides ReadOnly Property Kind() As String
        Get
            Return "class"
        End Get
    End Property

    ''' <summary>
    ''' This type adds no state, so copying the base rule is a complete clone.
    ''' </summary>
    Friend Overrides Function Clone() As CommentRule
        Dim copy As New ClassCodeMember()
        MyBase.CopyTo(copy)
        Return copy
    End Function
End Class
