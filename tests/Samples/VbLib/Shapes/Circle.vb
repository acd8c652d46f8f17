Namespace Shapes

    ''' <summary>
    ''' A circle of a given radius.
    ''' </summary>
    Public Class Circle

        Private ReadOnly m_radius As Double

        ''' <summary>
        ''' Creates a circle.
        ''' </summary>
        ''' <param name="radius">The radius of the circle.</param>
        Public Sub New(ByVal radius As Double)
            m_radius = radius
        End Sub

        ''' <summary>
        ''' The area of the circle.
        ''' </summary>
        Public Function Area() As Double
            Return Math.PI * m_radius * m_radius
        End Function

    End Class

End Namespace
