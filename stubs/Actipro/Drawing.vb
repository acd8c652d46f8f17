' Stand-in for the drawing types of the commercial Actipro UIStudio control suite, which no
' package registry serves: the fills and the border that the navigation bar renderer is given,
' painted with System.Drawing.
Imports System.Drawing.Drawing2D

Namespace Drawing

    Public Enum WindowsColorSchemeType
        Blue
        Metallic
    End Enum

    Public Enum BackgroundFillRotationType
        None
    End Enum

    Public Enum TwoColorLinearGradientStyle
        Normal
        Horizontal
        Linear
        Origin
    End Enum

    Public Enum SimpleBorderStyle
        Solid
    End Enum

    ''' <summary>
    ''' A fill of a background area.
    ''' </summary>
    Public MustInherit Class BackgroundFill

        Friend MustOverride Sub Fill(ByVal g As Graphics, ByVal bounds As Rectangle)

        ''' <summary>
        ''' Paints the area with the fill, or with the default color when there is no fill.
        ''' </summary>
        Friend Shared Sub Paint(ByVal g As Graphics, ByVal fill As BackgroundFill, ByVal bounds As Rectangle, ByVal defaultColor As Color)
            If bounds.Width <= 0 OrElse bounds.Height <= 0 Then Return
            If fill IsNot Nothing Then
                fill.Fill(g, bounds)
            Else
                Using brush As New SolidBrush(defaultColor)
                    g.FillRectangle(brush, bounds)
                End Using
            End If
        End Sub

    End Class

    ''' <summary>
    ''' A fill of one color.
    ''' </summary>
    Public Class SolidColorBackgroundFill
        Inherits BackgroundFill

        Private ReadOnly _color As Color

        Public Sub New(ByVal color As Color)
            _color = color
        End Sub

        Friend Overrides Sub Fill(ByVal g As Graphics, ByVal bounds As Rectangle)
            Using brush As New SolidBrush(_color)
                g.FillRectangle(brush, bounds)
            End Using
        End Sub

    End Class

    ''' <summary>
    ''' A linear gradient between two colors at the given angle. This stand-in draws every style
    ''' as a plain linear gradient and does not rotate it.
    ''' </summary>
    Public Class TwoColorLinearGradient
        Inherits BackgroundFill

        Private ReadOnly _startColor As Color
        Private ReadOnly _endColor As Color
        Private ReadOnly _angle As Single

        Public Sub New(ByVal startColor As Color, ByVal endColor As Color, ByVal angle As Single, ByVal style As TwoColorLinearGradientStyle, ByVal rotation As BackgroundFillRotationType)
            _startColor = startColor
            _endColor = endColor
            _angle = angle
        End Sub

        Friend Overrides Sub Fill(ByVal g As Graphics, ByVal bounds As Rectangle)
            Using brush As New LinearGradientBrush(bounds, _startColor, _endColor, _angle)
                g.FillRectangle(brush, bounds)
            End Using
        End Sub

    End Class

    ''' <summary>
    ''' A one-pixel border of one color.
    ''' </summary>
    Public Class SimpleBorder

        Friend ReadOnly Color As Color

        Public Sub New(ByVal style As SimpleBorderStyle, ByVal color As Color)
            Me.Color = color
        End Sub

    End Class

End Namespace
