' Holds System.Type objects in a dictionary keyed by name, by default each type's FullName, and
' enumerates them as plain types. Adding goes through Dictionary.Add, so a key already present
' throws instead of replacing the stored type. The indexer throws for a missing key, while
' TryGetType, ContainsName and RemoveByName report the outcome as a Boolean.
Imports System.Text

Friend Class TypeCollection
    Implements IEnumerable(Of System.Type)

    Private _types As New Dictionary(Of String, System.Type)

    Public Sub Add(ByVal item As System.Type)
        AddWithName(item, item.FullName)
    End Sub

    ''' <summary>
    ''' The key need not be the type's FullName; lookups and removal use whatever key was given
    ''' here.
    ''' </summary>
    Public Sub AddWithName(ByVal item As System.Type, ByVal key As String)
        _types.Add(key, item)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return _types.Count
        End Get
    End Property

    Private Function System_Collections_IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of System.Type) Implements System.Collections.Generic.IEnumerable(Of System.Type).GetEnumerator
        ' Yields the stored types only, not their keys, in the dictionary's own order.
        Return _types.Values.GetEnumerator()
    End Function

    Default Public ReadOnly Property Item(ByVal key As String) As System.Type
        Get
            Return _types.Item(key)
        End Get
    End Property

    Public Function TryGetType(ByVal key As String, ByRef value As System.Type) As Boolean
        Return _types.TryGetValue(key, value)
    End Function

    Public Function ContainsName(ByVal key As String) As Boolean
        Return _types.ContainsKey(key)
    End Function

    Public Function RemoveByName(ByVal key As String) As Boolean
        Return _types.Remove(key)
    End Function

    Public Overrides Function ToString() As String
        Return ToString(1, 10)
    End Function

    Public Overloads Function ToString(ByVal startIndex As Integer, ByVal length As Integer) As String
        Dim sb As New StringBuilder("TypeCollection (")
        sb.Append(_types.Count)
        sb.Append(" items)")

        Dim position As Integer = 1
        For Each item As System.Type In _types.Values
            ' Positions count from 1; an item is listed when startIndex <= position < startIndex +
            ' length. So the default call lists items 1 to 10, and (3, 2) lists items 3 and 4,
            ' each on its own line after the count header.
            If position >= startIndex And position < startIndex + length Then
                sb.Append(vbCrLf)
                sb.Append("(")
                sb.Append(position.ToString())
                sb.Append(") ")
                sb.Append(item.FullName)
            End If
            position += 1
        Next
        Return sb.ToString()
    End Function
End Class
