''' <summary>Reads a member's comment into a MemberInfo for the comment editor.</summary>
Public MustInherit Class MemberInfoReader

    ''' <summary>The member last read; Nothing until ReadInfo finds one.</summary>
    Public Property MemberInfo() As MemberInfo

    ''' <summary>Fills MemberInfo from the member the reader stands for.</summary>
    Public MustOverride Sub ReadInfo()

End Class
