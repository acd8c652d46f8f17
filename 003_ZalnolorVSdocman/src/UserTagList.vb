''' <summary>
''' List of user-defined tags. Indexes are 1-based.
''' </summary>
Friend Class UserTagList
    Implements IEnumerable(Of UserTag)

#Region " Private fields "

    ''' <summary>
    ''' Callers see 1-based indexes, so public index i is list position i - 1.
    ''' </summary>
    Private _tags As List(Of UserTag)

#End Region

#Region " Construction "

    Public Sub New()
        _tags = New List(Of UserTag)()
    End Sub

#End Region

#Region " Public properties "

    ''' <summary>
    ''' Gets the number of tags.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return _tags.Count
        End Get
    End Property

    ''' <summary>
    ''' Gets the tag at the specified 1-based index.
    ''' </summary>
    ''' <param name="index">1-based index of the tag.</param>
    Default Public ReadOnly Property Item(index As Integer) As UserTag
        Get
            ' Valid indexes are 1 to Count. Passing 0 or Count + 1 throws
            ' ArgumentOutOfRangeException from the list.
            Return _tags(index - 1)
        End Get
    End Property

#End Region

#Region " Public methods "

    ''' <summary>
    ''' Gets the labels of all tags.
    ''' </summary>
    Public Function GetLabels() As String()
        ' For an empty list this declares result(-1), a zero-length array, and the loop does not
        ' run.
        Dim result(_tags.Count - 1) As String
        For i As Integer = 1 To _tags.Count
            result(i - 1) = _tags(i - 1).Label
        Next
        Return result
    End Function

    ''' <summary>
    ''' Gets the names of all tags.
    ''' </summary>
    Public Function GetNames() As String()
        Dim result(_tags.Count - 1) As String
        For i As Integer = 1 To _tags.Count
            result(i - 1) = _tags(i - 1).Name
        Next
        Return result
    End Function

    ''' <summary>
    ''' Adds a tag to the list.
    ''' </summary>
    ''' <param name="tag">The tag to add.</param>
    Public Sub AddTag(tag As UserTag)
        ' Nothing and duplicate names are accepted without any check.
        _tags.Add(tag)
    End Sub

    ''' <summary>
    ''' Removes the tag at the specified 1-based index.
    ''' </summary>
    ''' <param name="index">1-based index of the tag.</param>
    Public Sub RemoveTagAt(index As Integer)
        _tags.RemoveAt(index - 1)
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of UserTag) Implements IEnumerable(Of UserTag).GetEnumerator
        Return _tags.GetEnumerator()
    End Function

    ''' <summary>
    ''' Non-generic enumeration walks the same list through the generic enumerator.
    ''' </summary>
    Private Function GetNonGenericEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

    Public Overrides Function ToString() As String
        ' This returns the list's type name, not the tag names.
        Return _tags.ToString()
    End Function

#End Region

End Class
