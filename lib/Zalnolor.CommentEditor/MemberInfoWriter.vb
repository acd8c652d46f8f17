Imports System.Text

''' <summary>
''' Writes a MemberInfo back as an XML documentation comment. UpdateCommentXML builds the lines;
''' each writer stores them where its comment lives.
''' </summary>
Public MustInherit Class MemberInfoWriter

    ''' <summary>The member to write.</summary>
    Public Property MemberInfo() As MemberInfo

    ''' <summary>The XML names of the user-defined tags, set by the editor from its SettingsInfo.</summary>
    Friend UserTagNames As String() = New String() {}

    ''' <summary>True when the comment is written into source code.</summary>
    Public MustOverride ReadOnly Property SupportsSourceCode() As Boolean

    ''' <summary>Writes MemberInfo's comment; moveCursor places the caret in it.</summary>
    Public MustOverride Sub WriteInfo(Optional ByVal moveCursor As Boolean = False)

    ''' <summary>
    ''' Builds the comment lines, without comment prefixes, from MemberInfo. The summary is always
    ''' written, as is every parameter and type parameter; other sections only when they have
    ''' text or entries.
    ''' </summary>
    Public Function UpdateCommentXML() As StringCollection
        Dim info As MemberInfo = Me.MemberInfo
        Dim lines As New StringCollection()

        AddBlock(lines, "summary", info.Summary, True)
        For Each item As ListMemberItem In info.TypeParams
            AddElement(lines, "typeparam", " name=""" & EscapeAttribute(ParameterName(item)) & """", item.Label, False)
        Next
        For Each item As ListMemberItem In info.Params
            AddElement(lines, "param", " name=""" & EscapeAttribute(ParameterName(item)) & """", item.Label, False)
        Next
        AddBlock(lines, "remarks", info.Remarks, False)
        If info.MemberType = MemberInfo.MemTypes.mtProperty Then
            AddBlock(lines, "value", info.Returns, False)
        Else
            AddBlock(lines, "returns", info.Returns, False)
        End If
        AddBlock(lines, "example", info.Example, False)
        For Each item As ListMemberItem In info.Exceptions
            AddElement(lines, "exception", " cref=""" & EscapeAttribute(item.Name) & """", item.Label, True)
        Next
        For Each item As ListMemberItem In info.Permissions
            AddElement(lines, "permission", " cref=""" & EscapeAttribute(item.Name) & """", item.Label, True)
        Next
        If info.ThreadSafety.IsDefined Then
            AddElement(lines, "threadsafety", " static=""" & info.ThreadSafety.Static.ToString().ToLower() & _
                       """ instance=""" & info.ThreadSafety.Instance.ToString().ToLower() & """", _
                       info.ThreadSafety.CustomText, True)
        End If
        For Each item As ListMemberItem In info.See
            AddElement(lines, "seealso", LinkAttribute(item.Name), LinkLabel(item), True)
        Next
        For Each group As ListMemberItemCollection In info.Settings
            For Each item As ListMemberItem In group
                Dim attributes As String = " param=""" & EscapeAttribute(ParameterName(item)) & """"
                If item.Constant.Length > 0 Then attributes &= " const=""" & EscapeAttribute(item.Constant) & """"
                If item.ConstantValue.Length > 0 Then attributes &= " value=""" & EscapeAttribute(item.ConstantValue) & """"
                AddElement(lines, "set", attributes, item.Label, False)
            Next
        Next
        AddText(lines, "version", info.Version)
        AddText(lines, "author", info.Author)
        AddText(lines, "revision", info.Revision)
        AddText(lines, "includesource", info.Includesource)
        AddText(lines, "compilewhen", info.Compilewhen)
        For i As Integer = 0 To Math.Min(UserTagNames.Length, info.UserTagValues.Length) - 1
            AddText(lines, UserTagNames(i), info.UserTagValues(i))
        Next
        For Each include As IncludeInfo In info.Includes
            lines.Add("<include file=""" & EscapeAttribute(include.File) & """ path=""" & EscapeAttribute(include.Path) & """/>")
        Next
        If info.UnknownTopLevelTags.Trim().Length > 0 Then AddLines(info.UnknownTopLevelTags, lines)
        Return lines
    End Function

    ''' <summary>
    ''' Adds each line of a section's text. A writer whose comments mark the line ends that must
    ''' stay (the $EOL$ markers) overrides it.
    ''' </summary>
    Protected Overridable Sub AddLines(ByVal text As String, ByVal lines As StringCollection)
        For Each line As String In SplitLines(text)
            lines.Add(line)
        Next
    End Sub

    ''' <summary>Adds "&lt;tag&gt;", the text's lines and "&lt;/tag&gt;", each on its own line.</summary>
    Private Sub AddBlock(ByVal lines As StringCollection, ByVal tag As String, ByVal text As String, ByVal always As Boolean)
        If text.Trim().Length = 0 AndAlso Not always Then Return
        lines.Add("<" & tag & ">")
        If text.Trim().Length > 0 Then AddLines(text, lines)
        lines.Add("</" & tag & ">")
    End Sub

    ''' <summary>Adds a short element with its text, if it has any.</summary>
    Private Sub AddText(ByVal lines As StringCollection, ByVal tag As String, ByVal text As String)
        If text IsNot Nothing AndAlso text.Trim().Length > 0 Then AddElement(lines, tag, String.Empty, text, False)
    End Sub

    ''' <summary>
    ''' Adds "&lt;tag attributes&gt;text&lt;/tag&gt;"; a text of several lines spreads over as
    ''' many lines. Without text, selfClosing gives "&lt;tag attributes/&gt;".
    ''' </summary>
    Private Sub AddElement(ByVal lines As StringCollection, ByVal tag As String, ByVal attributes As String, _
                           ByVal text As String, ByVal selfClosing As Boolean)
        If text.Length = 0 AndAlso selfClosing Then
            lines.Add("<" & tag & attributes & "/>")
            Return
        End If
        Dim textLines As New StringCollection()
        AddLines(text, textLines)
        Dim parts As String() = textLines.ToArray()
        parts(0) = "<" & tag & attributes & ">" & parts(0)
        parts(parts.Length - 1) &= "</" & tag & ">"
        For Each part As String In parts
            lines.Add(part)
        Next
    End Sub

    ''' <summary>A link whose name starts with "^" is an href, any other a cref.</summary>
    Private Shared Function LinkAttribute(ByVal name As String) As String
        If name.StartsWith("^") Then Return " href=""" & EscapeAttribute(name.Substring(1)) & """"
        Return " cref=""" & EscapeAttribute(name) & """"
    End Function

    ''' <summary>The link's label; an empty one becomes the name's last part unless the item forbids it.</summary>
    Private Shared Function LinkLabel(ByVal item As ListMemberItem) As String
        If item.Label.Length > 0 OrElse item.DontAutoGenerateLabelIfEmpty Then Return item.Label
        Dim name As String = item.Name.TrimStart("^"c)
        If name.IndexOf("("c) >= 0 Then name = name.Substring(0, name.IndexOf("("c))
        Return name.Substring(name.LastIndexOfAny(New Char() {":"c, "."c, "/"c, "\"c}) + 1)
    End Function

    Private Shared Function ParameterName(ByVal item As ListMemberItem) As String
        If item.Parameter.Length > 0 Then Return item.Parameter
        Return item.Name
    End Function

    Private Shared Function SplitLines(ByVal text As String) As String()
        Return text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(New Char() {ChrW(10)})
    End Function

    ''' <summary>Escapes a text for an attribute value in double quotes.</summary>
    Private Shared Function EscapeAttribute(ByVal value As String) As String
        Dim sb As New StringBuilder(value)
        sb.Replace("&", "&amp;")
        sb.Replace("<", "&lt;")
        sb.Replace(">", "&gt;")
        sb.Replace("""", "&quot;")
        Return sb.ToString()
    End Function

End Class
