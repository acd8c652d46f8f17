Imports Zalnolor.CommentEditor2

''' <summary>
''' One member's documentation comment, section by section, as a MemberInfoReader fills it and a
''' MemberInfoWriter writes it. Text sections hold the elements' inner XML, lines separated by
''' CR LF.
''' </summary>
Public Class MemberInfo

    ''' <summary>The kinds of member the editor tells apart.</summary>
    Public Enum MemTypes
        mtOther = 0
        mtFunction
        mtProperty
        mtEvent
        mtDelegate
        TopicComment
    End Enum

    Public Property MemberType() As MemTypes
    Public Property Name() As String = String.Empty
    Public Property Declaration() As String = String.Empty
    Public Property CrefPrefix() As String = String.Empty
    Public Property UniqueCrefId() As String = String.Empty
    Public Property SourceFilePath() As String = String.Empty
    ''' <summary>True when the member had a comment of its own when it was read.</summary>
    Public Property HadComment() As Boolean
    ''' <summary>True for a function, delegate or Declare Function that returns a value.</summary>
    Public Property IsFunctionWithReturnValue() As Boolean
    ''' <summary>The comment generated for the member, used when it has none.</summary>
    Public Property DefaultComment() As New StringCollection()

    Public Property Summary() As String = String.Empty
    Public Property Remarks() As String = String.Empty
    Public Property Example() As String = String.Empty
    ''' <summary>The &lt;returns&gt; text, or the &lt;value&gt; text of a property.</summary>
    Public Property Returns() As String = String.Empty
    Public Property Version() As String = String.Empty
    Public Property Author() As String = String.Empty
    Public Property Revision() As String = String.Empty
    Public Property Includesource() As String = String.Empty
    Public Property Compilewhen() As String = String.Empty
    ''' <summary>The outer XML of the top-level elements the editor has no section for.</summary>
    Public Property UnknownTopLevelTags() As String = String.Empty

    Public Property Params() As New ListMemberItemCollection()
    Public Property TypeParams() As New ListMemberItemCollection()
    Public Property Exceptions() As New ListMemberItemCollection()
    Public Property Permissions() As New ListMemberItemCollection()
    Public Property See() As New ListMemberItemCollection()
    ''' <summary>The &lt;set&gt; entries, one list for each parameter they name.</summary>
    Public Property Settings() As New ListMemberItemCollectionCollection()
    Public Property Includes() As New IncludeInfoCollection()
    ''' <summary>The texts of the user-defined tags, in the order of SettingsInfo's tag names.</summary>
    Public Property UserTagValues() As String() = New String() {}
    Public ReadOnly Property ThreadSafety() As New ThreadSafetyInfo()

    ''' <summary>Maps the add-in's symbol kind ("Smethod", "Sproperty", ...) to a member type.</summary>
    Public Shared Function TypeString2memberType(ByVal symbolKind As String) As MemTypes
        Select Case symbolKind
            Case "Smethod"
                Return MemTypes.mtFunction
            Case "Sproperty"
                Return MemTypes.mtProperty
            Case "Sevent", "Sdeclare"
                ' A Declare is documented like an event: parameters, and a return value only for
                ' a Declare Function, which the reader tells under this type.
                Return MemTypes.mtEvent
            Case "Sdelegate"
                Return MemTypes.mtDelegate
            Case Else
                Return MemTypes.mtOther
        End Select
    End Function

End Class
