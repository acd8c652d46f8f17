''' <summary>
''' Instances share the empty static containers until their first add; keyed entries live in both
''' the dictionary and the list, unkeyed ones only in the list.
''' </summary>
Friend Class EntryCollection
    Implements IEnumerable(Of DocReference)

    'static data container
    Private Shared dictionary_0 As New Dictionary(Of String, DocReference)
    Private Shared list_0 As New List(Of DocReference)

    'default data container referenced to static one
    Private dictionary_1 As Dictionary(Of String, DocReference) = EntryCollection.dictionary_0
    Private list_1 As List(Of DocReference) = EntryCollection.list_0

    Friend Function Clone() As EntryCollection
        Try
            Dim result As New EntryCollection()

            For Each entry As DocReference In Me
                result.Add(entry.Duplicate())
            Next

            Return result
        Catch
            Return New EntryCollection() ' empty
        End Try
    End Function

    Friend Function CloneWithKeys() As EntryCollection
        Try
            Dim result As New EntryCollection()

            For Each entry As DocReference In Me
                ' A repeated or null Label makes the dictionary add throw, so the catch returns an
                ' empty collection instead.
                result.AddWithKey(entry.Duplicate(), entry.Label)
            Next

            Return result
        Catch
            Return New EntryCollection() ' empty
        End Try
    End Function

    Public Sub Add(ByVal item As DocReference)
        ' An empty list, shared or own, is replaced before adding, so nothing is ever added to the
        ' shared list.
        If list_1.Count = 0 Then
            list_1 = New List(Of DocReference)
        End If
        list_1.Add(item)
    End Sub

    Public Sub AddWithKey(ByVal item As DocReference, ByVal key As String)
        ' This compares references, not counts, so the shared dictionary is swapped out on the
        ' first keyed add.
        If dictionary_1 Is dictionary_0 Then
            dictionary_1 = New Dictionary(Of String, DocReference)
        End If
        ' The dictionary add comes first, so a duplicate or null key throws before the list
        ' changes.
        dictionary_1.Add(key, item)
        If list_1.Count = 0 Then
            list_1 = New List(Of DocReference)
        End If
        list_1.Add(item)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return list_1.Count
        End Get
    End Property

    Private Function ienumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Me.GetEnumerator
    End Function

    Public Function GetEnumerator() As IEnumerator(Of DocReference) Implements IEnumerable(Of DocReference).GetEnumerator
        Return list_1.GetEnumerator
    End Function

    Default Public ReadOnly Property Item(ByVal index As Integer) As DocReference
        Get
            ' The index is 1-based: Item(1) returns the first entry.
            Return list_1.Item(index - 1)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal key As String) As DocReference
        Get
            Return dictionary_1.Item(key)
        End Get
    End Property

    Public Function TryGetValue(ByVal key As String, ByRef item As DocReference) As Boolean
        Return dictionary_1.TryGetValue(key, item)
    End Function

    Public Function TryAdd(ByVal item As DocReference, ByVal key As String) As Boolean
        If Not Me.ContainsKey(key) Then
            Me.AddWithKey(item, key)
            Return True
        End If
        Return False
    End Function

    Public Function ContainsKey(ByVal key As String) As Boolean
        Return dictionary_1.ContainsKey(key)
    End Function

    Public Function Remove(ByVal key As String) As Boolean
        Dim value As DocReference = Nothing
        If dictionary_1.TryGetValue(key, value) Then
            dictionary_1.Remove(key)
            For i As Integer = 0 To list_1.Count - 1
                ' Only the first entry that is the same object is removed.
                If list_1.Item(i) Is value Then
                    list_1.RemoveAt(i)
                    Exit For
                End If
            Next
            Return True
        End If
        Return False
    End Function

    Public Overrides Function ToString() As String
        ToString = list_1.ToString
    End Function

End Class
