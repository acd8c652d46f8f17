' Finds, reads and deletes the documentation comment above a code member, in either XML (''' or
' ///) form or the '** asterisk form, as allowed by the repository's comment-style preference.
' ReadDocComment and DeleteDocComment share one upward scan from the member's statement start. The
' scan skips blank lines and then climbs through single-line comment lines until it meets a
' non-comment line or a '** opener, which gives the block nextLine..maxLine. ReadDocComment
' returns those trimmed lines and records the detected form in the shared LastCommentStyle.
' DeleteDocComment removes the same lines from the buffer. StripCommentPrefixes removes the
' comment markers from such lines for a given style.
Imports EnvDTE
Imports Zalnolor.VSdocman.Settings

Friend Class CommentBlockReader

    ''' <summary>
    ''' Style found by the latest ReadDocComment call: Chm for XML, Html for asterisk, Default when
    ''' nothing was returned. It is shared, so each call overwrites it.
    ''' </summary>
    Friend Shared LastCommentStyle As OutputFormat

    ''' <summary>Preprocesses text of DocComments for parsing.</summary>
    ''' <param name="docComment">Text of DocComment to be prepared.</param>
    ''' <returns>Cleared text of DocComment.</returns>
    Friend Shared Function StripCommentPrefixes(ByVal docComment As LineList, _
    ByVal delim As String, Optional ByVal style As OutputFormat = OutputFormat.Html) As LineList
        Dim result As New LineList
        ' Each line is trimmed first. With Chm the delimiter and one following space are removed,
        ' so delim "'''" turns "''' <summary>" into "<summary>". Any other style removes one
        ' leading apostrophe, so "'** text" becomes "** text". Lines without the marker are kept,
        ' and the line count never changes.
        For Each line As String In docComment
            line = Trim(line)
            line = StringHelper.TrimLeadingBlanks(line)
            Select Case style
                Case OutputFormat.Chm
                    If line.StartsWith(delim) Then
                        line = Mid(line, Len(delim) + 1)
                        If line.StartsWith(" ") Then line = Mid(line, 2)
                    End If
                Case Else
                    If line.StartsWith("'") Then line = Mid(line, 2)
            End Select
            result.Add(line)
        Next
        Return result
    End Function

    ''' <summary>Obtains DocComments for given CodeMember.</summary>
    ''' <param name="member">CodeMember.</param>
    ''' <returns>DocComments of CodeMember.</returns>
    Friend Shared Function ReadDocComment(ByVal member As CodeMember2) As LineList

        Dim prefs As Preferences = member.Repository.Preferences
        Dim docComments As New LineList

        ' Reset first so every early return below leaves Default unless a comment is actually
        ' returned.
        LastCommentStyle = OutputFormat.Default
        If prefs.commentStyleRecognize = OutputFormat.Default Then Return docComments

        ' A non-empty code-model comment is returned directly with a language-specific prefix. If
        ' it is empty, only the Pdf preference, which enables both styles, goes on to scan the
        ' source text; other preferences return an empty list.
        If member.UsesDteDocComment Then
            Dim dteComment As String = member.DteDocComment
            If dteComment.Length <> 0 Then
                LastCommentStyle = OutputFormat.Chm
                If Not member.IsVisualBasic Then
                    Return LineList.FromTextWithPrefix(dteComment, "/// ")
                Else
                    Return LineList.FromTextWithPrefix(dteComment, "''' ")
                End If
            Else
                If prefs.commentStyleRecognize <> OutputFormat.Pdf Then
                    LastCommentStyle = OutputFormat.Default
                    Return New LineList
                End If
            End If
        End If

        ' Determine the start editPoint of the editing range.
        Dim point As EditPoint = member.StartPoint
        Dim nextLine As Integer = point.Line
        ' Scanning starts at the line FindStatementStartLine returns; a result of 1 or less leaves
        ' no line above for a comment.
        nextLine = CodeMember2.FindStatementStartLine(point, nextLine, member)
        point.MoveToLineAndOffset(nextLine, 1)

        If nextLine <= 1 Then
            ' No DocComment => return empty list
            Return docComments
        End If

        Dim lineText As String
        ' Steps up past blank lines; afterwards nextLine is the last non-blank line above the
        ' member, or 0 if only blank lines are above.
        nextLine -= 1
        For nextLine = nextLine To 1 Step -1
            lineText = GetLineText(nextLine, point)
            lineText = Trim(lineText)
            lineText = StringHelper.TrimLeadingBlanks(lineText)
            If lineText.Length <> 0 Then Exit For
            point.LineUp(1)
        Next

        ' maxLine is the bottom of the block. The loop climbs through comment lines; a '** line
        ' ends an asterisk block and any other non-comment line ends an XML block, each starting
        ' one line lower. Example: member at 10, ''' lines at 7–9, code at 6: maxLine 9, scan
        ' stops at 6, nextLine becomes 7.
        Dim maxLine As Integer = nextLine
        Dim style As OutputFormat = OutputFormat.Default
        For nextLine = nextLine To 1 Step -1
            lineText = GetLineText(nextLine, point)
            lineText = Trim(lineText)
            lineText = StringHelper.TrimLeadingBlanks(lineText)
            If lineText.StartsWith(member.SingleLineCommentPrefix) Then
                If IsAsteriskStyleRecognized(prefs) AndAlso lineText.StartsWith("'**") Then
                    style = OutputFormat.Html
                    nextLine += 1
                    Exit For
                End If
            Else
                If IsXmlStyleRecognized(prefs) Then
                    nextLine += 1
                    style = OutputFormat.Chm
                End If
                Exit For
            End If
        Next

        If nextLine = 0 Then
            nextLine = 1
        End If
        ' Default here means the climb reached the file top, or a non-comment line was met with
        ' XML disabled; with XML enabled the block is still taken as XML.
        If style = OutputFormat.Default Then
            If Not IsXmlStyleRecognized(prefs) Then
                Return docComments
            Else
                style = OutputFormat.Chm
            End If
        End If

        ' When maxLine is 0 nothing is collected and LastCommentStyle stays Default.
        If nextLine <= maxLine Then
            For nextLine = nextLine To maxLine
                docComments.Add(StringHelper.TrimLeadingBlanks(Trim(GetLineText(nextLine, point))))
            Next
            LastCommentStyle = style
        End If

        ' Keep only the XML comment lines.
        If style = OutputFormat.Chm Then
            Dim result As New LineList
            For Each line As String In docComments
                If line.StartsWith(member.XmlCommentLinePrefix) Then result.Add(line)
            Next
            docComments = result
            ' An XML block made only of ordinary comment lines counts as no comment.
            If docComments.Count = 0 Then LastCommentStyle = OutputFormat.Default
        End If

        Return docComments
    End Function

    ''' <summary>
    ''' Finds the block with the same scan as ReadDocComment and deletes its whole lines. The
    ''' returned edit point is at the line where the block began. Returns Nothing when recognition
    ''' is off or no block is found.
    ''' </summary>
    Friend Shared Function DeleteDocComment(ByVal member As CodeMember2) As EditPoint

        Dim prefs As Preferences = member.Repository.Preferences
        If prefs.commentStyleRecognize = OutputFormat.Default Then Return Nothing

        ' Determine the start point of current CodeMember.
        Dim point As EditPoint = member.StartPoint
        Dim nextLine As Integer = point.Line
        nextLine = CodeMember2.FindStatementStartLine(point, nextLine, member)
        point.MoveToLineAndOffset(nextLine, 1)

        If nextLine <= 1 Then
            ' No DocComment => return nothing
            Return Nothing
        End If

        Dim lineText As String
        nextLine -= 1
        For nextLine = nextLine To 1 Step -1
            lineText = GetLineText(nextLine, point)
            lineText = Trim(lineText)
            lineText = StringHelper.TrimLeadingBlanks(lineText)
            If lineText.Length <> 0 Then Exit For
            point.LineUp(1)
        Next

        Dim maxLine As Integer = nextLine
        Dim style As OutputFormat = OutputFormat.Default
        For nextLine = nextLine To 1 Step -1
            lineText = GetLineText(nextLine, point)
            lineText = Trim(lineText)
            lineText = StringHelper.TrimLeadingBlanks(lineText)
            If lineText.StartsWith(member.SingleLineCommentPrefix) Then
                ' Unlike ReadDocComment, nextLine is not advanced here, so the '** opening line
                ' falls inside the deleted range.
                If IsAsteriskStyleRecognized(prefs) AndAlso lineText.StartsWith("'**") Then
                    style = OutputFormat.Html
                    Exit For
                End If
            Else
                If IsXmlStyleRecognized(prefs) Then
                    nextLine += 1
                    style = OutputFormat.Chm
                End If
                Exit For
            End If
        Next

        If nextLine = 0 Then
            nextLine = 1
        End If

        If style = OutputFormat.Default Then
            If Not IsXmlStyleRecognized(prefs) Then
                Return Nothing
            Else
                style = OutputFormat.Chm
            End If
        End If

        If nextLine <= maxLine Then

            ' The end point moves past the end of maxLine by one character, so the line break
            ' after the block is deleted too.
            Dim start As EditPoint = point.CreateEditPoint()
            start.MoveToLineAndOffset(nextLine, 1)
            Dim ending As EditPoint = point.CreateEditPoint()
            ending.MoveToLineAndOffset(maxLine, 1)
            ending.EndOfLine()
            ending.CharRight(1)
            start.Delete(ending)
            Return start
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' The Pdf value turns on both forms: Pdf or Chm enables XML recognition, and Pdf or Html
    ''' enables the asterisk form.
    ''' </summary>
    Private Shared Function IsXmlStyleRecognized(ByVal prefs As Preferences) As Boolean
        Return prefs.commentStyleRecognize = OutputFormat.Pdf Or prefs.commentStyleRecognize = OutputFormat.Chm
    End Function

    Private Shared Function IsAsteriskStyleRecognized(ByVal prefs As Preferences) As Boolean
        Return prefs.commentStyleRecognize = OutputFormat.Pdf Or prefs.commentStyleRecognize = OutputFormat.Html
    End Function

    ''' <summary>
    ''' GetLines(n, n+1) yields line n; its trailing carriage return is dropped. Any exception
    ''' yields an empty string, which the scans treat as a blank line.
    ''' </summary>
    Private Shared Function GetLineText(ByVal lineNumber As Integer, ByVal point As EditPoint) As String
        Dim text As String = Nothing
        Try
            text = String.Empty
            text = point.GetLines(lineNumber, lineNumber + 1)
            If text.EndsWith(vbCr) Then
                text = Left(text, Len(text) - 1)
            End If
        Catch
        End Try
        Return text
    End Function

End Class
