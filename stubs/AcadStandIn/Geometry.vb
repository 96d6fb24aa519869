' Stand-in for the CAD host (not the real host): Autodesk.AutoCAD.Geometry.
' Plain value types for points, vectors and planes, the tolerance used in comparisons, and the
' point and double collections.

Namespace Autodesk.AutoCAD.Geometry

    ''' <summary>
    ''' Comparison tolerances. The default (all zero) value compares exactly; Global is 1e-10.
    ''' </summary>
    Public Structure Tolerance
        Private ReadOnly m_equalVector As Double
        Private ReadOnly m_equalPoint As Double

        Public Sub New(ByVal equalVector As Double, ByVal equalPoint As Double)
            m_equalVector = equalVector
            m_equalPoint = equalPoint
        End Sub

        Public ReadOnly Property EqualVector() As Double
            Get
                Return m_equalVector
            End Get
        End Property

        Public ReadOnly Property EqualPoint() As Double
            Get
                Return m_equalPoint
            End Get
        End Property

        Public Shared ReadOnly Property [Global]() As Tolerance
            Get
                ' The host's default tolerance is 1e-10 for points but 1e-12 for vectors. Here
                ' both are 1e-10, so Vector3d.IsZeroLength accepts any length up to 1e-10.
                Return New Tolerance(0.0000000001, 0.0000000001)
            End Get
        End Property
    End Structure

    ''' <summary>A 2D point.</summary>
    Public Structure Point2d
        Private ReadOnly m_x, m_y As Double

        Public Sub New(ByVal x As Double, ByVal y As Double)
            m_x = x
            m_y = y
        End Sub

        Public ReadOnly Property X() As Double
            Get
                Return m_x
            End Get
        End Property

        Public ReadOnly Property Y() As Double
            Get
                Return m_y
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0},{1})", m_x, m_y)
        End Function
    End Structure

    ''' <summary>A 3D vector.</summary>
    Public Structure Vector3d
        Private ReadOnly m_x, m_y, m_z As Double

        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
            m_x = x
            m_y = y
            m_z = z
        End Sub

        Public ReadOnly Property X() As Double
            Get
                Return m_x
            End Get
        End Property

        Public ReadOnly Property Y() As Double
            Get
                Return m_y
            End Get
        End Property

        Public ReadOnly Property Z() As Double
            Get
                Return m_z
            End Get
        End Property

        Public Shared ReadOnly Property XAxis() As Vector3d
            Get
                Return New Vector3d(1, 0, 0)
            End Get
        End Property

        Public Shared ReadOnly Property YAxis() As Vector3d
            Get
                Return New Vector3d(0, 1, 0)
            End Get
        End Property

        Public Shared ReadOnly Property ZAxis() As Vector3d
            Get
                Return New Vector3d(0, 0, 1)
            End Get
        End Property

        Public ReadOnly Property Length() As Double
            Get
                Return Math.Sqrt(m_x * m_x + m_y * m_y + m_z * m_z)
            End Get
        End Property

        ''' <summary>True when the length is within Tolerance.Global.EqualVector of zero.</summary>
        Public Function IsZeroLength() As Boolean
            Return Length <= Tolerance.Global.EqualVector
        End Function

        Friend Function Dot(ByVal v As Vector3d) As Double
            Return m_x * v.m_x + m_y * v.m_y + m_z * v.m_z
        End Function

        Friend Function Cross(ByVal v As Vector3d) As Vector3d
            Return New Vector3d(m_y * v.m_z - m_z * v.m_y, m_z * v.m_x - m_x * v.m_z, m_x * v.m_y - m_y * v.m_x)
        End Function

        Friend Function Normalized() As Vector3d
            Dim l As Double = Length
            If l = 0 Then Return Me
            Return New Vector3d(m_x / l, m_y / l, m_z / l)
        End Function

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0},{1},{2})", m_x, m_y, m_z)
        End Function
    End Structure

    ''' <summary>A 3D point.</summary>
    Public Structure Point3d
        Private ReadOnly m_x, m_y, m_z As Double

        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
            m_x = x
            m_y = y
            m_z = z
        End Sub

        Public ReadOnly Property X() As Double
            Get
                Return m_x
            End Get
        End Property

        Public ReadOnly Property Y() As Double
            Get
                Return m_y
            End Get
        End Property

        Public ReadOnly Property Z() As Double
            Get
                Return m_z
            End Get
        End Property

        Public Shared ReadOnly Property Origin() As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property

        ''' <summary>True when the distance to pt is at most tol.EqualPoint.</summary>
        Public Function IsEqualTo(ByVal pt As Point3d, ByVal tol As Tolerance) As Boolean
            Return (pt - Me).Length <= tol.EqualPoint
        End Function

        ''' <summary>The point's coordinates in the plane's own 2D axes.</summary>
        Public Function Convert2d(ByVal pl As Plane) As Point2d
            Dim v As Vector3d = Me - pl.PointOnPlane
            Return New Point2d(v.Dot(pl.UAxis), v.Dot(pl.VAxis))
        End Function

        Public Shared Operator -(ByVal a As Point3d, ByVal b As Point3d) As Vector3d
            Return New Vector3d(a.m_x - b.m_x, a.m_y - b.m_y, a.m_z - b.m_z)
        End Operator

        Public Shared Operator +(ByVal a As Point3d, ByVal v As Vector3d) As Point3d
            Return New Point3d(a.m_x + v.X, a.m_y + v.Y, a.m_z + v.Z)
        End Operator

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0},{1},{2})", m_x, m_y, m_z)
        End Function
    End Structure

    ''' <summary>
    ''' A plane through a point with a normal. Its 2D axes follow the arbitrary-axis rule of the
    ''' drawing format, so the world XY plane has the usual X and Y axes.
    ''' </summary>
    Public Class Plane
        Private ReadOnly m_origin As Point3d
        Private ReadOnly m_normal As Vector3d
        Private ReadOnly m_u, m_v As Vector3d

        Public Sub New(ByVal origin As Point3d, ByVal normal As Vector3d)
            m_origin = origin
            m_normal = normal.Normalized()
            Dim n As Vector3d = m_normal
            If Math.Abs(n.X) < 1.0 / 64 AndAlso Math.Abs(n.Y) < 1.0 / 64 Then
                m_u = Vector3d.YAxis.Cross(n).Normalized()
            Else
                m_u = Vector3d.ZAxis.Cross(n).Normalized()
            End If
            m_v = n.Cross(m_u).Normalized()
        End Sub

        Public ReadOnly Property PointOnPlane() As Point3d
            Get
                Return m_origin
            End Get
        End Property

        Public ReadOnly Property Normal() As Vector3d
            Get
                Return m_normal
            End Get
        End Property

        Friend ReadOnly Property UAxis() As Vector3d
            Get
                Return m_u
            End Get
        End Property

        Friend ReadOnly Property VAxis() As Vector3d
            Get
                Return m_v
            End Get
        End Property
    End Class

    ''' <summary>An ordered list of points.</summary>
    Public Class Point3dCollection
        Inherits Runtime.ListBase(Of Point3d)
    End Class

    ''' <summary>An ordered list of doubles.</summary>
    Public Class DoubleCollection
        Inherits Runtime.ListBase(Of Double)
    End Class

    ''' <summary>A 3D bounding block: empty when created; Set gives it two corners.</summary>
    Public Class BoundBlock3d
        ''' <summary>
        ''' The corners are stored, but nothing here reads them back, unlike the host's
        ''' BoundBlock3d, which returns them through GetMinimumPoint and GetMaximumPoint.
        ''' </summary>
        Private m_min, m_max As Point3d

        Public Sub New()
        End Sub

        ''' <summary>Makes the block the box spanned by the two points; returns the block.</summary>
        Public Function [Set](ByVal point1 As Point3d, ByVal point2 As Point3d) As BoundBlock3d
            m_min = New Point3d(Math.Min(point1.X, point2.X), Math.Min(point1.Y, point2.Y), Math.Min(point1.Z, point2.Z))
            m_max = New Point3d(Math.Max(point1.X, point2.X), Math.Max(point1.Y, point2.Y), Math.Max(point1.Z, point2.Z))
            Return Me
        End Function
    End Class

End Namespace
