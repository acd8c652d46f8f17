''' <summary>
''' A flat button whose border color can be set.
''' </summary>
Public Class FlatButton
    Inherits Button

    Public Sub New()
        FlatStyle = FlatStyle.Flat
        ' Mono keeps the caption 4 pixels inside each edge and draws none that is taller than
        ' the room left; this gives a caption the height of a button as low as its font.
        Padding = New Padding(0, -3, 0, -3)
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
