' Holds type arguments with 1-based indexing. Every instance starts on one shared empty list, so a
' reference without arguments allocates nothing until the first Add.
Imports EnvDTE

''' <summary>
''' Represents list of type arguments in declarations, like "A(Of X,Y,Z)".
''' </summary>
Friend Class TypeArgumentList
    Implements IEnumerable(Of TypeReference)

    Private Shared _emptyList As New System.Collections.Generic.List(Of TypeReference)

    Private _items As System.Collections.Generic.List(Of TypeReference)

    Sub New()
        _items = _emptyList
    End Sub

    Public Sub Add(ByVal item As TypeReference)
        ' Replacing the list while it is empty means the shared empty list never receives items.
        If _items.Count = 0 Then
            _items = New System.Collections.Generic.List(Of TypeReference)
        End If
        _items.Add(item)
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As TypeReference
        Get
            ' The index is 1-based, so Item(1) returns element 0.
            Return _items.Item(index - 1)
        End Get
    End Property

    Public Sub RemoveAt(ByVal index As Integer)
        _items.RemoveAt(index - 1)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return _items.Count
        End Get
    End Property
    Private Function GetEnumeratorObj() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _items.GetEnumerator
    End Function
    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of TypeReference) Implements System.Collections.Generic.IEnumerable(Of TypeReference).GetEnumerator
        Return _items.GetEnumerator
    End Function

    Public Overrides Function ToString() As String
        Return _items.ToString
    End Function
End Class
