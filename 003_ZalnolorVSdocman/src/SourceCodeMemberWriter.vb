' Writes an edited documentation comment back into source code through a CodeMember2 member.
' WriteInfo builds the comment XML, turns it into a list of strings and replaces the member's
' existing comment, then flags the MemberInfo as commented. AddLines splits text into lines and,
' when the preferences ask for it, appends an end-of-line marker to each line that was followed by
' a break.
Option Explicit On 
Option Strict On

Imports System
Imports System.Windows.Forms


Class SourceCodeMemberWriter
    Inherits Zalnolor.CommentEditor.MemberInfoWriter

#Region " Constructor "

    Private _projectProfile As Settings.ProjectProfile
    Private _preferences As Settings.Preferences

    Public Sub New(ByVal cm As CodeMember2, ByVal projectProfile As Settings.ProjectProfile, ByVal preferences As Settings.Preferences)
        Me.Member = cm
        _projectProfile = projectProfile
        _preferences = preferences
    End Sub

#End Region

    Public Sub New(ByVal memInfo As Zalnolor.CommentEditor.MemberInfo, ByVal cm As CodeMember2)
        Me.MemberInfo = memInfo
        Me.Member = cm
    End Sub

#Region " WriteSourceCode "

    ''' <summary>
    ''' Always True, so this writer reports that it edits source code.
    ''' </summary>
    Public Overrides ReadOnly Property SupportsSourceCode() As Boolean
        Get
            Return True
        End Get
    End Property

    Friend Property Member() As CodeMember2


    Public Overloads Overrides Sub WriteInfo(Optional ByVal moveCursor As Boolean = False)
        '---------------------------------------------------------------
        'Add or Change the comment of the currently selected element
        '---------------------------------------------------------------

        ' replace the comment in the code with the updated comment XML
        Me.Member.ReplaceComment(ListMemberConverter.ToStringList(Me.UpdateCommentXML()), moveCursor)


        '-------------------------------------------------------------------------
        ' Mark the MemberInfo as having a comment
        '-------------------------------------------------------------------------
        Me.MemberInfo.HadComment = True
    End Sub

    Protected Overrides Sub AddLines(ByVal text As String, ByVal value As Zalnolor.CommentEditor.StringCollection)
        '-------------------------------------------------
        ' Adds each line of a string to the StringCollection
        '-------------------------------------------------
        Dim lineArr() As String
        Dim index As Integer

        ' Line endings are made uniform in three steps, so CRLF, LF and CR all end as CRLF. For
        ' example, "a" LF "b" becomes "a" CR "b", then "a" CRLF "b".
        text = text.Replace(vbCrLf, vbCr)
        text = text.Replace(vbLf, vbCr)
        text = text.Replace(vbCr, vbCrLf)
        ' With autoInsertEol set to 1, each line except the last gets the "$EOL$" marker. For
        ' example, "a" CRLF "b" yields the lines "a$EOL$" and "b".
        If Me._preferences.autoInsertEol = 1 Then
            text = text.Replace(vbCrLf, "$EOL$" & vbCrLf)
        End If
        ' Splitting after the marker is inserted keeps "$EOL$" at the end of each line rather than
        ' starting the next one.
        lineArr = Split(text, vbCrLf)
        For index = 0 To UBound(lineArr)
            value.Add(lineArr(index), Nothing, Nothing, Nothing)
        Next
    End Sub

#End Region

End Class
