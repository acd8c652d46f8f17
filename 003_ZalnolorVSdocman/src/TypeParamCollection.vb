' Holds a type's parameters as a one-based list that starts on a shared empty list and gets its
' own list on the first Add, so empty instances allocate nothing. Item and RemoveAt subtract one
' from the index, so Item(1) is the first parameter. ContainsName searches by parameter name.
Option Explicit On
Option Strict On

Friend Class TypeParamCollection
  Implements IEnumerable(Of ITypeParameter)

  Private Shared EmptyCollection As New List(Of ITypeParameter)
  Private coll As List(Of ITypeParameter) = EmptyCollection

  ''' <summary>
  ''' Swapping in a new list whenever the current one is empty keeps the shared list from ever being
  ''' added to.
  ''' </summary>
  Public Sub Add(ByVal iface As ITypeParameter)
    If coll.Count = 0 Then
      coll = New List(Of ITypeParameter)
    End If
    coll.Add(iface)
  End Sub

  Public ReadOnly Property Count() As Integer
    Get
      Return coll.Count
    End Get
  End Property

#Region "Implements IEnumerable"
  Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
    Return DirectCast(coll.GetEnumerator(), IEnumerator)
  End Function

  Public Function GetEnumerator() As IEnumerator(Of ITypeParameter) Implements IEnumerable(Of ITypeParameter).GetEnumerator
    Return coll.GetEnumerator()
  End Function

#End Region

  Default Public ReadOnly Property Item(ByVal index As Integer) As ITypeParameter
    Get
      Return coll.Item(index - 1)
    End Get
  End Property

  Public Sub RemoveAt(ByVal index As Integer)
    Me.coll.RemoveAt(index - 1)
  End Sub

  ''' <summary>
  ''' Exact, case-sensitive match on Name; an empty collection returns False.
  ''' </summary>
  Public Function ContainsName(ByVal interf As String) As Boolean
    For Each Ir As ITypeParameter In Me
      If Ir.Name.Equals(interf) Then
        Return True
      End If
    Next
    Return False
  End Function

  Public Overrides Function ToString() As String
    Return Me.coll.ToString()
  End Function

End Class
