''' <summary>
''' Holds DocReference entries in insertion order in a list, with an optional string-keyed
''' dictionary over some of them. Both containers start as shared empty instances, and each is
''' swapped for a private one on first insertion, so nothing is ever added to the shared ones. Add
''' puts an entry only in the list, while AddWithKey and TryAdd put it in both. Count and
''' enumeration therefore see every entry, but key lookups see only keyed ones.
''' </summary>
Friend Class EntryCollection
    Implements IEnumerable(Of DocReference)

    'static data container
    Private Shared _emptyDictionary As New Dictionary(Of String, DocReference)
    Private Shared _emptyList As New List(Of DocReference)

    'default data container referenced to static one
    Private _dictionary As Dictionary(Of String, DocReference) = EntryCollection._emptyDictionary
    Private _list As List(Of DocReference) = EntryCollection._emptyList

    ''' <summary>
    ''' Copies each entry with Duplicate in list order, all without keys, so ContainsKey is false on
    ''' the copy for any key. Any exception while copying yields an empty collection, not a partial
    ''' one.
    ''' </summary>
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

    ''' <summary>
    ''' Like Clone, but each copy is keyed by its Label, and the first entry with a given Label gets
    ''' the key.
    ''' </summary>
    Friend Function CloneWithKeys() As EntryCollection
        Try
            Dim result As New EntryCollection()

            For Each entry As DocReference In Me
                ' An entry with a repeated or null Label is kept, but only in the list, without a key.
                Dim copy As DocReference = entry.Duplicate()
                If entry.Label Is Nothing OrElse Not result.TryAdd(copy, entry.Label) Then
                    result.Add(copy)
                End If
            Next

            Return result
        Catch
            Return New EntryCollection() ' empty
        End Try
    End Function

    Public Sub Add(ByVal item As DocReference)
        ' A count of zero means the shared empty list, or an own list emptied by Remove. Either is
        ' swapped for a private list before adding.
        If _list.Count = 0 Then
            _list = New List(Of DocReference)
        End If
        _list.Add(item)
    End Sub

    Public Sub AddWithKey(ByVal item As DocReference, ByVal key As String)
        ' A duplicate key makes Dictionary.Add throw before the list is touched, so the two
        ' containers stay in step.
        If _dictionary Is _emptyDictionary Then
            _dictionary = New Dictionary(Of String, DocReference)
        End If
        _dictionary.Add(key, item)
        If _list.Count = 0 Then
            _list = New List(Of DocReference)
        End If
        _list.Add(item)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return _list.Count
        End Get
    End Property

    Private Function ienumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Me.GetEnumerator
    End Function

    Public Function GetEnumerator() As IEnumerator(Of DocReference) Implements IEnumerable(Of DocReference).GetEnumerator
        Return _list.GetEnumerator
    End Function

    ''' <summary>
    ''' Positions are one-based: Item(1) is the first entry, and Item(0) raises an out-of-range
    ''' error from the list.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As DocReference
        Get
            Return _list.Item(index - 1)
        End Get
    End Property

    ''' <summary>
    ''' An unknown key raises KeyNotFoundException from the dictionary, which TryGetValue avoids.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal key As String) As DocReference
        Get
            Return _dictionary.Item(key)
        End Get
    End Property

    Public Function TryGetValue(ByVal key As String, ByRef item As DocReference) As Boolean
        Return _dictionary.TryGetValue(key, item)
    End Function

    Public Function TryAdd(ByVal item As DocReference, ByVal key As String) As Boolean
        If Not Me.ContainsKey(key) Then
            Me.AddWithKey(item, key)
            Return True
        End If
        Return False
    End Function

    Public Function ContainsKey(ByVal key As String) As Boolean
        Return _dictionary.ContainsKey(key)
    End Function

    ''' <summary>
    ''' Works only on keyed entries. The list scan compares references, so only the exact object
    ''' stored under the key is removed from the list.
    ''' </summary>
    Public Function Remove(ByVal key As String) As Boolean
        Dim value As DocReference = Nothing
        If _dictionary.TryGetValue(key, value) Then
            _dictionary.Remove(key)
            For i As Integer = 0 To _list.Count - 1
                If _list.Item(i) Is value Then
                    _list.RemoveAt(i)
                    Exit For
                End If
            Next
            Return True
        End If
        Return False
    End Function

    Public Overrides Function ToString() As String
        ' List.ToString gives the list's type name, not the entries.
        ToString = _list.ToString
    End Function

End Class
