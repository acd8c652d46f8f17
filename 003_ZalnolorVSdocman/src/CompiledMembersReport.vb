' Builds a plain-text report of how many code members of each kind a CommentRepository holds and
' how many of them carry an XML comment. BuildMemberSummary pairs each caption with one or more of
' the repository's member collections. CountMembers sums the totals and commented members across
' the collections of one pair, and FormatLine turns the two counts into one report line or drops
' it. Custom topics come last and show only a total.
Imports System.Text

Friend Class CompiledMembersReport

    Public Shared Function BuildMemberSummary(ByVal repository As CommentRepository, ByVal includeEmpty As Boolean) As String

        Dim builder As New StringBuilder()
        builder.AppendLine("COMPILED MEMBERS (total / with XML comment):")

        ' Each entry maps a caption to an array of collections, so several collections can share
        ' one report line; the order of this list is the line order of the report.
        Dim captionGroups As New List(Of KeyValuePair(Of String, CodeMemberCollection()))()
        Dim pairs As KeyValuePair(Of String, CodeMemberCollection())
        pairs = New KeyValuePair(Of String, CodeMemberCollection())("Namespaces", New CodeMemberCollection() {repository._namespaces})
        captionGroups.Add(pairs)
        pairs = New KeyValuePair(Of String, CodeMemberCollection())("Classes", New CodeMemberCollection() {repository._modules})
        captionGroups.Add(pairs)
        pairs = New KeyValuePair(Of String, CodeMemberCollection())("Interfaces", New CodeMemberCollection() {repository._interfaces})
        captionGroups.Add(pairs)
        pairs = New KeyValuePair(Of String, CodeMemberCollection())("Structures", New CodeMemberCollection() {repository._structures})
        captionGroups.Add(pairs)
        pairs = New KeyValuePair(Of String, CodeMemberCollection())("Enumerations", New CodeMemberCollection() {repository._enumerations})
        captionGroups.Add(pairs)
        pairs = New KeyValuePair(Of String, CodeMemberCollection())("Delegates", New CodeMemberCollection() {repository._delegates})
        captionGroups.Add(pairs)
        pairs = New KeyValuePair(Of String, CodeMemberCollection())("Events", New CodeMemberCollection() {repository._events})
        captionGroups.Add(pairs)
        ' Methods and Declare statements are merged into one line: 5 methods with 3 commented and
        ' 2 declares with 1 commented give "Methods: 7 / 4".
        pairs = New KeyValuePair(Of String, CodeMemberCollection())("Methods", New CodeMemberCollection() {repository._methods, repository._declares})
        captionGroups.Add(pairs)
        pairs = New KeyValuePair(Of String, CodeMemberCollection())("Extension methods", New CodeMemberCollection() {repository._extensionMethods})
        captionGroups.Add(pairs)
        pairs = New KeyValuePair(Of String, CodeMemberCollection())("Properties", New CodeMemberCollection() {repository._properties})
        captionGroups.Add(pairs)
        pairs = New KeyValuePair(Of String, CodeMemberCollection())("Attached properties", New CodeMemberCollection() {repository._attachedProperties})
        captionGroups.Add(pairs)
        pairs = New KeyValuePair(Of String, CodeMemberCollection())("Variables (fields)", New CodeMemberCollection() {repository._variables})
        captionGroups.Add(pairs)
        pairs = New KeyValuePair(Of String, CodeMemberCollection())("Constants", New CodeMemberCollection() {repository._constants})
        captionGroups.Add(pairs)

        Dim result As String
        For Each pairs In captionGroups
            result = CountMembers(pairs.Value, pairs.Key, includeEmpty)
            ' An empty result means the group had no members and includeEmpty was False, so no
            ' blank line is written.
            If Not String.IsNullOrEmpty(result) Then builder.AppendLine(result)
        Next

        ' Custom topics are counted without the number of XML comments.
        result = FormatLine(repository._mergedTopics.Count, -1, "Custom topics", includeEmpty)

        If Not String.IsNullOrEmpty(result) Then builder.AppendLine(result)

        Return builder.ToString
    End Function

    Private Shared Function CountMembers(ByVal collections() As CodeMemberCollection, ByVal caption As String, ByVal includeEmpty As Boolean) As String

        Dim commented As Integer = 0
        Dim total As Integer = 0
        ' The total comes from each collection's Count, while the commented count visits every
        ' member, so both counts cover all collections of the group.
        For Each collection As CodeMemberCollection In collections
            total += collection.Count
            For Each member As CodeMember2 In collection
                If member.HasComment Then commented += 1
            Next
        Next

        Return FormatLine(total, commented, caption, includeEmpty)

    End Function

    Private Shared Function FormatLine(ByVal total As Integer, ByVal commented As Integer, ByVal caption As String, ByVal includeEmpty As Boolean) As String

        ' A zero total is dropped unless includeEmpty is set, in which case a line such as
        ' "Events: 0 / 0" is still written.
        If total <= 0 AndAlso Not includeEmpty Then Return ""

        ' A negative commented count selects the short form: a total of 3 with -1 gives "Custom
        ' topics: 3".
        If commented >= 0 Then
            Return String.Format("{0}: {1} / {2}", caption, total, commented)
        Else
            Return String.Format("{0}: {1}", caption, total)
        End If

    End Function

End Class
