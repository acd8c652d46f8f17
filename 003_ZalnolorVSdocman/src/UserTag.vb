''' <summary>
''' User-defined tag.
''' </summary>
Friend Class UserTag

#Region " Private fields "

    Private _name As String
    Private _label As String
    Private _emptyValueText As String

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets or sets the tag name.
    ''' </summary>
    Friend Property Name() As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the tag label.
    ''' </summary>
    Friend Property Label() As String
        Get
            Return _label
        End Get
        Set(value As String)
            _label = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the text used when the tag has no value.
    ''' </summary>
    Friend Property EmptyValueText() As String
        Get
            Return _emptyValueText
        End Get
        Set(value As String)
            _emptyValueText = value
        End Set
    End Property

#End Region

#Region " Construction "

    ''' <summary>
    ''' Used only by Clone, which fills every field through CopyTo.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Sub New(name As String, label As String, emptyValueText As String)
        Me.Name = name
        Me.Label = label
        Me.EmptyValueText = emptyValueText
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Clones this tag.
    ''' </summary>
    Friend Function Clone() As UserTag
        Dim copy As New UserTag()
        CopyTo(copy)
        Return copy
    End Function

    ''' <summary>
    ''' Copies values of this tag to other.
    ''' </summary>
    ''' <param name="destination">A tag to copy to.</param>
    Friend Sub CopyTo(destination As UserTag)
        ' Strings are immutable, so sharing them leaves the copy independent of this tag.
        destination.Name = Name
        destination.Label = Label
        destination.EmptyValueText = EmptyValueText
    End Sub

    ''' <summary>
    ''' Compares this tag with other.
    ''' </summary>
    ''' <param name="tag">A tag to compare with.</param>
    Public Overloads Function Equals(tag As UserTag) As Boolean
        ' This is an overload, not an override. Object.Equals and GetHashCode still compare
        ' references. VB string "=" treats Nothing as equal to "". Passing Nothing as tag throws
        ' NullReferenceException.
        Return Name = tag.Name AndAlso Label = tag.Label AndAlso EmptyValueText = tag.EmptyValueText
    End Function

#End Region

End Class
