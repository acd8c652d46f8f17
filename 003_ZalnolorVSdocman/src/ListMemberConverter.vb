' Converts documentation reference entries and line lists into the item and string collection
' types used by the comment editor, and back.
Imports Zalnolor.CommentEditor

Friend Class ListMemberConverter

    Friend Shared Function ToListMemberItem(ByVal m As DocReference) As ListMemberItem

        ' Add member to the CommentEditor form list.
        Dim newListItem As New ListMemberItem
        newListItem.Comment = m.Qualifier
        newListItem.Constant = m.ConstantName
        newListItem.ConstantValue = m.ConstantValue
        newListItem.DontAutoGenerateLabelIfEmpty = m.UseRawText
        newListItem.Fullname = m.QualifiedName
        newListItem.Label = m.Label
        ' With no stripped prefix, a CrefName without a colon gets LinkPrefix in front, while one
        ' such as "T:Foo" is kept as is. Otherwise the name is marked with a leading ^.
        If m.PrefixStripped.Length = 0 Then
            If m.CrefName.IndexOf(":"c) < 0 Then
                newListItem.Name = m.LinkPrefix + m.CrefName
            Else
                newListItem.Name = m.CrefName
            End If
        Else
            newListItem.Name = "^" + m.CrefName
        End If
        newListItem.Parameter = m.ParameterName
        ' An empty full name falls back to the computed Name.
        If newListItem.Fullname.Length = 0 Then
            newListItem.Fullname = newListItem.Name
        End If
        Return newListItem
    End Function

    Friend Shared Function ToListMemberItemCollection(ByVal myList As EntryCollection) As ListMemberItemCollection

        Dim result As ListMemberItemCollection = New ListMemberItemCollection()
        For Each pl As DocReference In myList
            result.Add(ToListMemberItem(pl), Nothing, Nothing, Nothing)
        Next
        Return result

    End Function

    Friend Shared Function ToStringList(ByVal stBoxCol As StringCollection) As LineList

        Dim result As New LineList
        For Each line As String In stBoxCol
            result.Add(line)
        Next
        Return result
    End Function

    Friend Shared Function ToStringCollection(ByVal lines As LineList) As StringCollection

        Dim result As New StringCollection()
        ' Any exception stops the copy and returns the lines added so far.
        Try
            For Each line As String In lines
                result.Add(line, Nothing, Nothing, Nothing)
            Next
        Catch
        End Try
        Return result
    End Function

End Class
