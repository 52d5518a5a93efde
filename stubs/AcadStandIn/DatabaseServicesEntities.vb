' Stand-in for the AutoCAD .NET API (not the real product), written for this project:
' Autodesk.AutoCAD.DatabaseServices - entities: curves, regions, block references and solids.
' Solid3d is no modeller: it keeps a point cloud that bounds the body (BoundingPoints), so extents follow
' the generated dimensions through every transform and union.

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum BooleanOperationType
        BoolUnite = 0
        BoolSubtract = 2
    End Enum

    Public Enum Poly3dType
        SimplePoly = 0
    End Enum

    ''' <summary>Base of drawable database objects. Subclasses override TransformBy and either SamplePoints
    ''' (points whose box is the extents) or GeometricExtents.</summary>
    Partial Public MustInherit Class Entity
        Inherits DBObject

        Public Property Layer As String = "0"
        ''' <summary>256 = ByLayer.</summary>
        Public Property ColorIndex As Integer = 256

        Public ReadOnly Property BlockId As ObjectId
            Get
                Return OwnerId
            End Get
        End Property

        ''' <summary>Transforms the entity in place.</summary>
        Public Overridable Sub TransformBy(transform As Matrix3d)
        End Sub

        ''' <summary>Points whose bounding box is the entity's extents (Nothing when the subclass overrides GeometricExtents).</summary>
        Protected Friend Overridable Function SamplePoints() As IEnumerable(Of Point3d)
            Return Nothing
        End Function

        ''' <summary>World bounding box; throws for an entity without geometry.</summary>
        Public Overridable ReadOnly Property GeometricExtents As Extents3d
            Get
                Return BoxOf(SamplePoints(), Matrix3d.Identity)
            End Get
        End Property

        ''' <summary>Extents of the entity after transform m (exact for point-based entities).</summary>
        Protected Friend Overridable Function ExtentsUnder(m As Matrix3d) As Extents3d
            Dim pts As IEnumerable(Of Point3d) = SamplePoints()
            If pts IsNot Nothing Then Return BoxOf(pts, m)
            Dim e As Extents3d = GeometricExtents
            e.TransformBy(m)
            Return e
        End Function

        Friend Shared Function BoxOf(pts As IEnumerable(Of Point3d), m As Matrix3d) As Extents3d
            Dim e As New Extents3d()
            If pts IsNot Nothing Then
                For Each p As Point3d In pts
                    e.AddPoint(p.TransformBy(m))
                Next
            End If
            If e.IsEmpty Then Throw New Runtime.Exception(ErrorStatus.InvalidExtents)
            Return e
        End Function
    End Class

    ''' <summary>Curves: PathPoints runs from StartPoint to EndPoint (a closed curve repeats its first point).</summary>
    Partial Public MustInherit Class Curve
        Inherits Entity

        Public MustOverride ReadOnly Property StartPoint As Point3d
        Public MustOverride ReadOnly Property EndPoint As Point3d
        Public Overridable ReadOnly Property Closed As Boolean
            Get
                Return False
            End Get
        End Property
        Friend MustOverride Function PathPoints() As List(Of Point3d)

        Protected Friend Overrides Function SamplePoints() As IEnumerable(Of Point3d)
            Return PathPoints()
        End Function
    End Class

    Partial Public Class Line
        Inherits Curve

        Private m_start, m_end As Point3d

        Public Sub New()
        End Sub
        Public Sub New(startPt As Point3d, endPt As Point3d)
            m_start = startPt
            m_end = endPt
        End Sub

        Public Overrides ReadOnly Property StartPoint As Point3d
            Get
                Return m_start
            End Get
        End Property
        Public Overrides ReadOnly Property EndPoint As Point3d
            Get
                Return m_end
            End Get
        End Property

        Friend Overrides Function PathPoints() As List(Of Point3d)
            Return New List(Of Point3d) From {m_start, m_end}
        End Function

        Public Overrides Sub TransformBy(transform As Matrix3d)
            m_start = m_start.TransformBy(transform)
            m_end = m_end.TransformBy(transform)
        End Sub
    End Class

    ''' <summary>Circular arc, counter-clockwise about Normal from StartAngle to EndAngle. Angles are measured
    ''' from the plane's X axis given by the arbitrary-axis rule (see PlaneAxes).</summary>
    Partial Public Class Arc
        Inherits Curve

        Public Property Center As Point3d
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Radius As Double
        Public Property StartAngle As Double
        Public Property EndAngle As Double

        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double, startAngle As Double, endAngle As Double)
            Me.Center = center
            Me.Normal = normal.GetNormal()
            Me.Radius = radius
            Me.StartAngle = startAngle
            Me.EndAngle = endAngle
        End Sub

        ''' <summary>Arbitrary-axis rule: X = (|Nx| &lt; 1/64 and |Ny| &lt; 1/64 ? WorldY : WorldZ) x N, Y = N x X.</summary>
        Friend Shared Sub PlaneAxes(n As Vector3d, ByRef ax As Vector3d, ByRef ay As Vector3d)
            n = n.GetNormal()
            If System.Math.Abs(n.X) < 1 / 64.0 AndAlso System.Math.Abs(n.Y) < 1 / 64.0 Then
                ax = Vector3d.YAxis.CrossProduct(n).GetNormal()
            Else
                ax = Vector3d.ZAxis.CrossProduct(n).GetNormal()
            End If
            ay = n.CrossProduct(ax).GetNormal()
        End Sub

        Friend Shared Function PointOnCircle(c As Point3d, n As Vector3d, r As Double, angle As Double) As Point3d
            Dim ax, ay As Vector3d
            PlaneAxes(n, ax, ay)
            Return c + (r * System.Math.Cos(angle)) * ax + (r * System.Math.Sin(angle)) * ay
        End Function

        ' Transforms a circle: new centre, normal from the transformed plane axes, radius scaled.
        Friend Shared Sub TransformCircle(ByRef c As Point3d, ByRef n As Vector3d, ByRef r As Double, m As Matrix3d)
            Dim ax, ay As Vector3d
            PlaneAxes(n, ax, ay)
            Dim tx As Vector3d = ax.TransformBy(m), ty As Vector3d = ay.TransformBy(m)
            c = c.TransformBy(m)
            n = tx.CrossProduct(ty).GetNormal()
            ' Only the length of the transformed X axis scales the radius, so a non-uniform scale
            ' still yields a circle here. AutoCAD instead refuses to scale an arc or circle
            ' non-uniformly and throws.
            r *= tx.Length
        End Sub
        ' Angle of point p about c in the plane of normal n.
        Friend Shared Function AngleOf(c As Point3d, n As Vector3d, p As Point3d) As Double
            Dim ax, ay As Vector3d
            PlaneAxes(n, ax, ay)
            Dim v As Vector3d = p - c
            Dim a As Double = System.Math.Atan2(v.DotProduct(ay), v.DotProduct(ax))
            If a < 0 Then a += 2 * System.Math.PI
            Return a
        End Function

        Public Overrides ReadOnly Property StartPoint As Point3d
            Get
                Return PointOnCircle(Center, Normal, Radius, StartAngle)
            End Get
        End Property
        Public Overrides ReadOnly Property EndPoint As Point3d
            Get
                Return PointOnCircle(Center, Normal, Radius, EndAngle)
            End Get
        End Property

        Friend Overrides Function PathPoints() As List(Of Point3d)
            Dim a0 As Double = StartAngle, a1 As Double = EndAngle
            While a1 <= a0
                a1 += 2 * System.Math.PI
            End While
            ' The arc's extents come from samples spaced at most pi/16 apart, not from the true
            ' curve as in AutoCAD. A sample falls exactly on a quadrant only when the angles line
            ' up: for an arc from 0.1 to pi+0.1, none lands on pi/2, so the top of the box sits
            ' slightly below Center plus Radius.
            Dim n As Integer = System.Math.Max(2, CInt(System.Math.Ceiling((a1 - a0) / (System.Math.PI / 16))))
            Dim pts As New List(Of Point3d)
            For i As Integer = 0 To n
                pts.Add(PointOnCircle(Center, Normal, Radius, If(i = n, EndAngle, a0 + (a1 - a0) * i / n)))
            Next
            Return pts
        End Function

        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim s As Point3d = StartPoint.TransformBy(transform), e As Point3d = EndPoint.TransformBy(transform)
            Dim c As Point3d = Center, n As Vector3d = Normal, r As Double = Radius
            TransformCircle(c, n, r, transform)
            Center = c : Normal = n : Radius = r
            StartAngle = AngleOf(c, n, s)
            EndAngle = AngleOf(c, n, e)
        End Sub
    End Class

    Partial Public Class Circle
        Inherits Curve

        Public Property Center As Point3d = Point3d.Origin
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Radius As Double

        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double)
            Me.Center = center
            Me.Normal = normal.GetNormal()
            Me.Radius = radius
        End Sub

        Public Overrides ReadOnly Property StartPoint As Point3d
            Get
                Return Arc.PointOnCircle(Center, Normal, Radius, 0)
            End Get
        End Property
        Public Overrides ReadOnly Property EndPoint As Point3d
            Get
                Return StartPoint
            End Get
        End Property
        Public Overrides ReadOnly Property Closed As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>32 points (every 11.25 degrees, so the quadrant points are exact) plus the first again.</summary>
        Friend Overrides Function PathPoints() As List(Of Point3d)
            Dim pts As New List(Of Point3d)
            ' The box of these 32 samples reaches the true extents only where an extreme falls on
            ' a sample angle. For a circle tilted out of the world axes, the world extremes lie
            ' between samples, so the box can be slightly smaller than AutoCAD's exact circle
            ' extents.
            For i As Integer = 0 To 32
                pts.Add(Arc.PointOnCircle(Center, Normal, Radius, 2 * System.Math.PI * (i Mod 32) / 32))
            Next
            Return pts
        End Function

        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim c As Point3d = Center, n As Vector3d = Normal, r As Double = Radius
            Arc.TransformCircle(c, n, r, transform)
            Center = c : Normal = n : Radius = r
        End Sub
    End Class

    Partial Public Class Polyline3d
        Inherits Curve

        Private m_vertices As New List(Of Point3d)
        Private ReadOnly m_closed As Boolean

        Public Sub New()
        End Sub
        Public Sub New(type As Poly3dType, vertices As Point3dCollection, closed As Boolean)
            m_vertices.AddRange(vertices)
            m_closed = closed
        End Sub

        ''' <summary>The vertices in order.</summary>
        Public ReadOnly Property Vertices As List(Of Point3d)
            Get
                Return m_vertices
            End Get
        End Property
        Public Overrides ReadOnly Property Closed As Boolean
            Get
                Return m_closed
            End Get
        End Property
        Public Overrides ReadOnly Property StartPoint As Point3d
            Get
                Return m_vertices(0)
            End Get
        End Property
        Public Overrides ReadOnly Property EndPoint As Point3d
            Get
                Return If(m_closed, m_vertices(0), m_vertices(m_vertices.Count - 1))
            End Get
        End Property

        Friend Overrides Function PathPoints() As List(Of Point3d)
            Dim pts As New List(Of Point3d)(m_vertices)
            If m_closed AndAlso pts.Count > 0 Then pts.Add(pts(0))
            Return pts
        End Function

        Public Overrides Sub TransformBy(transform As Matrix3d)
            For i As Integer = 0 To m_vertices.Count - 1
                m_vertices(i) = m_vertices(i).TransformBy(transform)
            Next
        End Sub

        Public Overrides Function Clone() As Object
            Dim c As Polyline3d = DirectCast(MyBase.Clone(), Polyline3d)
            c.m_vertices = New List(Of Point3d)(m_vertices)
            Return c
        End Function
    End Class

    ''' <summary>Planar area bounded by one closed loop (kept as points) with its Normal.</summary>
    Partial Public Class Region
        Inherits Entity

        Private m_profile As New List(Of Point3d)
        Private m_normal As Vector3d

        Public Sub New()
        End Sub

        Public ReadOnly Property Normal As Vector3d
            Get
                Return m_normal
            End Get
        End Property

        ''' <summary>The boundary loop (first point not repeated).</summary>
        Public ReadOnly Property BoundaryPoints As List(Of Point3d)
            Get
                Return m_profile
            End Get
        End Property

        Protected Friend Overrides Function SamplePoints() As IEnumerable(Of Point3d)
            Return m_profile
        End Function

        ''' <summary>One region per closed loop: each closed curve, and each chain of open curves (lines, arcs)
        ''' that meet end to start (or end to end) and return to the chain's start. Throws when a chain stays open.</summary>
        Public Shared Function CreateFromCurves(curveSegments As DBObjectCollection) As DBObjectCollection
            Const tol As Double = 0.0001
            Dim result As New DBObjectCollection
            Dim open As New List(Of Curve)
            For Each o As DBObject In curveSegments
                Dim c As Curve = TryCast(o, Curve)
                If c Is Nothing Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "Not a curve: " & o.GetType().Name)
                If c.Closed Then
                    result.Add(FromLoop(c.PathPoints(), c))
                Else
                    open.Add(c)
                End If
            Next
            While open.Count > 0
                Dim chain As List(Of Point3d) = open(0).PathPoints()
                open.RemoveAt(0)
                While chain(0).DistanceTo(chain(chain.Count - 1)) > tol
                    Dim last As Point3d = chain(chain.Count - 1)
                    Dim nextCurve As Curve = open.FirstOrDefault(Function(c) c.StartPoint.DistanceTo(last) <= tol OrElse c.EndPoint.DistanceTo(last) <= tol)
                    If nextCurve Is Nothing Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "Curves do not form a closed loop")
                    open.Remove(nextCurve)
                    Dim pts As List(Of Point3d) = nextCurve.PathPoints()
                    If nextCurve.StartPoint.DistanceTo(last) > tol Then pts.Reverse()
                    chain.AddRange(pts.Skip(1))
                End While
                result.Add(FromLoop(chain, Nothing))
            End While
            Return result
        End Function

        ' Region from a closed point loop (last point = first point); a circle keeps its own normal.
        Private Shared Function FromLoop(pts As List(Of Point3d), source As Curve) As Region
            Dim r As New Region
            r.m_profile = pts.Take(pts.Count - 1).ToList()
            If TypeOf source Is Circle Then
                r.m_normal = DirectCast(source, Circle).Normal
            Else
                r.m_normal = NewellNormal(r.m_profile)
            End If
            If r.m_normal.IsZeroLength() Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "Degenerate region profile")
            Return r
        End Function

        Friend Shared Function NewellNormal(pts As List(Of Point3d)) As Vector3d
            Dim x, y, z As Double
            For i As Integer = 0 To pts.Count - 1
                Dim a As Point3d = pts(i), b As Point3d = pts((i + 1) Mod pts.Count)
                x += (a.Y - b.Y) * (a.Z + b.Z)
                y += (a.Z - b.Z) * (a.X + b.X)
                z += (a.X - b.X) * (a.Y + b.Y)
            Next
            Return New Vector3d(x, y, z).GetNormal()
        End Function

        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim o As Point3d = If(m_profile.Count > 0, m_profile(0), Point3d.Origin)
            Dim tip As Point3d = (o + m_normal).TransformBy(transform)
            m_profile = m_profile.Select(Function(p) p.TransformBy(transform)).ToList()
            Dim n As Vector3d = NewellNormal(m_profile)
            ' keep the orientation of the old normal (a mirror would flip the loop order)
            If n.DotProduct(tip - o.TransformBy(transform)) < 0 Then n = -n
            m_normal = n
        End Sub

        Public Overrides Function Clone() As Object
            Dim c As Region = DirectCast(MyBase.Clone(), Region)
            c.m_profile = New List(Of Point3d)(m_profile)
            Return c
        End Function
    End Class

    ''' <summary>Reference to a block definition placed by BlockTransform (position = where the block's Origin lands).</summary>
    Partial Public Class BlockReference
        Inherits Entity

        Private ReadOnly m_btrId As ObjectId

        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            m_btrId = blockTableRecord
            BlockTransform = Matrix3d.Displacement(position.GetAsVector())
        End Sub

        ''' <summary>Transform from block to world coordinates (settable for loading a drawing).</summary>
        Public Property BlockTransform As Matrix3d

        Public ReadOnly Property BlockTableRecord As ObjectId
            Get
                Return m_btrId
            End Get
        End Property

        Public ReadOnly Property Position As Point3d
            Get
                Return Point3d.Origin.TransformBy(BlockTransform)
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Dim btr As BlockTableRecord = TryCast(m_btrId.Target, BlockTableRecord)
                Return If(btr Is Nothing, Nothing, btr.Name)
            End Get
        End Property

        Protected Friend Overrides Function ReferencedIds() As IEnumerable(Of ObjectId)
            Return New ObjectId() {m_btrId}
        End Function

        Public Overrides Sub TransformBy(transform As Matrix3d)
            BlockTransform = transform * BlockTransform
        End Sub

        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Return ExtentsUnder(Matrix3d.Identity)
            End Get
        End Property

        ''' <summary>Union of the block's entities' extents, each taken through this reference's transform.</summary>
        Protected Friend Overrides Function ExtentsUnder(m As Matrix3d) As Extents3d
            Dim btr As BlockTableRecord = TryCast(m_btrId.Target, BlockTableRecord)
            Dim e As New Extents3d()
            If btr IsNot Nothing Then
                Dim toWorld As Matrix3d = m * BlockTransform * Matrix3d.Displacement(-btr.Origin.GetAsVector())
                For Each ent As Entity In btr.Entities
                    e.AddExtents(ent.ExtentsUnder(toWorld))
                Next
            End If
            If e.IsEmpty Then Throw New Runtime.Exception(ErrorStatus.InvalidExtents)
            Return e
        End Function
    End Class

    ''' <summary>Solid as a point cloud bounding the body (see file header).</summary>
    Partial Public Class Solid3d
        Inherits Entity

        Private m_points As New List(Of Point3d)
        Private Const Samples As Integer = 32

        Public Sub New()
        End Sub

        ''' <summary>The points that bound the solid (world coordinates).</summary>
        Public ReadOnly Property BoundingPoints As List(Of Point3d)
            Get
                Return m_points
            End Get
        End Property

        Protected Friend Overrides Function SamplePoints() As IEnumerable(Of Point3d)
            Return m_points
        End Function

        ''' <summary>Elliptic frustum centred on the origin along Z (z from -height/2 to +height/2).</summary>
        Public Sub CreateFrustum(height As Double, xRadius As Double, yRadius As Double, topXRadius As Double)
            ' No body is built, unlike AutoCAD. Only 32 points on each of the bottom and top rims
            ' are kept, and extents, transforms and booleans see nothing else.
            Dim topY As Double = If(xRadius = 0, topXRadius, yRadius * topXRadius / xRadius)
            m_points = New List(Of Point3d)
            For i As Integer = 0 To Samples - 1
                Dim a As Double = 2 * System.Math.PI * i / Samples
                m_points.Add(New Point3d(xRadius * System.Math.Cos(a), yRadius * System.Math.Sin(a), -height / 2))
                m_points.Add(New Point3d(topXRadius * System.Math.Cos(a), topY * System.Math.Sin(a), height / 2))
            Next
        End Sub

        ''' <summary>Sweeps the region along its normal by height (negative = backwards); a positive taper
        ''' angle moves the far profile inwards by |height|*tan(taper).</summary>
        Public Sub Extrude(region As Region, height As Double, taperAngle As Double)
            Dim prof As List(Of Point3d) = region.BoundaryPoints
            Dim n As Vector3d = region.Normal
            Dim c As New Point3d(prof.Average(Function(p) p.X), prof.Average(Function(p) p.Y), prof.Average(Function(p) p.Z))
            ' Instead of offsetting the profile's edges, each vertex moves toward the centroid of
            ' the profile points by the taper amount, capped at its own distance from it. The far
            ' profile, and so the extents, only approximate a real tapered extrusion.
            Dim shrink As Double = System.Math.Abs(height) * System.Math.Tan(taperAngle)
            m_points = New List(Of Point3d)(prof)
            For Each p As Point3d In prof
                Dim d As Vector3d = p - c
                d = d - d.DotProduct(n) * n
                Dim s As Double = System.Math.Min(shrink, d.Length)
                Dim q As Point3d = p + height * n
                If Not d.IsZeroLength() Then q = q - s * d.GetNormal()
                m_points.Add(q)
            Next
        End Sub

        ''' <summary>Turns the region about the axis through axisPoint by angle (radians, right hand), in steps
        ''' of at most 11.25 degrees.</summary>
        Public Sub Revolve(region As Region, axisPoint As Point3d, axisDirection As Vector3d, revolveAngle As Double)
            ' The solid here is just copies of the boundary loop at each step angle, not a swept
            ' body. AutoCAD builds a real revolved solid.
            Dim steps As Integer = System.Math.Max(1, CInt(System.Math.Ceiling(System.Math.Abs(revolveAngle) / (2 * System.Math.PI / Samples) - 0.000000001)))
            m_points = New List(Of Point3d)
            For k As Integer = 0 To steps
                Dim m As Matrix3d = Matrix3d.Rotation(revolveAngle * k / steps, axisDirection, axisPoint)
                For Each p As Point3d In region.BoundaryPoints
                    m_points.Add(p.TransformBy(m))
                Next
            Next
        End Sub

        ''' <summary>Unite adds the other solid's points; Subtract keeps this solid. The other solid is emptied.</summary>
        Public Sub BooleanOperation(operation As BooleanOperationType, solid As Solid3d)
            If solid Is Me Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "Boolean operation with itself")
            ' BoolSubtract leaves this solid's points untouched, so its extents stay as before the
            ' subtraction, whereas AutoCAD removes the other body's volume. BooleanOperationType
            ' also has no BoolIntersect member here.
            If operation = BooleanOperationType.BoolUnite Then m_points.AddRange(solid.m_points)
            solid.m_points = New List(Of Point3d)
        End Sub

        Public Overrides Sub TransformBy(transform As Matrix3d)
            m_points = m_points.Select(Function(p) p.TransformBy(transform)).ToList()
        End Sub

        Public Overrides Function Clone() As Object
            Dim c As Solid3d = DirectCast(MyBase.Clone(), Solid3d)
            c.m_points = New List(Of Point3d)(m_points)
            Return c
        End Function
    End Class

End Namespace
