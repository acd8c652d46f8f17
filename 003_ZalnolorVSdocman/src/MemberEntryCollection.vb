''' <summary>
''' Keeps ParamInfo items in a one-based list: Item(1) and RemoveAt(1) address the first element.
''' Every instance starts on one shared empty list and swaps in its own list when Add finds the
''' current list empty, so empty collections allocate nothing and the shared list is never added to.
''' Enumeration walks whichever list is current.
''' </summary>
Friend Class MemberEntryCollection
  Implements IEnumerable(Of ParamInfo)

  Private Shared EmptyCollection As New List(Of ParamInfo)
  Private coll As List(Of ParamInfo) = EmptyCollection

  Public Sub Add(ByVal param As ParamInfo)
    If coll.Count = 0 Then
      coll = New List(Of ParamInfo)
    End If
    coll.Add(param)
  End Sub

  Public ReadOnly Property Count() As Integer
    Get
      Return coll.Count
    End Get
  End Property

#Region "Implements IEnumerable"
  Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
    Return coll.GetEnumerator()
  End Function

  Public Function GetEnumerator() As IEnumerator(Of ParamInfo) Implements IEnumerable(Of ParamInfo).GetEnumerator
    Return coll.GetEnumerator()
  End Function

#End Region

  Default Public ReadOnly Property Item(ByVal index As Integer) As ParamInfo
    Get
      Return coll.Item(index - 1)
    End Get
  End Property

  Public Sub RemoveAt(ByVal index As Integer)
    Me.coll.RemoveAt(index - 1)
  End Sub

  Public Overrides Function ToString() As String
    Return Me.coll.ToString()
  End Function

End Class
