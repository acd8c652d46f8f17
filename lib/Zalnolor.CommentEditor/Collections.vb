''' <summary>
''' A typed collection in the style of the Visual Basic Collection: Add takes an optional key and
''' an optional before or after position (a 1-based index or a key), Item is 1-based.
''' </summary>
Public MustInherit Class OrderedCollection(Of T)
    Implements IEnumerable(Of T)

    Private ReadOnly items As New Microsoft.VisualBasic.Collection()

    ''' <summary>Adds an item at the end, or before or after the item given by index or key.</summary>
    Public Sub Add(ByVal item As T, Optional ByVal key As String = Nothing, _
                   Optional ByVal before As Object = Nothing, Optional ByVal after As Object = Nothing)
        items.Add(item, key, before, after)
    End Sub

    ''' <summary>Gets the item at the given 1-based index.</summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As T
        Get
            Return CType(items(index), T)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return items.Count
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        Return items.Cast(Of T)().GetEnumerator()
    End Function

    Private Function GetNonGenericEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

End Class

''' <summary>Lines of a comment, one string a line.</summary>
Public Class StringCollection
    Inherits OrderedCollection(Of String)
End Class

''' <summary>The links, parameters, exceptions or settings of one comment section.</summary>
Public Class ListMemberItemCollection
    Inherits OrderedCollection(Of ListMemberItem)
End Class

''' <summary>Several item lists, such as the groups of &lt;set&gt; entries of a comment.</summary>
Public Class ListMemberItemCollectionCollection
    Inherits OrderedCollection(Of ListMemberItemCollection)
End Class

''' <summary>The &lt;include&gt; elements of a comment.</summary>
Public Class IncludeInfoCollection
    Inherits OrderedCollection(Of IncludeInfo)
End Class
