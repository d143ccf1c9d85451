' A stand-in for AutoCAD's managed API (Autodesk.AutoCAD.Geometry), not AutoCAD: only what the plug-in calls.
Namespace Autodesk.AutoCAD.Geometry
    Public Structure Point2d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

    Public Structure Point3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub
        Public Function DistanceTo(point As Point3d) As Double
            Return Math.Sqrt((point.X - X) ^ 2 + (point.Y - Y) ^ 2 + (point.Z - Z) ^ 2)
        End Function
        ''' <summary>The point on the plane; only the default plane, world XY, is made here.</summary>
        Public Function Convert2d(plane As Plane) As Point2d
            Return New Point2d(X, Y)
        End Function
    End Structure

    ''' <summary>The world XY plane.</summary>
    Public Class Plane
    End Class
End Namespace
