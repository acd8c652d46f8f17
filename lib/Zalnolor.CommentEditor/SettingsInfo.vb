''' <summary>
''' What the host tells the comment editor about the comment and the project. This plain editor
''' uses the user-defined tag names and the highlight colours; the comment prefix, help, page,
''' folder, project and DTE values serve a rendered preview, which it does not draw, and the
''' registration state is the host's: the host decides whether the editor opens at all.
''' </summary>
Public Class SettingsInfo

    Private ReadOnly _userTagNames As String()
    Private ReadOnly _highlightBorderColor As Color
    Private ReadOnly _highlightNoneditableBgColor As Color

    Public Sub New(ByVal xmlCommentLinePrefix As String, ByVal userTagNames As String(), ByVal helpFileName As String, _
                   ByVal registrationState As Object, ByVal helpTitle As String, ByVal pageFooterText As String, _
                   ByVal externalFilesFolder As String, ByVal projectPath As String, ByVal dte As EnvDTE.DTE, _
                   ByVal highlightBorderColor As Color, ByVal highlightNoneditableBgColor As Color)
        If userTagNames Is Nothing Then userTagNames = New String() {}
        _userTagNames = userTagNames
        _highlightBorderColor = highlightBorderColor
        _highlightNoneditableBgColor = highlightNoneditableBgColor
    End Sub

    ''' <summary>The XML names of the user-defined tags, in the order of MemberInfo.UserTagValues.</summary>
    Friend ReadOnly Property UserTagNames() As String()
        Get
            Return _userTagNames
        End Get
    End Property

    ''' <summary>Frames the editable sections while highlighting is on.</summary>
    Friend ReadOnly Property HighlightBorderColor() As Color
        Get
            Return _highlightBorderColor
        End Get
    End Property

    ''' <summary>Backs the read-only fields while highlighting is on.</summary>
    Friend ReadOnly Property HighlightNoneditableBgColor() As Color
        Get
            Return _highlightNoneditableBgColor
        End Get
    End Property

End Class
