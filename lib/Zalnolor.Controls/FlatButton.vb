''' <summary>
''' A flat button whose border color can be set.
''' </summary>
Public Class FlatButton
    Inherits Button

    Public Sub New()
        FlatStyle = FlatStyle.Flat
    End Sub

    ''' <summary>
    ''' The color of the button's border.
    ''' </summary>
    Public Property BorderColor() As Color
        Get
            Return FlatAppearance.BorderColor
        End Get
        Set(ByVal value As Color)
            FlatAppearance.BorderColor = value
        End Set
    End Property

End Class
