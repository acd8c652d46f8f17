Namespace Shapes

    ''' <summary>
    ''' A circle of a given radius.
    ''' </summary>
    <Serializable()> _
    Public Class Circle
        Implements IShape

        Private m_radius As Double

        ''' <summary>
        ''' Raised when the radius changes.
        ''' </summary>
        Public Event Resized As ShapeChangedHandler

        ''' <summary>
        ''' Creates a circle.
        ''' </summary>
        ''' <param name="radius">The radius of the circle.</param>
        Public Sub New(ByVal radius As Double)
            m_radius = radius
        End Sub

        ''' <summary>
        ''' The radius of the circle.
        ''' </summary>
        Public Property Radius() As Double
            Get
                Return m_radius
            End Get
            Set(ByVal value As Double)
                m_radius = value
                RaiseEvent Resized(Me)
            End Set
        End Property

        ''' <summary>
        ''' A circle is round.
        ''' </summary>
        Public ReadOnly Property Kind() As ShapeKind Implements IShape.Kind
            Get
                Return ShapeKind.Round
            End Get
        End Property

        ''' <summary>
        ''' The area of the circle.
        ''' </summary>
        Public Function Area() As Double Implements IShape.Area
            Return Math.PI * m_radius * m_radius
        End Function

    End Class

End Namespace
