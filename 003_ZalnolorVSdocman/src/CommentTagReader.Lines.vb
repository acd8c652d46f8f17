Partial Friend Class CommentTagReader

    ''' <summary>
    ''' Values of ProjectProfile.indentMode. Any other value trims the leading blanks of each line.
    ''' </summary>
    Private Const ModeDocmanInternal As Integer = 0
    Private Const ModePreserveLeadingChars As Integer = 1

    ''' <summary>
    ''' The first line of the untagged text keeps its characters in ModeDocmanInternal and
    ''' ModePreserveLeadingChars. In other modes its leading blanks, or the one apostrophe that
    ''' precedes them, are removed.
    ''' </summary>
    Private Function FormatFirstLine(ByVal text As String) As String
        Select Case _projectProfile.indentMode
            Case ModeDocmanInternal, ModePreserveLeadingChars
                Return text
            Case Else
                If text.StartsWith("'") Then text = text.Substring(1)
                Return text.TrimStart()
        End Select
    End Function

End Class
