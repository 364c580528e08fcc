' Plain stand-in for the AutoCAD host (Autodesk.AutoCAD.Geometry): not Autodesk's code. Points, vectors and
' matrices are computed for real; equality of points and vectors uses a tolerance (Tolerance.Global by default).
Imports System.Globalization

Namespace Autodesk.AutoCAD.Geometry

    Public Class Tolerance
        Public ReadOnly Property EqualVector As Double
        Public ReadOnly Property EqualPoint As Double
        Public Sub New(equalVector As Double, equalPoint As Double)
            Me.EqualVector = equalVector
            Me.EqualPoint = equalPoint
        End Sub
        Public Shared ReadOnly Property [Global] As New Tolerance(0.000000000001, 0.0000000001)
    End Class

    Public Structure Point2d
        Private ReadOnly pX, pY As Double
        Public Sub New(x As Double, y As Double)
            pX = x
            pY = y
        End Sub
        Public Sub New(xy As Double())
            Me.New(xy(0), xy(1))
        End Sub
        Public ReadOnly Property X As Double
            Get
                Return pX
            End Get
        End Property
        Public ReadOnly Property Y As Double
            Get
                Return pY
            End Get
        End Property
        Public Shared ReadOnly Property Origin As Point2d
            Get
                Return New Point2d(0, 0)
            End Get
        End Property
        Public Function GetDistanceTo(point As Point2d) As Double
            Return Math.Sqrt((point.X - pX) ^ 2 + (point.Y - pY) ^ 2)
        End Function
        Public Function IsEqualTo(point As Point2d, Optional tol As Tolerance = Nothing) As Boolean
            Return GetDistanceTo(point) <= If(tol, Tolerance.Global).EqualPoint
        End Function
        Public Function ToArray() As Double()
            Return {pX, pY}
        End Function
        Public Shared Operator =(a As Point2d, b As Point2d) As Boolean
            Return a.IsEqualTo(b)
        End Operator
        Public Shared Operator <>(a As Point2d, b As Point2d) As Boolean
            Return Not a.IsEqualTo(b)
        End Operator
        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "({0},{1})", pX, pY)
        End Function
    End Structure

    Public Structure Point3d
        Private ReadOnly pX, pY, pZ As Double
        Public Sub New(x As Double, y As Double, z As Double)
            pX = x
            pY = y
            pZ = z
        End Sub
        Public Sub New(xyz As Double())
            Me.New(xyz(0), xyz(1), If(xyz.Length > 2, xyz(2), 0))
        End Sub
        Public ReadOnly Property X As Double
            Get
                Return pX
            End Get
        End Property
        Public ReadOnly Property Y As Double
            Get
                Return pY
            End Get
        End Property
        Public ReadOnly Property Z As Double
            Get
                Return pZ
            End Get
        End Property
        Public Shared ReadOnly Property Origin As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property
        Public Function DistanceTo(point As Point3d) As Double
            Return (point - Me).Length
        End Function
        Public Function GetVectorTo(point As Point3d) As Vector3d
            Return point - Me
        End Function
        Public Function GetAsVector() As Vector3d
            Return New Vector3d(pX, pY, pZ)
        End Function
        Public Function ToArray() As Double()
            Return {pX, pY, pZ}
        End Function
        Public Function IsEqualTo(point As Point3d, Optional tol As Tolerance = Nothing) As Boolean
            Return DistanceTo(point) <= If(tol, Tolerance.Global).EqualPoint
        End Function
        Public Function TransformBy(m As Matrix3d) As Point3d
            Return m.Apply(Me, 1)
        End Function
        Public Function Add(v As Vector3d) As Point3d
            Return Me + v
        End Function
        Public Function Subtract(v As Vector3d) As Point3d
            Return Me - v
        End Function
        Public Shared Operator +(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.X + v.X, p.Y + v.Y, p.Z + v.Z)
        End Operator
        Public Shared Operator -(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.X - v.X, p.Y - v.Y, p.Z - v.Z)
        End Operator
        Public Shared Operator -(a As Point3d, b As Point3d) As Vector3d
            Return New Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator
        Public Shared Operator =(a As Point3d, b As Point3d) As Boolean
            Return a.IsEqualTo(b)
        End Operator
        Public Shared Operator <>(a As Point3d, b As Point3d) As Boolean
            Return Not a.IsEqualTo(b)
        End Operator
        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "({0},{1},{2})", pX, pY, pZ)
        End Function
    End Structure

    Public Structure Vector3d
        Private ReadOnly pX, pY, pZ As Double
        Public Sub New(x As Double, y As Double, z As Double)
            pX = x
            pY = y
            pZ = z
        End Sub
        Public ReadOnly Property X As Double
            Get
                Return pX
            End Get
        End Property
        Public ReadOnly Property Y As Double
            Get
                Return pY
            End Get
        End Property
        Public ReadOnly Property Z As Double
            Get
                Return pZ
            End Get
        End Property
        Public Shared ReadOnly Property XAxis As Vector3d
            Get
                Return New Vector3d(1, 0, 0)
            End Get
        End Property
        Public Shared ReadOnly Property YAxis As Vector3d
            Get
                Return New Vector3d(0, 1, 0)
            End Get
        End Property
        Public Shared ReadOnly Property ZAxis As Vector3d
            Get
                Return New Vector3d(0, 0, 1)
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(pX * pX + pY * pY + pZ * pZ)
            End Get
        End Property
        Public Function IsZeroLength(Optional tol As Tolerance = Nothing) As Boolean
            Return Length <= If(tol, Tolerance.Global).EqualVector
        End Function
        ''' <summary>The unit vector; the zero vector stays zero.</summary>
        Public Function GetNormal() As Vector3d
            Dim l As Double = Length
            Return If(l = 0, Me, Me / l)
        End Function
        Public Function DotProduct(v As Vector3d) As Double
            Return pX * v.X + pY * v.Y + pZ * v.Z
        End Function
        Public Function CrossProduct(v As Vector3d) As Vector3d
            Return New Vector3d(pY * v.Z - pZ * v.Y, pZ * v.X - pX * v.Z, pX * v.Y - pY * v.X)
        End Function
        Public Function GetAngleTo(v As Vector3d) As Double
            Return Math.Atan2(CrossProduct(v).Length, DotProduct(v))
        End Function
        Public Function IsParallelTo(v As Vector3d, Optional tol As Tolerance = Nothing) As Boolean
            Return GetNormal().CrossProduct(v.GetNormal()).Length <= If(tol, Tolerance.Global).EqualVector
        End Function
        Public Function IsEqualTo(v As Vector3d, Optional tol As Tolerance = Nothing) As Boolean
            Return (Me - v).Length <= If(tol, Tolerance.Global).EqualVector
        End Function
        Public Function Negate() As Vector3d
            Return -Me
        End Function
        Public Function MultiplyBy(factor As Double) As Vector3d
            Return Me * factor
        End Function
        Public Function DivideBy(value As Double) As Vector3d
            Return Me / value
        End Function
        Public Function TransformBy(m As Matrix3d) As Vector3d
            Return m.Apply(New Point3d(pX, pY, pZ), 0).GetAsVector()
        End Function
        Public Shared Operator +(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator
        Public Shared Operator -(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator
        Public Shared Operator -(a As Vector3d) As Vector3d
            Return New Vector3d(-a.X, -a.Y, -a.Z)
        End Operator
        Public Shared Operator *(a As Vector3d, f As Double) As Vector3d
            Return New Vector3d(a.X * f, a.Y * f, a.Z * f)
        End Operator
        Public Shared Operator *(f As Double, a As Vector3d) As Vector3d
            Return a * f
        End Operator
        Public Shared Operator /(a As Vector3d, f As Double) As Vector3d
            Return New Vector3d(a.X / f, a.Y / f, a.Z / f)
        End Operator
        Public Shared Operator =(a As Vector3d, b As Vector3d) As Boolean
            Return a.IsEqualTo(b)
        End Operator
        Public Shared Operator <>(a As Vector3d, b As Vector3d) As Boolean
            Return Not a.IsEqualTo(b)
        End Operator
        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "({0},{1},{2})", pX, pY, pZ)
        End Function
    End Structure

    ''' <summary>A 4x4 transformation matrix, row-major; the default value is the identity.</summary>
    Public Structure Matrix3d
        Private ReadOnly pM As Double()
        Private Sub New(m As Double())
            pM = m
        End Sub
        Private ReadOnly Property M As Double()
            Get
                Return If(pM, {1.0, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1})
            End Get
        End Property
        Public ReadOnly Property Item(row As Integer, column As Integer) As Double
            Get
                Return M(row * 4 + column)
            End Get
        End Property
        Public Shared ReadOnly Property Identity As Matrix3d
            Get
                Return New Matrix3d()
            End Get
        End Property
        Public Shared Function Displacement(vector As Vector3d) As Matrix3d
            Return New Matrix3d({1.0, 0, 0, vector.X, 0, 1, 0, vector.Y, 0, 0, 1, vector.Z, 0, 0, 0, 1})
        End Function
        Public Shared Function Scaling(scaleAll As Double, center As Point3d) As Matrix3d
            Dim s As New Matrix3d({scaleAll, 0, 0, 0, 0, scaleAll, 0, 0, 0, 0, scaleAll, 0, 0, 0, 0, 1})
            Return Displacement(center.GetAsVector()) * s * Displacement(-center.GetAsVector())
        End Function
        ''' <summary>Rotation by angle (radians, right-handed) about an axis through center.</summary>
        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Dim u As Vector3d = axis.GetNormal()
            Dim c As Double = Math.Cos(angle), s As Double = Math.Sin(angle), t As Double = 1 - c
            Dim r As New Matrix3d({
                t * u.X * u.X + c, t * u.X * u.Y - s * u.Z, t * u.X * u.Z + s * u.Y, 0,
                t * u.X * u.Y + s * u.Z, t * u.Y * u.Y + c, t * u.Y * u.Z - s * u.X, 0,
                t * u.X * u.Z - s * u.Y, t * u.Y * u.Z + s * u.X, t * u.Z * u.Z + c, 0,
                0, 0, 0, 1})
            Return Displacement(center.GetAsVector()) * r * Displacement(-center.GetAsVector())
        End Function
        Public Function PreMultiplyBy(left As Matrix3d) As Matrix3d
            Return left * Me
        End Function
        Public Function PostMultiplyBy(right As Matrix3d) As Matrix3d
            Return Me * right
        End Function
        Public Shared Operator *(a As Matrix3d, b As Matrix3d) As Matrix3d
            Dim r(15) As Double
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    For k As Integer = 0 To 3
                        r(i * 4 + j) += a.M(i * 4 + k) * b.M(k * 4 + j)
                    Next
                Next
            Next
            Return New Matrix3d(r)
        End Operator
        ''' <summary>Applies the matrix to (x, y, z, w): w = 1 for points, 0 for vectors.</summary>
        Friend Function Apply(p As Point3d, w As Double) As Point3d
            Dim a As Double() = M
            Return New Point3d(a(0) * p.X + a(1) * p.Y + a(2) * p.Z + a(3) * w,
                               a(4) * p.X + a(5) * p.Y + a(6) * p.Z + a(7) * w,
                               a(8) * p.X + a(9) * p.Y + a(10) * p.Z + a(11) * w)
        End Function
    End Structure

    Public Class Plane
        Public ReadOnly Property Origin As Point3d
        Public ReadOnly Property Normal As Vector3d
        ''' <summary>The XY plane through the origin.</summary>
        Public Sub New()
            Me.New(Point3d.Origin, Vector3d.ZAxis)
        End Sub
        Public Sub New(origin As Point3d, normal As Vector3d)
            If normal.IsZeroLength() Then Throw New Runtime.Exception("eInvalidInput")
            Me.Origin = origin
            Me.Normal = normal.GetNormal()
        End Sub
        Public Function DistanceTo(point As Point3d) As Double
            Return Math.Abs((point - Origin).DotProduct(Normal))
        End Function
        ''' <summary>Where the line through p along direction meets the plane.</summary>
        Friend Function ProjectAlong(p As Point3d, direction As Vector3d) As Point3d
            Dim den As Double = direction.DotProduct(Normal)
            If Math.Abs(den) < 0.000000000001 Then Throw New Runtime.Exception("eInvalidInput")
            Return p + direction * ((Origin - p).DotProduct(Normal) / den)
        End Function
    End Class

    Public Class Point3dCollection
        Implements IEnumerable, IDisposable
        Private ReadOnly pItems As New List(Of Point3d)
        Public Sub New()
        End Sub
        Public Sub New(points As Point3d())
            pItems.AddRange(points)
        End Sub
        Public Function Add(value As Point3d) As Integer
            pItems.Add(value)
            Return pItems.Count - 1
        End Function
        Public Sub Insert(index As Integer, value As Point3d)
            pItems.Insert(index, value)
        End Sub
        Public Sub RemoveAt(index As Integer)
            pItems.RemoveAt(index)
        End Sub
        Public Sub Clear()
            pItems.Clear()
        End Sub
        Public Function IndexOf(value As Point3d) As Integer
            Return pItems.FindIndex(Function(p) p.IsEqualTo(value))
        End Function
        Public Function Contains(value As Point3d) As Boolean
            Return IndexOf(value) >= 0
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return pItems.Count
            End Get
        End Property
        Default Public Property Item(index As Integer) As Point3d
            Get
                Return pItems(index)
            End Get
            Set(value As Point3d)
                pItems(index) = value
            End Set
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pItems.GetEnumerator()
        End Function
        ''' <summary>
        ''' This body is empty because the points live in a managed list; AutoCAD's collection wraps
        ''' native memory that Dispose releases.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Point2dCollection
        Implements IEnumerable, IDisposable
        Private ReadOnly pItems As New List(Of Point2d)
        Public Function Add(value As Point2d) As Integer
            pItems.Add(value)
            Return pItems.Count - 1
        End Function
        Public Sub Clear()
            pItems.Clear()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return pItems.Count
            End Get
        End Property
        Default Public Property Item(index As Integer) As Point2d
            Get
                Return pItems(index)
            End Get
            Set(value As Point2d)
                pItems(index) = value
            End Set
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pItems.GetEnumerator()
        End Function
        ''' <summary>
        ''' This body is empty for the same reason as Point3dCollection.Dispose; AutoCAD's version
        ''' frees native memory.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
