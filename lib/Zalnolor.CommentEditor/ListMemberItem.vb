''' <summary>
''' One entry of a list section: a parameter, a type parameter, an exception, a permission, a
''' see-also link or a &lt;set&gt; entry. Name is the cref (a leading "^" marks an href),
''' Parameter the parameter name and Label the entry's text.
''' </summary>
Public Class ListMemberItem

    Public Property Name() As String = String.Empty
    ''' <summary>The full name shown to the user.</summary>
    Public Property Fullname() As String = String.Empty
    Public Property Label() As String = String.Empty
    ''' <summary>A note shown beside the entry, such as a parameter's type.</summary>
    Public Property Comment() As String = String.Empty
    Public Property Constant() As String = String.Empty
    Public Property ConstantValue() As String = String.Empty
    Public Property Parameter() As String = String.Empty
    ''' <summary>
    ''' When False, a link written with an empty label gets the last part of its name as the label.
    ''' </summary>
    Public Property DontAutoGenerateLabelIfEmpty() As Boolean

End Class

''' <summary>One &lt;include file="" path=""/&gt; element.</summary>
Public Class IncludeInfo

    Public Property File() As String = String.Empty
    Public Property Path() As String = String.Empty

End Class
