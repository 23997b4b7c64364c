' Stand-in for the AutoCAD API (not AutoCAD): Autodesk.AutoCAD.Geometry (points, vectors, matrices) with plain real math.
Imports System.Globalization

Namespace Autodesk.AutoCAD.Geometry
    Public Class Tolerance
        Public Shared Property [Global] As New Tolerance(0.000000000001, 0.0000000001)
        Public ReadOnly Property EqualPoint As Double
        Public ReadOnly Property EqualVector As Double
        Public Sub New(equalVector As Double, equalPoint As Double)
            Me.EqualVector = equalVector : Me.EqualPoint = equalPoint
        End Sub
    End Class

    Public Structure Point2d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
        Public Shared ReadOnly Property Origin As Point2d
            Get
                Return New Point2d(0, 0)
            End Get
        End Property
        Public Shared Operator +(p As Point2d, v As Vector2d) As Point2d
            Return New Point2d(p.X + v.X, p.Y + v.Y)
        End Operator
        Public Shared Operator -(p As Point2d, q As Point2d) As Vector2d
            Return New Vector2d(p.X - q.X, p.Y - q.Y)
        End Operator
        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "({0},{1})", X, Y)
        End Function
    End Structure

    Public Structure Vector2d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
        Public Shared Operator /(a As Vector2d, f As Double) As Vector2d
            Return New Vector2d(a.X / f, a.Y / f)
        End Operator
        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "({0},{1})", X, Y)
        End Function
    End Structure

    Public Structure Point3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Shared ReadOnly Property Origin As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property
        Public Function DistanceTo(p As Point3d) As Double
            Return Math.Sqrt((p.X - X) ^ 2 + (p.Y - Y) ^ 2 + (p.Z - Z) ^ 2)
        End Function
        Public Function GetVectorTo(p As Point3d) As Vector3d
            Return New Vector3d(p.X - X, p.Y - Y, p.Z - Z)
        End Function
        Public Function GetAsVector() As Vector3d
            Return New Vector3d(X, Y, Z)
        End Function
        Public Function TransformBy(m As Matrix3d) As Point3d
            Return m.Apply(X, Y, Z, 1)
        End Function
        Public Function IsEqualTo(p As Point3d) As Boolean
            Return DistanceTo(p) <= Tolerance.Global.EqualPoint
        End Function
        Public Shared Operator +(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.X + v.X, p.Y + v.Y, p.Z + v.Z)
        End Operator
        Public Shared Operator -(p As Point3d, q As Point3d) As Vector3d
            Return New Vector3d(p.X - q.X, p.Y - q.Y, p.Z - q.Z)
        End Operator
        Public Shared Operator *(p As Point3d, f As Double) As Point3d
            Return New Point3d(p.X * f, p.Y * f, p.Z * f)
        End Operator
        Public Shared Operator /(p As Point3d, f As Double) As Point3d
            Return New Point3d(p.X / f, p.Y / f, p.Z / f)
        End Operator
        ''' <summary>
        ''' Coordinates are compared exactly, so points a tolerance apart are unequal here.
        ''' AutoCAD's point equality goes through IsEqualTo and the global tolerance.
        ''' </summary>
        Public Shared Operator =(a As Point3d, b As Point3d) As Boolean
            Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z = b.Z
        End Operator
        Public Shared Operator <>(a As Point3d, b As Point3d) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Point3d AndAlso DirectCast(obj, Point3d) = Me
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return X.GetHashCode() Xor (Y.GetHashCode() * 397) Xor (Z.GetHashCode() * 7919)
        End Function
        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "({0},{1},{2})", X, Y, Z)
        End Function
    End Structure

    Public Structure Vector3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Shared ReadOnly Property XAxis As New Vector3d(1, 0, 0)
        Public Shared ReadOnly Property YAxis As New Vector3d(0, 1, 0)
        Public Shared ReadOnly Property ZAxis As New Vector3d(0, 0, 1)
        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property
        Public Function GetNormal() As Vector3d
            Dim l = Length
            Return If(l = 0, Me, Me / l)
        End Function
        Public Function DotProduct(v As Vector3d) As Double
            Return X * v.X + Y * v.Y + Z * v.Z
        End Function
        Public Function CrossProduct(v As Vector3d) As Vector3d
            Return New Vector3d(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X)
        End Function
        Public Function GetPerpendicularVector() As Vector3d
            Return If(Math.Abs(X) < 0.015625 AndAlso Math.Abs(Y) < 0.015625, YAxis.CrossProduct(Me), ZAxis.CrossProduct(Me)).GetNormal()
        End Function
        Public Function TransformBy(m As Matrix3d) As Vector3d
            Dim p = m.Apply(X, Y, Z, 0)
            Return New Vector3d(p.X, p.Y, p.Z)
        End Function
        Public Function IsEqualTo(v As Vector3d) As Boolean
            Return (Me - v).Length <= Tolerance.Global.EqualVector
        End Function
        Public Function Negate() As Vector3d
            Return New Vector3d(-X, -Y, -Z)
        End Function
        Public Shared Operator -(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator
        Public Shared Operator -(a As Vector3d) As Vector3d
            Return a.Negate()
        End Operator
        Public Shared Operator *(a As Vector3d, f As Double) As Vector3d
            Return New Vector3d(a.X * f, a.Y * f, a.Z * f)
        End Operator
        Public Shared Operator /(a As Vector3d, f As Double) As Vector3d
            Return New Vector3d(a.X / f, a.Y / f, a.Z / f)
        End Operator
        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "({0},{1},{2})", X, Y, Z)
        End Function
    End Structure

    Public Structure Scale3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Sub New(factor As Double)
            Me.New(factor, factor, factor)
        End Sub
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Function Coordinate(i As Integer) As Double
            Return If(i = 0, X, If(i = 1, Y, Z))
        End Function
        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "({0},{1},{2})", X, Y, Z)
        End Function
    End Structure

    Public Class Line3d
        Public ReadOnly Property StartPoint As Point3d
        Public ReadOnly Property EndPoint As Point3d
        Public Sub New(p1 As Point3d, p2 As Point3d)
            StartPoint = p1 : EndPoint = p2
        End Sub
        Public ReadOnly Property Direction As Vector3d
            Get
                Return StartPoint.GetVectorTo(EndPoint).GetNormal()
            End Get
        End Property
    End Class

    Public Class Point3dCollection
        Inherits System.Collections.ObjectModel.Collection(Of Point3d)
        Public Sub New()
        End Sub
    End Class

    Public Structure Matrix3d
        Private _m As Double()
        Public Sub New(values As Double())
            _m = DirectCast(values.Clone(), Double())
        End Sub
        Private ReadOnly Property M As Double()
            Get
                Return If(_m, {1.0, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1})
            End Get
        End Property
        Public Shared ReadOnly Property Identity As Matrix3d
            Get
                Return New Matrix3d({1.0, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1})
            End Get
        End Property
        Friend Function Apply(x As Double, y As Double, z As Double, w As Double) As Point3d
            Dim a = M
            Return New Point3d(a(0) * x + a(1) * y + a(2) * z + a(3) * w, a(4) * x + a(5) * y + a(6) * z + a(7) * w, a(8) * x + a(9) * y + a(10) * z + a(11) * w)
        End Function
        Public ReadOnly Property Determinant3 As Double
            Get
                Dim a = M
                Return a(0) * (a(5) * a(10) - a(6) * a(9)) - a(1) * (a(4) * a(10) - a(6) * a(8)) + a(2) * (a(4) * a(9) - a(5) * a(8))
            End Get
        End Property
        Public Shared Operator *(a As Matrix3d, b As Matrix3d) As Matrix3d
            Dim x = a.M, y = b.M, r(15) As Double
            For i = 0 To 3
                For j = 0 To 3
                    Dim s = 0.0
                    For k = 0 To 3 : s += x(i * 4 + k) * y(k * 4 + j) : Next
                    r(i * 4 + j) = s
                Next
            Next
            Return New Matrix3d(r)
        End Operator
        Public Function Inverse() As Matrix3d
            Dim a = M, n = 4, aug(3, 7) As Double
            For i = 0 To 3
                For j = 0 To 3 : aug(i, j) = a(i * 4 + j) : Next
                aug(i, i + 4) = 1
            Next
            For c = 0 To n - 1
                Dim p = c
                For r = c + 1 To n - 1
                    If Math.Abs(aug(r, c)) > Math.Abs(aug(p, c)) Then p = r
                Next
                If aug(p, c) = 0 Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput)
                For j = 0 To 7
                    Dim t = aug(c, j) : aug(c, j) = aug(p, j) : aug(p, j) = t
                Next
                Dim d = aug(c, c)
                For j = 0 To 7 : aug(c, j) /= d : Next
                For r = 0 To n - 1
                    If r <> c Then
                        Dim f = aug(r, c)
                        For j = 0 To 7 : aug(r, j) -= f * aug(c, j) : Next
                    End If
                Next
            Next
            Dim res(15) As Double
            For i = 0 To 3
                For j = 0 To 3 : res(i * 4 + j) = aug(i, j + 4) : Next
            Next
            Return New Matrix3d(res)
        End Function
        Public Shared Function Displacement(v As Vector3d) As Matrix3d
            Return New Matrix3d({1.0, 0, 0, v.X, 0, 1, 0, v.Y, 0, 0, 1, v.Z, 0, 0, 0, 1})
        End Function
        Public Shared Function Scaling(f As Double, center As Point3d) As Matrix3d
            Return New Matrix3d({f, 0, 0, center.X * (1 - f), 0, f, 0, center.Y * (1 - f), 0, 0, f, center.Z * (1 - f), 0, 0, 0, 1})
        End Function
        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Dim u = axis.GetNormal(), c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c
            Dim r = New Matrix3d({t * u.X * u.X + c, t * u.X * u.Y - s * u.Z, t * u.X * u.Z + s * u.Y, 0,
                                  t * u.X * u.Y + s * u.Z, t * u.Y * u.Y + c, t * u.Y * u.Z - s * u.X, 0,
                                  t * u.X * u.Z - s * u.Y, t * u.Y * u.Z + s * u.X, t * u.Z * u.Z + c, 0, 0, 0, 0, 1})
            Return Displacement(center.GetAsVector()) * r * Displacement(-center.GetAsVector())
        End Function
        Private Shared Function Reflect(p As Point3d, n As Vector3d) As Matrix3d
            Dim u = n.GetNormal()
            Dim r = New Matrix3d({1 - 2 * u.X * u.X, -2 * u.X * u.Y, -2 * u.X * u.Z, 0,
                                  -2 * u.X * u.Y, 1 - 2 * u.Y * u.Y, -2 * u.Y * u.Z, 0,
                                  -2 * u.X * u.Z, -2 * u.Y * u.Z, 1 - 2 * u.Z * u.Z, 0, 0, 0, 0, 1})
            Return Displacement(p.GetAsVector()) * r * Displacement(-p.GetAsVector())
        End Function
        Public Shared Function Mirroring(line As Line3d) As Matrix3d
            Dim d = line.Direction
            Dim n = d.CrossProduct(Vector3d.ZAxis)
            If n.Length = 0 Then n = d.GetPerpendicularVector()
            Return Reflect(line.StartPoint, n)
        End Function
        Public Shared Function PlaneToWorld(normal As Vector3d) As Matrix3d
            Dim z = normal.GetNormal()
            Dim x = If(Math.Abs(z.X) < 0.015625 AndAlso Math.Abs(z.Y) < 0.015625, Vector3d.YAxis.CrossProduct(z), Vector3d.ZAxis.CrossProduct(z)).GetNormal()
            Dim y = z.CrossProduct(x).GetNormal()
            Return New Matrix3d({x.X, y.X, z.X, 0, x.Y, y.Y, z.Y, 0, x.Z, y.Z, z.Z, 0, 0, 0, 0, 1})
        End Function
        Public Overrides Function ToString() As String
            Return "(" & String.Join(",", M.Select(Function(v) v.ToString("R", CultureInfo.InvariantCulture))) & ")"
        End Function
    End Structure
End Namespace
