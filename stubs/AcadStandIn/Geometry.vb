' Stand-in for the AutoCAD .NET API (not the real product), written for this project:
' Autodesk.AutoCAD.Geometry - points, vectors, 4x4 matrices (column vectors, A * B applies B first), extents.
Imports System.Globalization

Namespace Autodesk.AutoCAD.Geometry

    ''' <summary>Tolerance used by the = / <> operators and IsParallelTo.</summary>
    Partial Public Structure Tolerance
        Public ReadOnly EqualPoint As Double
        Public ReadOnly EqualVector As Double
        Public Sub New(equalVector As Double, equalPoint As Double)
            Me.EqualVector = equalVector
            Me.EqualPoint = equalPoint
        End Sub
        ''' <summary>
        ''' The Point3d and Vector3d = and &lt;&gt; operators, IsZeroLength and IsParallelTo use
        ''' this fixed value and never read EqualPoint or EqualVector; AutoCAD's comparisons use
        ''' Tolerance.Global instead.
        ''' </summary>
        Friend Const Eps As Double = 0.0000000001
    End Structure

    Partial Public Structure Point3d
        Private ReadOnly m_x, m_y, m_z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            m_x = x : m_y = y : m_z = z
        End Sub

        Public ReadOnly Property X As Double
            Get
                Return m_x
            End Get
        End Property
        Public ReadOnly Property Y As Double
            Get
                Return m_y
            End Get
        End Property
        Public ReadOnly Property Z As Double
            Get
                Return m_z
            End Get
        End Property

        Public Shared ReadOnly Property Origin As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property

        Public Function GetAsVector() As Vector3d
            Return New Vector3d(m_x, m_y, m_z)
        End Function

        Public Function GetVectorTo(p As Point3d) As Vector3d
            Return p - Me
        End Function

        Public Function DistanceTo(p As Point3d) As Double
            Return (p - Me).Length
        End Function

        ''' <summary>Returns M * p (the point is a column vector with w = 1).</summary>
        Public Function TransformBy(m As Matrix3d) As Point3d
            Return New Point3d(m(0, 0) * m_x + m(0, 1) * m_y + m(0, 2) * m_z + m(0, 3),
                               m(1, 0) * m_x + m(1, 1) * m_y + m(1, 2) * m_z + m(1, 3),
                               m(2, 0) * m_x + m(2, 1) * m_y + m(2, 2) * m_z + m(2, 3))
        End Function

        Public Shared Operator -(a As Point3d, b As Point3d) As Vector3d
            Return New Vector3d(a.m_x - b.m_x, a.m_y - b.m_y, a.m_z - b.m_z)
        End Operator
        Public Shared Operator +(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.m_x + v.X, p.m_y + v.Y, p.m_z + v.Z)
        End Operator
        Public Shared Operator -(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.m_x - v.X, p.m_y - v.Y, p.m_z - v.Z)
        End Operator
        Public Shared Operator =(a As Point3d, b As Point3d) As Boolean
            Return (a - b).Length <= Tolerance.Eps
        End Operator
        Public Shared Operator <>(a As Point3d, b As Point3d) As Boolean
            Return Not a = b
        End Operator

        ''' <summary>Exact comparison.</summary>
        Public Overloads Function Equals(p As Point3d) As Boolean
            Return m_x = p.m_x AndAlso m_y = p.m_y AndAlso m_z = p.m_z
        End Function
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Point3d AndAlso Equals(DirectCast(obj, Point3d))
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return m_x.GetHashCode() Xor (m_y.GetHashCode() << 1) Xor (m_z.GetHashCode() << 2)
        End Function

        ''' <summary>"(x,y,z)".</summary>
        Public Overrides Function ToString() As String
            Return ToString(CultureInfo.CurrentCulture)
        End Function
        Public Overloads Function ToString(provider As IFormatProvider) As String
            Return "(" & m_x.ToString(provider) & "," & m_y.ToString(provider) & "," & m_z.ToString(provider) & ")"
        End Function
    End Structure

    Partial Public Structure Vector3d
        Private ReadOnly m_x, m_y, m_z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            m_x = x : m_y = y : m_z = z
        End Sub

        Public ReadOnly Property X As Double
            Get
                Return m_x
            End Get
        End Property
        Public ReadOnly Property Y As Double
            Get
                Return m_y
            End Get
        End Property
        Public ReadOnly Property Z As Double
            Get
                Return m_z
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
                Return System.Math.Sqrt(m_x * m_x + m_y * m_y + m_z * m_z)
            End Get
        End Property

        Public Function IsZeroLength() As Boolean
            Return Length <= Tolerance.Eps
        End Function

        ''' <summary>Unit vector; a zero vector stays zero.</summary>
        Public Function GetNormal() As Vector3d
            Dim l As Double = Length
            If l = 0 Then Return Me
            Return New Vector3d(m_x / l, m_y / l, m_z / l)
        End Function

        Public Function CrossProduct(v As Vector3d) As Vector3d
            Return New Vector3d(m_y * v.m_z - m_z * v.m_y, m_z * v.m_x - m_x * v.m_z, m_x * v.m_y - m_y * v.m_x)
        End Function

        Public Function DotProduct(v As Vector3d) As Double
            Return m_x * v.m_x + m_y * v.m_y + m_z * v.m_z
        End Function

        ''' <summary>Unsigned angle 0..PI.</summary>
        Public Function GetAngleTo(v As Vector3d) As Double
            Dim l As Double = Length * v.Length
            If l = 0 Then Return 0
            Return System.Math.Atan2(CrossProduct(v).Length, DotProduct(v))
        End Function

        ''' <summary>True when the unit vectors are equal or opposite (within 1e-10).</summary>
        Public Function IsParallelTo(v As Vector3d) As Boolean
            If IsZeroLength() OrElse v.IsZeroLength() Then Return False
            Return GetNormal().CrossProduct(v.GetNormal()).Length <= Tolerance.Eps
        End Function

        Public Function Negate() As Vector3d
            Return New Vector3d(-m_x, -m_y, -m_z)
        End Function

        ''' <summary>Linear part of M only (no translation).</summary>
        Public Function TransformBy(m As Matrix3d) As Vector3d
            Return New Vector3d(m(0, 0) * m_x + m(0, 1) * m_y + m(0, 2) * m_z,
                                m(1, 0) * m_x + m(1, 1) * m_y + m(1, 2) * m_z,
                                m(2, 0) * m_x + m(2, 1) * m_y + m(2, 2) * m_z)
        End Function

        Public Shared Operator -(v As Vector3d) As Vector3d
            Return v.Negate()
        End Operator
        Public Shared Operator -(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.m_x - b.m_x, a.m_y - b.m_y, a.m_z - b.m_z)
        End Operator
        Public Shared Operator +(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.m_x + b.m_x, a.m_y + b.m_y, a.m_z + b.m_z)
        End Operator
        Public Shared Operator *(f As Double, v As Vector3d) As Vector3d
            Return New Vector3d(f * v.m_x, f * v.m_y, f * v.m_z)
        End Operator
        Public Shared Operator *(v As Vector3d, f As Double) As Vector3d
            Return f * v
        End Operator
        Public Shared Operator /(v As Vector3d, f As Double) As Vector3d
            Return New Vector3d(v.m_x / f, v.m_y / f, v.m_z / f)
        End Operator
        Public Shared Operator =(a As Vector3d, b As Vector3d) As Boolean
            Return (a - b).Length <= Tolerance.Eps
        End Operator
        Public Shared Operator <>(a As Vector3d, b As Vector3d) As Boolean
            Return Not a = b
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            If Not TypeOf obj Is Vector3d Then Return False
            Dim v As Vector3d = DirectCast(obj, Vector3d)
            Return m_x = v.m_x AndAlso m_y = v.m_y AndAlso m_z = v.m_z
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return m_x.GetHashCode() Xor (m_y.GetHashCode() << 1) Xor (m_z.GetHashCode() << 2)
        End Function
        Public Overrides Function ToString() As String
            Return ToString(CultureInfo.CurrentCulture)
        End Function
        Public Overloads Function ToString(provider As IFormatProvider) As String
            Return "(" & m_x.ToString(provider) & "," & m_y.ToString(provider) & "," & m_z.ToString(provider) & ")"
        End Function
    End Structure

    ''' <summary>
    ''' 4x4 affine matrix, row-major storage, element (row, col) = index row*4+col. Points are column vectors:
    ''' p' = M * p, so A * B applies B first. The default value (Nothing) is the zero matrix.
    ''' </summary>
    Partial Public Structure Matrix3d
        Private ReadOnly m_v As Double()

        ''' <summary>16 values row by row; translation in [3], [7], [11].</summary>
        Public Sub New(data As Double())
            If data Is Nothing OrElse data.Length <> 16 Then Throw New ArgumentException("Matrix3d needs 16 values")
            m_v = CType(data.Clone(), Double())
        End Sub

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Double
            Get
                If m_v Is Nothing Then Return 0
                Return m_v(row * 4 + column)
            End Get
        End Property

        ''' <summary>The 16 values row by row.</summary>
        Public Function ToArray() As Double()
            If m_v Is Nothing Then Return New Double(15) {}
            Return CType(m_v.Clone(), Double())
        End Function

        Public Shared ReadOnly Property Identity As Matrix3d
            Get
                Return New Matrix3d(New Double() {1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1})
            End Get
        End Property

        Public Shared Function Displacement(v As Vector3d) As Matrix3d
            Return New Matrix3d(New Double() {1, 0, 0, v.X, 0, 1, 0, v.Y, 0, 0, 1, v.Z, 0, 0, 0, 1})
        End Function

        ''' <summary>Uniform scaling by f about the point c.</summary>
        Public Shared Function Scaling(f As Double, c As Point3d) As Matrix3d
            Return New Matrix3d(New Double() {f, 0, 0, c.X * (1 - f), 0, f, 0, c.Y * (1 - f), 0, 0, f, c.Z * (1 - f), 0, 0, 0, 1})
        End Function

        ''' <summary>Right-hand rotation by angle (radians) about the axis through c.</summary>
        Public Shared Function Rotation(angle As Double, axis As Vector3d, c As Point3d) As Matrix3d
            Dim u As Vector3d = axis.GetNormal()
            Dim co As Double = System.Math.Cos(angle), si As Double = System.Math.Sin(angle), t As Double = 1 - co
            Dim x As Double = u.X, y As Double = u.Y, z As Double = u.Z
            Dim r As New Matrix3d(New Double() {
                t * x * x + co, t * x * y - si * z, t * x * z + si * y, 0,
                t * x * y + si * z, t * y * y + co, t * y * z - si * x, 0,
                t * x * z - si * y, t * y * z + si * x, t * z * z + co, 0,
                0, 0, 0, 1})
            Return Displacement(c.GetAsVector()) * r * Displacement(-c.GetAsVector())
        End Function

        ''' <summary>Maps the "from" frame onto the "to" frame: from + a*fx + b*fy + c*fz goes to to + a*tx + b*ty + c*tz.</summary>
        Public Shared Function AlignCoordinateSystem(fromOrigin As Point3d, fromXAxis As Vector3d, fromYAxis As Vector3d, fromZAxis As Vector3d,
                                                     toOrigin As Point3d, toXAxis As Vector3d, toYAxis As Vector3d, toZAxis As Vector3d) As Matrix3d
            Return Frame(toOrigin, toXAxis, toYAxis, toZAxis) * Frame(fromOrigin, fromXAxis, fromYAxis, fromZAxis).Inverse()
        End Function

        ' Matrix whose columns are the axes and the origin.
        Private Shared Function Frame(o As Point3d, x As Vector3d, y As Vector3d, z As Vector3d) As Matrix3d
            Return New Matrix3d(New Double() {x.X, y.X, z.X, o.X, x.Y, y.Y, z.Y, o.Y, x.Z, y.Z, z.Z, o.Z, 0, 0, 0, 1})
        End Function

        Public Shared Operator *(a As Matrix3d, b As Matrix3d) As Matrix3d
            Dim r(15) As Double
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    Dim s As Double = 0
                    For k As Integer = 0 To 3
                        s += a(i, k) * b(k, j)
                    Next
                    r(i * 4 + j) = s
                Next
            Next
            Return New Matrix3d(r)
        End Operator

        ''' <summary>Gauss-Jordan inverse; throws for a singular matrix.</summary>
        Public Function Inverse() As Matrix3d
            Dim a(3, 7) As Double
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    a(i, j) = Me(i, j)
                Next
                a(i, i + 4) = 1
            Next
            For c As Integer = 0 To 3
                Dim p As Integer = c
                For r As Integer = c + 1 To 3
                    If System.Math.Abs(a(r, c)) > System.Math.Abs(a(p, c)) Then p = r
                Next
                If System.Math.Abs(a(p, c)) < 1.0E-300 Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "Matrix3d is singular")
                For j As Integer = 0 To 7
                    Dim t As Double = a(c, j) : a(c, j) = a(p, j) : a(p, j) = t
                Next
                Dim d As Double = a(c, c)
                For j As Integer = 0 To 7
                    a(c, j) /= d
                Next
                For r As Integer = 0 To 3
                    If r <> c AndAlso a(r, c) <> 0 Then
                        Dim f As Double = a(r, c)
                        For j As Integer = 0 To 7
                            a(r, j) -= f * a(c, j)
                        Next
                    End If
                Next
            Next
            Dim res(15) As Double
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    res(i * 4 + j) = a(i, j + 4)
                Next
            Next
            Return New Matrix3d(res)
        End Function

        Public Overrides Function ToString() As String
            Return "(" & String.Join(",", ToArray().Select(Function(d) d.ToString(CultureInfo.InvariantCulture))) & ")"
        End Function
    End Structure

    ''' <summary>Axis-aligned box. The default value is empty; AddPoint/AddExtents grow it.</summary>
    Partial Public Structure Extents3d
        Private m_min, m_max As Point3d
        Private m_set As Boolean

        Public Sub New(min As Point3d, max As Point3d)
            m_min = min : m_max = max : m_set = True
        End Sub

        Public ReadOnly Property MinPoint As Point3d
            Get
                Return m_min
            End Get
        End Property
        Public ReadOnly Property MaxPoint As Point3d
            Get
                Return m_max
            End Get
        End Property
        ''' <summary>False until a point was added.</summary>
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Not m_set
            End Get
        End Property

        Public Sub AddPoint(p As Point3d)
            If Not m_set Then
                m_min = p : m_max = p : m_set = True
            Else
                m_min = New Point3d(System.Math.Min(m_min.X, p.X), System.Math.Min(m_min.Y, p.Y), System.Math.Min(m_min.Z, p.Z))
                m_max = New Point3d(System.Math.Max(m_max.X, p.X), System.Math.Max(m_max.Y, p.Y), System.Math.Max(m_max.Z, p.Z))
            End If
        End Sub

        Public Sub AddExtents(e As Extents3d)
            If e.m_set Then
                AddPoint(e.m_min)
                AddPoint(e.m_max)
            End If
        End Sub

        ''' <summary>The 8 corners of the box.</summary>
        Public Function Corners() As Point3d()
            Dim a As Point3d = m_min, b As Point3d = m_max
            Return New Point3d() {a, New Point3d(b.X, a.Y, a.Z), New Point3d(a.X, b.Y, a.Z), New Point3d(b.X, b.Y, a.Z),
                                  New Point3d(a.X, a.Y, b.Z), New Point3d(b.X, a.Y, b.Z), New Point3d(a.X, b.Y, b.Z), b}
        End Function

        ''' <summary>In place: the box becomes the extents of its transformed corners.</summary>
        Public Sub TransformBy(m As Matrix3d)
            If Not m_set Then Return
            Dim r As New Extents3d()
            For Each c As Point3d In Corners()
                r.AddPoint(c.TransformBy(m))
            Next
            m_min = r.m_min : m_max = r.m_max
        End Sub

        Public Overrides Function ToString() As String
            Return "(" & m_min.ToString() & "," & m_max.ToString() & ")"
        End Function
    End Structure

    Partial Public Class Point3dCollection
        Inherits Runtime.DisposableWrapper
        Implements IEnumerable(Of Point3d)

        Private ReadOnly m_items As New List(Of Point3d)

        Public Sub New()
        End Sub

        Public Function Add(p As Point3d) As Integer
            m_items.Add(p)
            Return m_items.Count - 1
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Point3d
            Get
                Return m_items(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Point3d) Implements IEnumerable(Of Point3d).GetEnumerator
            Return m_items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return m_items.GetEnumerator()
        End Function
    End Class

    ''' <summary>Viewport numbers for transient graphics; only constructed by the code.</summary>
    Partial Public Class IntegerCollection
        Inherits Runtime.DisposableWrapper
        Public Sub New()
        End Sub
    End Class

End Namespace
