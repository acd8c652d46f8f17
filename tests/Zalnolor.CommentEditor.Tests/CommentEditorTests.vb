Imports Zalnolor.CommentEditor

Public Class CommentEditorTests

    ''' <summary>The comment of the member, one line a string, in the order the writer writes.</summary>
    Private Shared ReadOnly Comment As String() = {
        "<summary>",
        "Gets the <see cref=""T:Ns.Item"" /> at an index.",
        "</summary>",
        "<typeparam name=""T"">The item type.</typeparam>",
        "<param name=""index"">The 0-based index.</param>",
        "<remarks>",
        "Counts &lt;b&gt; from zero.",
        "Second line.",
        "</remarks>",
        "<returns>",
        "The item.",
        "</returns>",
        "<exception cref=""T:System.ArgumentException"">When out of range.</exception>",
        "<threadsafety static=""true"" instance=""false""/>",
        "<seealso cref=""T:Ns.List""/>",
        "<seealso href=""http://example.com/items"">Items</seealso>",
        "<set param=""index"" const=""Zero"" value=""0"">First item</set>",
        "<version>1.0</version>",
        "<audience>Developers</audience>",
        "<include file=""more.xml"" path=""doc/member""/>",
        "<overloads>Several forms.</overloads>"}

    ''' <summary>Fills MemberInfo from Comment the way the add-in's CommentReader does.</summary>
    Private Class TestReader
        Inherits MemberInfoReader

        ''' <summary>
        ''' Sets up the member exactly as a reader would from Comment: each field matches one line
        ''' or block of it, so the writer's output can be compared with Comment line for line.
        ''' </summary>
        Public Overrides Sub ReadInfo()
            MemberInfo = New MemberInfo()
            MemberInfo.MemberType = MemberInfo.TypeString2memberType("Smethod")
            MemberInfo.IsFunctionWithReturnValue = True
            MemberInfo.Name = "GetItem"
            MemberInfo.HadComment = True
            MemberInfo.Summary = "Gets the <see cref=""T:Ns.Item"" /> at an index."
            MemberInfo.TypeParams.Add(New ListMemberItem With {.Name = "T", .Parameter = "T", .Label = "The item type."})
            MemberInfo.Params.Add(New ListMemberItem With {.Name = "index", .Parameter = "index", .Comment = "Integer", .Label = "The 0-based index."})
            ' Two remark lines joined by CRLF; the writer is expected to give them back as two
            ' lines, with the escaped entities left as they are.
            MemberInfo.Remarks = "Counts &lt;b&gt; from zero." & vbCrLf & "Second line."
            MemberInfo.Returns = "The item."
            MemberInfo.Exceptions.Add(New ListMemberItem With {.Name = "T:System.ArgumentException", .Label = "When out of range.", .DontAutoGenerateLabelIfEmpty = True})
            MemberInfo.ThreadSafety.IsDefined = True
            MemberInfo.ThreadSafety.Static = True
            MemberInfo.See.Add(New ListMemberItem With {.Name = "T:Ns.List", .DontAutoGenerateLabelIfEmpty = True})
            ' A leading caret marks the name as an href rather than a cref: the expected line for
            ' this item is the seealso with an href attribute and the label as its text.
            MemberInfo.See.Add(New ListMemberItem With {.Name = "^http://example.com/items", .Label = "Items", .DontAutoGenerateLabelIfEmpty = True})
            Dim setGroup As New ListMemberItemCollection()
            setGroup.Add(New ListMemberItem With {.Parameter = "index", .Constant = "Zero", .ConstantValue = "0", .Label = "First item"})
            ' A group holding one item becomes the single set line of Comment.
            MemberInfo.Settings.Add(setGroup, Nothing, Nothing, Nothing)
            MemberInfo.Version = "1.0"
            ' Values line up with the settings' user tags; there is only "audience", so this one
            ' value gives the audience line.
            MemberInfo.UserTagValues = New String() {"Developers"}
            MemberInfo.Includes.Add(New IncludeInfo With {.File = "more.xml", .Path = "doc/member"})
            ' Written out unchanged, as the last line of Comment.
            MemberInfo.UnknownTopLevelTags = "<overloads>Several forms.</overloads>"
        End Sub
    End Class

    Private Class TestWriter
        Inherits MemberInfoWriter

        ''' <summary>
        ''' Written keeps the lines of the latest write and Writes counts the writes, so a test can
        ''' tell whether Apply wrote at all.
        ''' </summary>
        Public Written As List(Of String)
        Public Writes As Integer

        Public Overrides ReadOnly Property SupportsSourceCode() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides Sub WriteInfo(Optional ByVal moveCursor As Boolean = False)
            ' UpdateCommentXML renders the editor's current MemberInfo; ToList turns it into plain
            ' lines that Assert.Equal compares item by item.
            Written = UpdateCommentXML().ToList()
            Writes += 1
        End Sub
    End Class

    ''' <summary>
    ''' Searches child controls at every depth by Name and casts the first match; with no match,
    ''' indexing the empty result throws.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal editor As CommentEditorCtl, ByVal name As String) As T
        Return CType(editor.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub EditedCommentReachesTheWriterAsTheReadCommentPlusTheEdit()
        Dim writer As New TestWriter()
        ' "audience" is listed as the only user tag, which TestReader's UserTagValues fills.
        Dim settings As New SettingsInfo("'''", New String() {"audience"}, "help.chm", Nothing, "Help", "", "", "", Nothing, Color.Blue, Color.Gray)
        Using editor As New CommentEditorCtl()
            editor.Init(Nothing, Nothing, New TestReader(), writer, settings)
            editor.UpdateEditor()

            ' With nothing edited yet, Apply is expected not to call the writer.
            editor.Apply(False)
            Assert.Equal(0, writer.Writes)

            Find(Of TextBox)(editor, "SummaryBox").Text = "Gets the <see cref=""T:Ns.Item"" /> at a position." & vbCrLf & "Fails when the index is out of range."
            ' Cell 2 of row 0 is the description of the only parameter, index.
            Find(Of DataGridView)(editor, "ParametersGrid").Rows(0).Cells(2).Value = "The position."
            editor.Apply(False)

            ' Worked example: the summary's first line (index 1) is replaced and a new line goes
            ' in at index 2, so the param line moves from index 4 to 5 and is replaced there;
            ' every other line must come out exactly as read.
            Dim expected As New List(Of String)(Comment)
            expected(1) = "Gets the <see cref=""T:Ns.Item"" /> at a position."
            expected.Insert(2, "Fails when the index is out of range.")
            expected(5) = "<param name=""index"">The position.</param>"
            Assert.Equal(expected, writer.Written)
        End Using
    End Sub

    <Fact>
    Public Sub WordWrappingAndCollectionPositions()
        Dim lines As New StringCollection()
        lines.Add("  one two three four five")
        lines.Add("see <see cref=""T:Ns.Item"" /> here")
        lines.Add("<code>a = b + c + d</code>")
        lines.Add("unbreakable_word_longer_than_the_limit x")
        ' With a limit of 12: the indent is repeated on each wrapped line; the see element stays
        ' whole on a line of its own; the code element stays whole though it is 26 characters
        ' long; a word longer than the limit stands alone.
        Dim wrapped = New WordWrapper().MakeWordWrapping(lines, 12, CommentStyle.Xml).ToList()
        Assert.Equal(New String() {"  one two", "  three four", "  five",
                                   "see", "<see cref=""T:Ns.Item"" />", "here",
                                   "<code>a = b + c + d</code>",
                                   "unbreakable_word_longer_than_the_limit", "x"}, wrapped)

        ' Trace of the expected order: b goes in under key kb; a goes before position 1, giving a,
        ' b; d goes after position 2, giving a, b, d; c goes before the item with key kb, giving
        ' a, c, b, d. items(2) being "c" shows that positions count from 1.
        Dim items As New StringCollection()
        items.Add("b", "kb")
        items.Add("a", Nothing, 1, Nothing)
        items.Add("d", Nothing, Nothing, 2)
        items.Add("c", Nothing, "kb", Nothing)
        Assert.Equal(New String() {"a", "c", "b", "d"}, items.ToList())
        Assert.Equal("c", items(2))
        Assert.Equal(4, items.Count)
    End Sub

End Class
