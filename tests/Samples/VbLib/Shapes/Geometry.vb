Namespace Shapes

    ''' <summary>
    ''' The kinds of shape.
    ''' </summary>
    Public Enum ShapeKind
        ''' <summary>A round shape.</summary>
        Round
        ''' <summary>A shape with corners.</summary>
        Angular = 2
    End Enum

    ''' <summary>
    ''' A shape that has an area.
    ''' </summary>
    Public Interface IShape

        ''' <summary>
        ''' The kind of the shape.
        ''' </summary>
        ReadOnly Property Kind As ShapeKind

        ''' <summary>
        ''' The area of the shape.
        ''' </summary>
        Function Area() As Double

    End Interface

    ''' <summary>
    ''' A point in the plane.
    ''' </summary>
    Public Structure PlanePoint

        ''' <summary>
        ''' The horizontal coordinate.
        ''' </summary>
        Public X As Double

        ''' <summary>
        ''' The vertical coordinate.
        ''' </summary>
        Public Y As Double

    End Structure

    ''' <summary>
    ''' Tells that a shape has changed.
    ''' </summary>
    ''' <param name="shape">The shape that changed.</param>
    Public Delegate Sub ShapeChangedHandler(ByVal shape As IShape)

    ''' <summary>
    ''' Helpers for shapes.
    ''' </summary>
    Public Module Geometry

        ''' <summary>
        ''' Half a turn, in degrees.
        ''' </summary>
        Public Const HalfTurn As Integer = 180

        ''' <summary>
        ''' The distance between two points.
        ''' </summary>
        ''' <param name="a">The first point.</param>
        ''' <param name="b">The second point.</param>
        ''' <returns>The distance.</returns>
        Public Function Distance(ByVal a As PlanePoint, ByVal b As PlanePoint) As Double
            Return Math.Sqrt((a.X - b.X) ^ 2 + (a.Y - b.Y) ^ 2)
        End Function

        ''' <summary>
        ''' The milliseconds since the system started.
        ''' </summary>
        Public Declare Function GetTickCount Lib "kernel32" () As Integer

    End Module

End Namespace
