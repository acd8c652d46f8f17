Option Strict On
Option Explicit On

''' <summary>
''' Comment information of a member.
''' </summary>
Friend Class CommentInfo
	Private m_sText As String
	''' <summary>
	''' Chm is the format used unless a caller sets another.
	''' </summary>
	Private m_eFormat As OutputFormat = OutputFormat.Chm
	''' <summary>
	''' Each instance starts with its own empty list, so a new CommentInfo is empty until lines
	''' are added or the list is replaced.
	''' </summary>
	Private m_oXmlComment As New LineList()
	Private m_bInherited As Boolean = False

	''' <summary>
	''' The comment text.
	''' </summary>
	Friend Property Text() As String
		Get
			Return Me.m_sText
		End Get
		Set(ByVal value As String)
			Me.m_sText = value
		End Set
	End Property

	''' <summary>
	''' The output format.
	''' </summary>
	Friend Property Format() As OutputFormat
		Get
			Return Me.m_eFormat
		End Get
		Set(ByVal value As OutputFormat)
			Me.m_eFormat = value
		End Set
	End Property

	''' <summary>
	''' Lines of the XML comment.
	''' </summary>
	Public Property XmlComment() As LineList
		Get
			Return Me.m_oXmlComment
		End Get
		Set(ByVal value As LineList)
			Me.m_oXmlComment = value
		End Set
	End Property

	''' <summary>
	''' Indicates whether the comment is inherited.
	''' </summary>
	Public Property IsInherited() As Boolean
		Get
			Return Me.m_bInherited
		End Get
		Set(ByVal value As Boolean)
			Me.m_bInherited = value
		End Set
	End Property

	''' <summary>
	''' Indicates whether the XML comment has no lines.
	''' </summary>
	Public ReadOnly Property IsEmpty() As Boolean
		Get
			' Only the XML lines count here: a comment with Text set but no lines is still
			' reported as empty, and a list set to Nothing is treated the same as zero lines.
			If Me.XmlComment IsNot Nothing AndAlso (Me.XmlComment.Count <> 0) Then
				Return False
			End If
			Return True
		End Get
	End Property
End Class
