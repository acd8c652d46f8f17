Friend Class CodeMemberCollection
    Implements IEnumerable(Of CodeMember2)

    'global empty collection
    Private Shared m_dictEmpty As New Dictionary(Of String, CodeMember2)
    ''' <summary>
    ''' These shared empties stand in until the first add, so collections that never get members
    ''' allocate nothing. AddWithCrefId swaps each one for a fresh instance before the first insert,
    ''' so the shared objects themselves are never written to.
    ''' </summary>
    Private Shared m_listEmpty As New List(Of KeyValuePair(Of String, CodeMember2))
    Private m_dictCodeMembers As Dictionary(Of String, CodeMember2) = m_dictEmpty
    Private m_listCodeMembers As List(Of KeyValuePair(Of String, CodeMember2)) = m_listEmpty

    'dictionary with cref Id's without parameter list as a dictionary key
    Private m_dictCodeMembersParmeterless As Dictionary(Of String, CodeMember2) = m_dictEmpty

    Public Function ContainsParameterlessId(ByVal id As String) As Boolean
        Return m_dictCodeMembersParmeterless.ContainsKey(id)
    End Function

    Public Function GetByParameterlessId(ByVal id As String) As CodeMember2
        Dim cm As CodeMember2 = Nothing
        ' Only the first member added under a given parameterless id is stored here, so with
        ' overloads this returns that first one.
        If m_dictCodeMembersParmeterless.TryGetValue(id, cm) Then
            Return cm
        End If
        Return Nothing
    End Function

    ' check if a different CodeMember2 with the same name and kind has a different parent
    Public Sub FlagAmbiguousMembers()
        'set all instances to NOT HasAmbiguousName
        Dim duplicate As New Dictionary(Of String, CodeMember2)
        ' HasAmbiguousName is reset on each member when the loop reaches it. The earlier member a match
        ' is found against has already been reset, so setting it to True below is not undone.
        For Each codeMember As CodeMember2 In Me
            codeMember.HasAmbiguousName = False
            ' Every later member is compared only with the first one seen under this key. For
            ' example, with A.Foo, B.Foo and a second A.Foo of the same kind, A.Foo and B.Foo are
            ' flagged, and the second A.Foo is not.
            Dim key As String = (codeMember.Name + codeMember.SymbolKind)
            Dim cm As CodeMember2 = Nothing
            If Not duplicate.TryGetValue(key, cm) Then
                duplicate.Add(key, codeMember)
                Continue For
            End If
            If Not cm.ParentFullName.Equals(codeMember.ParentFullName) Then
                codeMember.HasAmbiguousName = True
                cm.HasAmbiguousName = True
            End If
        Next
    End Sub

    Public Function MergeFrom(ByVal codeMembersToAdd As CodeMemberCollection) As CodeMemberCollection
        ' Keys are copied from the source as they are, not rebuilt from UniqueCrefId. If a key is
        ' already present, the add throws partway through, and the members merged before it stay
        ' added.
        For Each pair As KeyValuePair(Of String, CodeMember2) In codeMembersToAdd.m_listCodeMembers
            AddWithCrefId(pair.Value, pair.Key)
        Next
        Return Me
    End Function

    'add CodeMember2 to the collection(dictionary) using CrefID as a key.
    Public Sub Add(ByVal codeMember As CodeMember2)
        AddWithCrefId(codeMember, codeMember.UniqueCrefId)
    End Sub

    'add CodeMember2 to the collection(dictionary) 
    Public Sub AddWithCrefId(ByVal codeMember As CodeMember2, ByVal name As String)
        ' The throw comes before the list is touched, so the dictionary and the list stay in step.
        If m_dictCodeMembers.ContainsKey(name) Then
            Throw New ArgumentException("The specified Key already exists.")
        Else
            If m_dictCodeMembers Is m_dictEmpty Then
                m_dictCodeMembers = New Dictionary(Of String, CodeMember2)
            End If
            m_dictCodeMembers.Add(name, codeMember)
        End If
        ' A list is only ever empty while it is still the shared empty list or after all items
        ' have been removed. Swapping in a new one keeps the shared list unmodified.
        If m_listCodeMembers.Count = 0 Then
            m_listCodeMembers = New List(Of KeyValuePair(Of String, CodeMember2))
        End If
        Dim pair As New KeyValuePair(Of String, CodeMember2)(name, codeMember)
        m_listCodeMembers.Add(pair)

        'add to a dictionary without a parameter list in Cref ID as a key
        Try
            If m_dictCodeMembersParmeterless Is m_dictEmpty Then
                m_dictCodeMembersParmeterless = New Dictionary(Of String, CodeMember2)
            End If
            ' Overloads share a parameterless id, so the Add throws for the second and later ones.
            ' That error is swallowed on purpose so the first one is kept.
            m_dictCodeMembersParmeterless.Add(codeMember.UniqueCrefIdParameterless, codeMember)
        Catch
        End Try

    End Sub


    ' Remove element with the specified key if exists
    ' returns true if the element was found; otherwise, false.
    Public Function RemoveByCrefId(ByVal key As String) As Boolean
        Dim cm As CodeMember2 = Nothing
        If m_dictCodeMembers.TryGetValue(key, cm) Then
            Dim i As Integer
            Try
                m_dictCodeMembers.Remove(key)
                m_dictCodeMembersParmeterless.Remove(cm.UniqueCrefIdParameterless)
                For i = 0 To m_listCodeMembers.Count - 1
                    If m_listCodeMembers(i).Key.Equals(key) Then
                        m_listCodeMembers.RemoveAt(i)
                        Return True
                    End If
                Next
            Catch
            End Try
            ' This also returns True when the removal hit an exception or the key was missing from
            ' the list.
            Return True
        End If
        Return False
    End Function

    'items count
    Public ReadOnly Property Count() As Integer
        Get
            Return m_listCodeMembers.Count
        End Get
    End Property

    'enumerator
    Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' The non-generic enumerator yields KeyValuePair entries from the list, not CodeMember2
        ' values.
        Return m_listCodeMembers.GetEnumerator()
    End Function
    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of CodeMember2) Implements System.Collections.Generic.IEnumerable(Of CodeMember2).GetEnumerator
        Return New CodeMemberCollection.CodeMemberEnumerator(Me)
    End Function

    'Indexed property - index
    Default Public ReadOnly Property Item(ByVal index As Integer) As CodeMember2
        Get
            ' The index is 1-based, running from 1 to Count.
            Return m_listCodeMembers.Item(index - 1).Value
        End Get
    End Property

    'Indexed property - key
    Default Public ReadOnly Property Item(ByVal key As String) As CodeMember2
        Get
            Return m_dictCodeMembers.Item(key)
        End Get
    End Property

    'look up for specific element in the collection.
    Public Function TryGetByCrefId(ByVal key As String, ByRef value As CodeMember2) As Boolean
        Return m_dictCodeMembers.TryGetValue(key, value)
    End Function

    'try to find a codemember with the specified cref ID name.
    'if not found then add specified codemember into the collection
    Public Function TryAdd(ByVal codeMember As CodeMember2, ByVal name As String) As Boolean
        If Not ContainsCrefId(name) Then
            AddWithCrefId(codeMember, name)
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ContainsCrefId(ByVal cref As String) As Boolean
        Return m_dictCodeMembers.ContainsKey(cref)
    End Function

    Public Overrides Function ToString() As String
        Return m_listCodeMembers.ToString
    End Function

    'enumerator class
    Public Class CodeMemberEnumerator
        Implements IEnumerator(Of CodeMember2)

        Private m_index As Int32 = 0
        Private m_codeMembers As CodeMemberCollection
        Public Sub New(ByVal CodeMembers As CodeMemberCollection)
            m_codeMembers = CodeMembers
        End Sub
        Public ReadOnly Property Current() As CodeMember2 Implements System.Collections.Generic.IEnumerator(Of CodeMember2).Current
            Get
                ' MoveNext increments before Current is read, so m_index runs from 1 to Count,
                ' which matches the 1-based indexer.
                Return m_codeMembers(m_index)
            End Get
        End Property

        Private ReadOnly Property System_Collections_IEnumerator_Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return Me.Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If m_index < m_codeMembers.Count Then
                m_index += 1
                Return True
            Else
                Return False
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            m_index = 0
        End Sub

        Private disposedValue As Boolean = False        ' To detect redundant calls
        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' The enumerator holds no resources, so there is nothing to release here.
            If Not Me.disposedValue Then
            End If
            Me.disposedValue = True
        End Sub
#Region " IDisposable Support "
        ' Do not change or add Overridable to these methods.
        ' Put cleanup code in Dispose(ByVal disposing As Boolean).
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Class
