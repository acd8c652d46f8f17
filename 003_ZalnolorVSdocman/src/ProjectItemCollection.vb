' Holds project items both in insertion order and under a string key, so callers can enumerate in
' a stable order and also look items up by key. Add writes to both stores and Remove deletes from
' both, which keeps them in step. Enumeration reads the list, while Count, lookup and ContainsKey
' read the dictionary. SortItems reorders only the list, by each item's path relative to its
' containing project, and Rekey builds a new collection keyed by that relative path.
Imports EnvDTE

Friend Class ProjectItemCollection
    Implements IEnumerable(Of ProjectItem)

    Private _itemsByKey As New Dictionary(Of String, ProjectItem)
    Private _items As New List(Of ProjectItem)

    ''' <summary>
    ''' Sorts internal list by the item paths.
    ''' </summary>
    Friend Sub SortItems()
        Dim rootPath As String = Nothing
        Try
            If Count > 0 Then
                ' Every item is compared relative to the first item's project path; any exception
                ' is swallowed and leaves the list in its earlier order.
                rootPath = DteProjectHelper.GetContainingProjectPath(_items(0))
                _items.Sort(New PathComparer(rootPath))
            End If
        Catch
        End Try
    End Sub


    Friend Function Rekey() As ProjectItemCollection
        Dim result As New ProjectItemCollection
        Dim rootPath As String = Nothing

        ' The root path is read once, from the first enumerated item. Each key is the item's path
        ' relative to that root, so two items with the same relative path make Add throw.
        For Each item As ProjectItem In Me
            If rootPath Is Nothing Then rootPath = DteProjectHelper.GetContainingProjectPath(item)
            Dim key As String = DteProjectHelper.GetProjectItemRelativePath(item, rootPath)
            result.Add(item, key)
        Next

        Return result
    End Function

    Public Sub Add(ByVal item As ProjectItem, ByVal key As String)
        ' The dictionary is written first, so a duplicate key throws before the list changes and
        ' both stores keep the same size.
        _itemsByKey.Add(key, item)
        _items.Add(item)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return _itemsByKey.Count
        End Get
    End Property
    Private Function GetEnumeratorObj() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _items.GetEnumerator
    End Function
    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of ProjectItem) Implements System.Collections.Generic.IEnumerable(Of ProjectItem).GetEnumerator
        Return _items.GetEnumerator
    End Function

    Default Public ReadOnly Property Item(ByVal key As String) As ProjectItem
        Get
            Return _itemsByKey.Item(key)
        End Get
    End Property


    Public Function TryGetValue(ByVal key As String, ByRef item As ProjectItem) As Boolean
        Return _itemsByKey.TryGetValue(key, item)
    End Function

    Public Function ContainsKey(ByVal key As String) As Boolean
        Return _itemsByKey.ContainsKey(key)
    End Function

#Region " Remove methods "

    Public Function Remove(ByVal key As String) As Boolean
        Dim item As ProjectItem = Nothing
        If _itemsByKey.TryGetValue(key, item) Then
            _itemsByKey.Remove(key)
            ' The list has no keys, so the item is found by reference identity.
            For i As Integer = 0 To _items.Count - 1
                If _items.Item(i) Is item Then
                    _items.RemoveAt(i)
                    Return True
                End If
            Next
            Return True
        End If
        Return False
    End Function
#End Region
    Public Overrides Function ToString() As String
        Return _itemsByKey.ToString
    End Function

    Friend Class PathComparer
        Implements IComparer(Of ProjectItem)

        Private _rootPath As String = Nothing

        Sub New(ByVal rootPath As String)
            _rootPath = rootPath
        End Sub

        Private Function Compare(ByVal x As ProjectItem, ByVal y As ProjectItem) As Integer Implements System.Collections.Generic.IComparer(Of EnvDTE.ProjectItem).Compare
            Try
                Dim key_x As String = DteProjectHelper.GetProjectItemRelativePath(x, _rootPath)
                Dim key_y As String = DteProjectHelper.GetProjectItemRelativePath(y, _rootPath)
                ' Binary comparison orders by character code, so "B" sorts before "a". In the
                ' Catch below, a path that cannot be resolved compares as equal.
                Return StrComp(key_x, key_y, CompareMethod.Binary)
            Catch
                Return 0
            End Try
        End Function
    End Class

End Class
