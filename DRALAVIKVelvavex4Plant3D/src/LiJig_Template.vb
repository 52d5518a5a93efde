' Draws live previews of pipe-support assemblies while a point is being picked, and serves as a
' base for jigs that supply their own point input. The constructor turns fixed millimetre sizes
' into drawing units using the database's scale factor. It also derives clamp and support heights
' from the configuration number. WorldDraw then picks one of seven builders from the pipe kind
' ("V" or anything else) and that number. Every builder lays out temporary circles and lines in
' the local YZ plane around the origin, applies m_RotMat, moves the result to m_PipeCenterPoint,
' draws it and disposes it. This class never changes those two placement fields after
' construction, so any movement of the preview comes from code that assigns them.
Imports DRALAVIK.Velvavex4Plant3D.GlobalFunctions
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.GraphicsInterface
''' <summary>
''' MustInherit because it overrides WorldDraw but not the Sampler that DrawJig also requires, so a
''' derived class supplies the point input.
''' </summary>
Public MustInherit Class LiJig_Template
    Inherits DrawJig

#Region "Members"
    ''' <summary>
    ''' Point where every preview ends up. Each builder's local geometry is translated here after
    ''' rotation. It starts at the world origin.
    ''' </summary>
    Protected m_PipeCenterPoint As Point3d
    ''' <summary>
    ''' Rotation applied to the local geometry before the move to m_PipeCenterPoint. It stays the
    ''' identity until reassigned, so by default the local X axis is the world X axis.
    ''' </summary>
    Protected m_RotMat As Matrix3d = Matrix3d.Identity

    ''' <summary>
    ''' Pipe diameter used only for the preview (300 mm scaled). The clamp circle radius and most
    ''' clamp offsets are fractions of it.
    ''' </summary>
    Protected m_DrawPipeDia As Double
    ''' <summary>
    ''' Height along local Z where the support ends, taken from the constructor's configuration
    ''' switch. The second value starts equal and is read only for the second rod top in the 4H and
    ''' 4V layouts, so those two rods can end at different heights.
    ''' </summary>
    Protected m_SupportEdim, m_SupportEdim2 As Double
    ''' <summary>
    ''' Top height of the upper rectangle in layout 5, horizontal and vertical; it is two thirds of
    ''' m_SupportEdim.
    ''' </summary>
    Protected m_Trapeze2zOffset As Double
    Protected m_RectLength As Double
    ''' <summary>
    ''' Full span of the trapeze bar or vertical clamp along local Y. Geometry is mirrored about Y =
    ''' 0 using half of it.
    ''' </summary>
    Protected m_width As Double
    ''' <summary>
    ''' Clamp heights measured below the pipe centre, set in the constructor from the pipe diameter.
    ''' </summary>
    Protected m_ClampBaseFoot_Height As Double
    Protected m_ClampBase_Height As Double
    Protected m_SpringSupport_Height As Double
    Protected m_SupportOri As Vector3d
    Protected m_BuildDir As Vector3d

    ''' <summary>
    ''' Multiplied into every millimetre constant so the preview keeps the same physical size in
    ''' databases with different units.
    ''' </summary>
    Protected m_scaleFactor_MM2AcadUnits As Double
    Protected m_scaleFactor_AcadUnits2MM As Double

    Protected m_JigMessage As String = My.Resources.PleaseEnterPoint

    ''' <summary>
    ''' Configuration number chosen by the caller. It selects both the support height in the
    ''' constructor and the builder in WorldDraw.
    ''' </summary>
    Protected m_ConfigNo As Integer
    ''' <summary>
    ''' Pipe kind: the value "V" selects the vertical builders, and any other value the horizontal
    ''' ones.
    ''' </summary>
    Protected m_PipeKind As String

    ''' <summary>
    ''' Context objects handed in by the caller. This class stores them and reads only m_Db, to get
    ''' the unit scale factors.
    ''' </summary>
    Protected m_Doc As Document
    Protected m_ed As Editor
    Protected m_Db As Database
    Protected m_tr As Transaction
#End Region 'members

#Region "Construction"
    ''' <summary>
    ''' Precondition: PipeKind must not be Nothing, because PipeKind.Equals is called on it. All
    ''' sizes are fixed here; with a scale factor of 1 the preview uses a 300 pipe, a 100 lug, a
    ''' 1000 span and a 300 spring height.
    ''' </summary>
    Public Sub New(ConfigNo As Integer, PipeKind As String, ActiveDoc As Document, ActiveEditor As Editor, ActiveDb As Database, ActiveTrans As Transaction)
        Me.m_ConfigNo = ConfigNo
        Me.m_PipeKind = PipeKind

        'set current active, document, database, editor, transaction
        Me.m_Doc = ActiveDoc
        Me.m_ed = ActiveEditor
        Me.m_Db = ActiveDb
        Me.m_tr = ActiveTrans

        ' Both conversion factors are read from the database before any dimension is scaled,
        ' because every size below depends on them.
        m_scaleFactor_MM2AcadUnits = UnitConverter.MM2AcadUnits(Me.m_Db)
        m_scaleFactor_AcadUnits2MM = UnitConverter.AcadUnits2MM(Me.m_Db)

        Me.m_DrawPipeDia = 300 * m_scaleFactor_MM2AcadUnits
        Me.m_RectLength = 100 * Me.m_scaleFactor_MM2AcadUnits
        Me.m_width = 1000 * Me.m_scaleFactor_MM2AcadUnits
        Me.m_SpringSupport_Height = 300 * Me.m_scaleFactor_MM2AcadUnits


        Me.m_PipeCenterPoint = Point3d.Origin
        ' Foot height is two thirds of the diameter, and the clamp base reaches from the pipe
        ' centre through the lower half of the pipe and the foot. With a factor of 1 that gives
        ' 200 and 150 + 200 = 350.
        Me.m_ClampBaseFoot_Height = 2 / 3 * m_DrawPipeDia
        Me.m_ClampBase_Height = m_DrawPipeDia / 2 + m_ClampBaseFoot_Height


        ' Support height by configuration: 2 ends at the clamp base (350 with a factor of 1), 3
        ' adds the spring height (650), and every other number, including both vertical layouts,
        ' uses 1500.
        If ConfigNo = 2 Then
            Me.m_SupportEdim = m_ClampBase_Height
        ElseIf ConfigNo = 3 Then
            Me.m_SupportEdim = m_ClampBase_Height + m_SpringSupport_Height
        Else
            Me.m_SupportEdim = 1500 * Me.m_scaleFactor_MM2AcadUnits
        End If
        ' Both rod tops start level.
        Me.m_SupportEdim2 = Me.m_SupportEdim

        ' String.Equals is case-sensitive, so only an upper-case "V" picks the Z orientation.
        If PipeKind.Equals("V") Then
            Me.m_SupportOri = Vector3d.ZAxis
        Else
            Me.m_SupportOri = Vector3d.XAxis
        End If

        ' Computed after m_SupportEdim is final, so it follows the configuration: 1000 when the
        ' support height is 1500.
        Me.m_Trapeze2zOffset = 2 / 3 * m_SupportEdim
        Me.m_BuildDir = -Vector3d.XAxis
    End Sub
#End Region 'construction

    ''' <summary>
    ''' Returns the final entered point
    ''' </summary>
    Public ReadOnly Property EnteredPoint As Point3d
        Get
            ' Returns m_EnteredPoint as stored. Nothing in this class assigns it, so it stays the
            ' default point unless a derived class writes it.
            Return m_EnteredPoint
        End Get
    End Property
    Protected m_EnteredPoint As Point3d

    ''' <summary>
    ''' Colours are AutoCAD Color Index numbers, giving each part its own colour: cyan clamps, green
    ''' rods, yellow trapezes, red springs and blue lugs.
    ''' </summary>
    Protected m_ClampColor As Integer = 4
    Protected m_RodColor As Integer = 3
    Protected m_TrapezeColor As Integer = 2
    Protected m_SpringColor As Integer = 1
    Protected m_LugColor As Integer = 5

    ''' <summary>
    ''' Builds a circle that is never added to the database. The caller owns it and must dispose it,
    ''' as each builder does after drawing.
    ''' </summary>
    Public Function NewCircle(pt As Point3d, Normal As Vector3d, Radius As Double, Color As Integer) As Entity
        Dim MyNewCircle As Entity = New Circle(pt, Normal, Radius)
        MyNewCircle.ColorIndex = Color
        Return MyNewCircle
    End Function
    ''' <summary>
    ''' Same ownership rule as NewCircle, applied to a single coloured line segment.
    ''' </summary>
    Public Function NewLine(ByVal p1 As Point3d, ByVal p2 As Point3d, ByVal Color As Integer) As Entity
        Dim MyNewLine As Entity = New Line(p1, p2)
        MyNewLine.ColorIndex = Color
        Return MyNewLine
    End Function

    ''' <summary>
    ''' Picks the builder from pipe kind and configuration. Vertical pipes have only layouts 4 and
    ''' 5, and horizontal pipes have 1 to 5. Any other pair reaches End Function and returns False,
    ''' the Boolean default, so nothing is drawn.
    ''' </summary>
    Protected Overrides Function WorldDraw(draw As WorldDraw) As Boolean
        If m_PipeKind = "V" Then
            Select Case m_ConfigNo
                Case 4
                    Return Me.WorldDraw_4V(draw)
                Case 5
                    Return Me.WorldDraw_5V(draw)
            End Select
        Else
            Select Case m_ConfigNo
                Case 1
                    Return Me.WorldDraw_1H(draw)
                Case 2
                    Return Me.WorldDraw_2H(draw)
                Case 3
                    Return Me.WorldDraw_3H(draw)
                Case 4
                    Return Me.WorldDraw_4H(draw)
                Case 5
                    Return Me.WorldDraw_5H(draw)
            End Select
        End If
    End Function

    ''' <summary>
    ''' Horizontal layout 1: a lug rectangle above the pipe, joined to the pipe top by one rod.
    ''' Everything lies in the YZ plane, with the pipe axis along local X.
    ''' </summary>
    Protected Function WorldDraw_1H(draw As WorldDraw) As Boolean
        Try
            ' Lug corners form a square of side m_RectLength, centred on Y = 0, whose top edge
            ' sits at m_SupportEdim. With a factor of 1 and height 1500, it spans Y from -50 to 50
            ' and Z from 1400 to 1500.
            Dim pA = New Point3d(0.0, 0 - Me.m_RectLength / 2, Me.m_SupportEdim)
            Dim pB = New Point3d(0.0, 0 + Me.m_RectLength / 2, Me.m_SupportEdim)
            Dim pC = New Point3d(0.0, 0 - Me.m_RectLength / 2, Me.m_SupportEdim - Me.m_RectLength)
            Dim pD = New Point3d(0.0, 0 + Me.m_RectLength / 2, Me.m_SupportEdim - Me.m_RectLength)

            Dim MyDbObjects As DBObjectCollection = New DBObjectCollection
            MyDbObjects.Add(NewCircle(New Point3d(0.0, 0.0, 0.0), Vector3d.XAxis, m_DrawPipeDia / 2, Me.m_ClampColor))
            MyDbObjects.Add(NewLine(pA, pB, Me.m_LugColor))
            MyDbObjects.Add(NewLine(pB, pD, Me.m_LugColor))
            MyDbObjects.Add(NewLine(pD, pC, Me.m_LugColor))
            MyDbObjects.Add(NewLine(pC, pA, Me.m_LugColor))
            ' The rod runs from the top of the pipe (Z 150) to the underside of the lug (Z 1400).
            MyDbObjects.Add(NewLine(New Point3d(0.0, 0.0, Me.m_DrawPipeDia / 2), New Point3d(0.0, 0.0, Me.m_SupportEdim - Me.m_RectLength), Me.m_RodColor))

            ' In this product m_RotMat acts first and the displacement second, so the shape is
            ' rotated about the pipe centre at the local origin and only then moved. Reversing the
            ' order would rotate the moved shape about the world origin.
            Dim NewMt As Matrix3d = Matrix3d.Displacement(Me.m_PipeCenterPoint.GetAsVector()) * m_RotMat
            For Each MyEntity As Entity In MyDbObjects
                MyEntity.TransformBy(NewMt)
                draw.Geometry.Draw(MyEntity)
                ' Each entity is disposed right after drawing because it never becomes part of the
                ' database.
                MyEntity.Dispose()
                MyEntity = Nothing
            Next

            MyDbObjects.Dispose()

            Return True
        Catch ex As System.Exception
            ' A failure while building or drawing is logged and reported as False instead of
            ' escaping into the jig.
            Call LogAndPrint(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Horizontal layout 2: a clamp hanging from the pipe down to m_SupportEdim below its centre,
    ''' drawn as an open outline mirrored about Y = 0.
    ''' </summary>
    Protected Function WorldDraw_2H(draw As WorldDraw) As Boolean
        Try
            ' The outline starts on the pipe circle at 45 degrees below the horizontal. With a 300
            ' diameter, Y is 106.07 and Z is -106.07.
            Dim p1 = New Point3d(0.0, Me.m_DrawPipeDia / 2 * Math.Cos(Math.PI / 4), - Me.m_DrawPipeDia / 2 * Math.Sin(Math.PI / 4))
            ' The outer corner sits a third of the way from the start point down to the support
            ' height. With height 350, Z = -(350 - 106.07) / 3 = -81.31 at Y = 150, which lies
            ' above the start point.
            Dim p2 = New Point3d(0.0, Me.m_DrawPipeDia / 2, - (Me.m_SupportEdim + p1.Z) / 3)
            ' Bottom corners sit at -m_SupportEdim, and the remaining points mirror these in Y, so
            ' the outline from p1 to p5 is symmetric and open at the top.
            Dim p3 = New Point3d(0.0, p2.Y, - Me.m_SupportEdim)
            Dim p4 = New Point3d(0.0, -p3.Y, p3.Z)
            Dim p6 = New Point3d(0.0, -p2.Y, p2.Z)
            Dim p5 = New Point3d(0.0, -p1.Y, p1.Z)

            Dim MyDbObjects As DBObjectCollection = New DBObjectCollection
            MyDbObjects.Add(NewCircle(New Point3d(0.0, 0.0, 0.0), Vector3d.XAxis, m_DrawPipeDia / 2, Me.m_ClampColor))
            MyDbObjects.Add(NewLine(p1, p2, Me.m_ClampColor))
            MyDbObjects.Add(NewLine(p2, p3, Me.m_ClampColor))
            MyDbObjects.Add(NewLine(p3, p4, Me.m_ClampColor))
            MyDbObjects.Add(NewLine(p4, p6, Me.m_ClampColor))
            MyDbObjects.Add(NewLine(p6, p5, Me.m_ClampColor))

            Dim NewMt As Matrix3d = Matrix3d.Displacement(Me.m_PipeCenterPoint.GetAsVector()) * m_RotMat
            For Each MyEntity As Entity In MyDbObjects
                MyEntity.TransformBy(NewMt)
                draw.Geometry.Draw(MyEntity)
                MyEntity.Dispose()
            Next
            MyDbObjects.Dispose()

            Return True
        Catch ex As System.Exception
            Call LogAndPrint(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Horizontal layout 3: a clamp with fixed offsets, plus a spring support below it that reaches
    ''' down to m_SupportEdim.
    ''' </summary>
    Protected Function WorldDraw_3H(draw As WorldDraw) As Boolean
        Try
            ' The clamp side drops to 100 below the pipe bottom and the base to
            ' -m_ClampBase_Height, so with a factor of 1 the corners sit at Z -250 and -350.
            Dim A1 = New Point3d(0.0, Me.m_DrawPipeDia / 2 * Math.Cos(Math.PI / 4), - Me.m_DrawPipeDia / 2 * Math.Sin(Math.PI / 4))
            Dim A2 = New Point3d(0.0, Me.m_DrawPipeDia / 2, - Me.m_DrawPipeDia / 2 - 100 * Me.m_scaleFactor_MM2AcadUnits)
            Dim A3 = New Point3d(0.0, A2.Y, - Me.m_ClampBase_Height)
            Dim A4 = New Point3d(0.0, -A3.Y, A3.Z)
            Dim A6 = New Point3d(0.0, -A2.Y, A2.Z)
            Dim A5 = New Point3d(0.0, -A1.Y, A1.Z)

            'first load needed params
            Dim SpringSupportWidth As Double = 3 / 4 * Me.m_DrawPipeDia / 2
            ' Spring sizes are fractions of the pipe radius. The neck width is 3/4 of it and this
            ' body width 5/4: 112.5 and 187.5 with a 300 pipe. Half of each is used as the Y
            ' offset.
            Dim SpringSupportPipeRadiusDim As Double = 5 / 4 * Me.m_DrawPipeDia / 2

            ' The spring neck is two vertical strokes running 50 below the clamp base, with no top
            ' or bottom edge.
            Dim Sp1 = New Point3d(0.0, SpringSupportWidth / 2, A3.Z)
            Dim Sp2 = New Point3d(0.0, Sp1.Y, Sp1.Z - 50 * Me.m_scaleFactor_MM2AcadUnits)
            Dim Sp6 = New Point3d(0.0, -SpringSupportWidth / 2, Sp2.Z)
            Dim Sp5 = New Point3d(0.0, Sp6.Y, Sp1.Z)

            ' The spring body is a closed rectangle from the neck's lower end down to
            ' m_SupportEdim. In layout 3 that height is the clamp base plus the spring height, so
            ' the body is 650 - 400 = 250 tall with a factor of 1.
            Dim Sp3 = New Point3d(0.0, SpringSupportPipeRadiusDim / 2, Sp2.Z)
            Dim Sp4 = New Point3d(0.0, Sp3.Y, - Me.m_SupportEdim)
            Dim Sp8 = New Point3d(0.0, -SpringSupportPipeRadiusDim / 2, Sp4.Z)
            Dim Sp7 = New Point3d(0.0, Sp8.Y, Sp3.Z)

            Dim MyDbObjects As DBObjectCollection = New DBObjectCollection
            MyDbObjects.Add(Me.NewCircle(New Point3d(0.0, 0.0, 0.0), Vector3d.XAxis, Me.m_DrawPipeDia / 2, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(A1, A2, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(A2, A3, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(A3, A4, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(A4, A6, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(A6, A5, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(Sp1, Sp2, Me.m_SpringColor))
            MyDbObjects.Add(Me.NewLine(Sp6, Sp5, Me.m_SpringColor))
            MyDbObjects.Add(Me.NewLine(Sp7, Sp3, Me.m_SpringColor))
            MyDbObjects.Add(Me.NewLine(Sp3, Sp4, Me.m_SpringColor))
            MyDbObjects.Add(Me.NewLine(Sp4, Sp8, Me.m_SpringColor))
            MyDbObjects.Add(Me.NewLine(Sp8, Sp7, Me.m_SpringColor))

            Dim NewMt As Matrix3d = Matrix3d.Displacement(Me.m_PipeCenterPoint.GetAsVector()) * m_RotMat
            For Each MyEntity As Entity In MyDbObjects
                MyEntity.TransformBy(NewMt)
                draw.Geometry.Draw(MyEntity)
                MyEntity.Dispose()
            Next
            MyDbObjects.Dispose()

            Return True
        Catch ex As System.Exception
            Call LogAndPrint(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Horizontal layout 4: a deeper clamp resting on a trapeze bar, with two rods rising from the
    ''' bar's ends to m_SupportEdim and m_SupportEdim2.
    ''' </summary>
    Protected Function WorldDraw_4H(draw As WorldDraw) As Boolean
        Try
            Dim A1 = New Point3d(0.0, Me.m_DrawPipeDia / 2 * Math.Cos(Math.PI / 4), - Me.m_DrawPipeDia / 2 * Math.Sin(Math.PI / 4))
            Dim A2 = New Point3d(0.0, Me.m_DrawPipeDia / 2, - Me.m_DrawPipeDia / 2 - 100 * Me.m_scaleFactor_MM2AcadUnits)
            ' The clamp base here is 300 below the pipe bottom, independent of the configuration
            ' heights. That is Z -450 with a factor of 1, which is also the top of the trapeze.
            Dim A3 = New Point3d(0.0, A2.Y, - Me.m_DrawPipeDia / 2 - 300 * Me.m_scaleFactor_MM2AcadUnits)
            Dim A4 = New Point3d(0.0, -A3.Y, A3.Z)
            Dim A6 = New Point3d(0.0, -A2.Y, A2.Z)
            Dim A5 = New Point3d(0.0, -A1.Y, A1.Z)

            ' The trapeze spans the full m_width (1000 mm) centred on the pipe. The rods rise
            ' from its top corners S2 and S5.
            Dim S2 = New Point3d(0.0, -Me.m_width / 2, A3.Z)
            ' The bar is 100 deep, so with the defaults it spans Y -500 to 500 and Z -450 to -550.
            Dim S3 = New Point3d(0.0, S2.Y, S2.Z - 100 * Me.m_scaleFactor_MM2AcadUnits)
            Dim S4 = New Point3d(0.0, -S3.Y, S3.Z)
            Dim S5 = New Point3d(0.0, S4.Y, S2.Z)

            ' Rod tops reuse the bar's end Y values, so the rods are vertical; with height 1500
            ' each rod is 1950 long.
            Dim B2 = New Point3d(0.0, S2.Y, Me.m_SupportEdim)
            Dim B3 = New Point3d(0.0, S4.Y, Me.m_SupportEdim2)

            Dim MyDbObjects As DBObjectCollection = New DBObjectCollection
            MyDbObjects.Add(Me.NewCircle(New Point3d(0.0, 0.0, 0.0), Vector3d.XAxis, Me.m_DrawPipeDia / 2, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(A1, A2, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(A2, A3, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(A3, A4, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(A4, A6, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(A6, A5, Me.m_ClampColor))
            'add S-Trapez
            MyDbObjects.Add(Me.NewLine(S2, S3, Me.m_TrapezeColor))
            MyDbObjects.Add(Me.NewLine(S3, S4, Me.m_TrapezeColor))
            MyDbObjects.Add(Me.NewLine(S4, S5, Me.m_TrapezeColor))
            MyDbObjects.Add(Me.NewLine(S5, S2, Me.m_TrapezeColor))
            'Add Rod from S to B
            MyDbObjects.Add(Me.NewLine(S2, B2, Me.m_RodColor))
            MyDbObjects.Add(Me.NewLine(S5, B3, Me.m_RodColor))

            Dim NewMt As Matrix3d = Matrix3d.Displacement(Me.m_PipeCenterPoint.GetAsVector()) * m_RotMat
            For Each MyEntity As Entity In MyDbObjects
                MyEntity.TransformBy(NewMt)
                draw.Geometry.Draw(MyEntity)
                MyEntity.Dispose()
            Next
            MyDbObjects.Dispose()

            Return True
        Catch ex As System.Exception
            Call LogAndPrint(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Vertical layout 4: no pipe circle is drawn. A closed clamp outline spanning m_width hangs
    ''' from two rods.
    ''' </summary>
    Protected Function WorldDraw_4V(draw As WorldDraw) As Boolean
        Try
            ' This is the sign of m_width, 1 or -1. m_width must be nonzero here, since a zero
            ' width makes this 0 / 0, which is NaN for Double.
            Dim faktor As Double = Math.Abs(m_width) / m_width
            ' With the defaults the outline runs through T1 (500, 0), T2 (500, -56.25) and T3
            ' (150, -112.5), then their mirror images, and closes back to T1.
            Dim T1 = New Point3d(0.0, m_width / 2, 0.0)
            Dim T2 = New Point3d(0.0, T1.Y, -0.375 * Me.m_DrawPipeDia / 2)
            ' Multiplying by the sign keeps this lower corner on the same side as T1 when m_width
            ' is negative, so the outline does not cross itself.
            Dim T3 = New Point3d(0.0, faktor * Me.m_DrawPipeDia / 2, -0.75 * Me.m_DrawPipeDia / 2)
            Dim T4 = New Point3d(0.0, -T3.Y, T3.Z)
            Dim T6 = New Point3d(0.0, -T2.Y, T2.Z)
            Dim T5 = New Point3d(0.0, -T1.Y, T1.Z)

            ' The two rods rise vertically from the top corners T1 and T5 to the two support
            ' heights.
            Dim B2 = New Point3d(0.0, T1.Y, Me.m_SupportEdim)
            Dim B3 = New Point3d(0.0, T5.Y, Me.m_SupportEdim2)

            Dim MyDbObjects As DBObjectCollection = New DBObjectCollection
            MyDbObjects.Add(Me.NewLine(T1, T2, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(T2, T3, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(T3, T4, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(T4, T6, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(T6, T5, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(T5, T1, Me.m_ClampColor))
            'Add Rod from T to B
            MyDbObjects.Add(Me.NewLine(T1, B2, Me.m_RodColor))
            MyDbObjects.Add(Me.NewLine(T5, B3, Me.m_RodColor))
            Dim NewMt As Matrix3d = Matrix3d.Displacement(Me.m_PipeCenterPoint.GetAsVector()) * m_RotMat
            For Each MyEntity As Entity In MyDbObjects
                MyEntity.TransformBy(NewMt)
                draw.Geometry.Draw(MyEntity)
                MyEntity.Dispose()
            Next
            MyDbObjects.Dispose()

            Return True
        Catch ex As System.Exception
            Call LogAndPrint(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Horizontal layout 5: the layout 4 clamp and trapeze bar, hung by two rods from an upper
    ''' rectangle, which in turn hangs from one central rod.
    ''' </summary>
    Protected Function WorldDraw_5H(draw As WorldDraw) As Boolean
        Try
            Dim T1 = New Point3d(0.0, Me.m_DrawPipeDia / 2 * Math.Cos(Math.PI / 4), - Me.m_DrawPipeDia / 2 * Math.Sin(Math.PI / 4))
            Dim T2 = New Point3d(0.0, Me.m_DrawPipeDia / 2, - Me.m_DrawPipeDia / 2 - 100 * Me.m_scaleFactor_MM2AcadUnits)
            Dim T3 = New Point3d(0.0, T2.Y, - Me.m_DrawPipeDia / 2 - 300 * Me.m_scaleFactor_MM2AcadUnits)
            Dim T4 = New Point3d(0.0, -T3.Y, T3.Z)
            Dim T6 = New Point3d(0.0, -T2.Y, T2.Z)
            Dim T5 = New Point3d(0.0, -T1.Y, T1.Z)

            ' This bar starts at +m_width / 2 rather than -m_width / 2 as in layout 4; because it
            ' is mirrored, it covers the same span.
            Dim S2 = New Point3d(0.0, Me.m_width / 2, T3.Z)
            Dim S3 = New Point3d(0.0, S2.Y, S2.Z - 100 * Me.m_scaleFactor_MM2AcadUnits)
            Dim S4 = New Point3d(0.0, -S3.Y, S3.Z)
            Dim S5 = New Point3d(0.0, S4.Y, S2.Z)

            ' The upper rectangle has its top at m_Trapeze2zOffset, is 100 deep and has the same
            ' span as the bar. With the defaults it runs from Z 1000 down to 900, and the side
            ' rods end on its underside corners.
            Dim U2 = New Point3d(0.0, S2.Y, Me.m_Trapeze2zOffset)
            Dim U3 = New Point3d(0.0, U2.Y, U2.Z - 100 * Me.m_scaleFactor_MM2AcadUnits)
            Dim U4 = New Point3d(0.0, -U3.Y, U3.Z)
            Dim U5 = New Point3d(0.0, U4.Y, U2.Z)

            ' The central rod starts at the rectangle's top centre and rises to m_SupportEdim:
            ' from Z 1000 to 1500 with the defaults.
            Dim B1 = New Point3d(0.0, 0.0, U2.Z)
            Dim B2 = New Point3d(0.0, 0.0, Me.m_SupportEdim)

            Dim MyDbObjects As DBObjectCollection = New DBObjectCollection
            MyDbObjects.Add(Me.NewCircle(New Point3d(0.0, 0.0, 0.0), Vector3d.XAxis, Me.m_DrawPipeDia / 2, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(T1, T2, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(T2, T3, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(T3, T4, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(T4, T6, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(T6, T5, Me.m_ClampColor))
            'add S-Trapez
            MyDbObjects.Add(Me.NewLine(S2, S3, Me.m_TrapezeColor))
            MyDbObjects.Add(Me.NewLine(S3, S4, Me.m_TrapezeColor))
            MyDbObjects.Add(Me.NewLine(S4, S5, Me.m_TrapezeColor))
            MyDbObjects.Add(Me.NewLine(S5, S2, Me.m_TrapezeColor))
            'add U - Rectangle
            MyDbObjects.Add(Me.NewLine(U2, U3, Me.m_TrapezeColor))
            MyDbObjects.Add(Me.NewLine(U3, U4, Me.m_TrapezeColor))
            MyDbObjects.Add(Me.NewLine(U4, U5, Me.m_TrapezeColor))
            MyDbObjects.Add(Me.NewLine(U5, U2, Me.m_TrapezeColor))
            'Add Rods from S to U
            MyDbObjects.Add(Me.NewLine(S2, U3, Me.m_RodColor))
            MyDbObjects.Add(Me.NewLine(S5, U4, Me.m_RodColor))
            'Add Rod from U to B
            MyDbObjects.Add(Me.NewLine(B1, B2, Me.m_RodColor))

            Dim NewMt As Matrix3d = Matrix3d.Displacement(Me.m_PipeCenterPoint.GetAsVector()) * m_RotMat
            For Each MyEntity As Entity In MyDbObjects
                MyEntity.TransformBy(NewMt)
                draw.Geometry.Draw(MyEntity)
                MyEntity.Dispose()
            Next
            MyDbObjects.Dispose()

            Return True
        Catch ex As System.Exception
            Call LogAndPrint(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Vertical layout 5: the vertical clamp of layout 4 hung from an upper rectangle by two rods,
    ''' with one central rod above it.
    ''' </summary>
    Protected Function WorldDraw_5V(draw As WorldDraw) As Boolean
        Try
            Dim T1 = New Point3d(0.0, Me.m_width / 2, 0.0)
            Dim T2 = New Point3d(0.0, T1.Y, -0.375 * Me.m_DrawPipeDia / 2)
            ' With the defaults the clamp outline matches vertical layout 4: corners at Y ±500 and
            ' ±150, reaching down to Z -112.5.
            Dim T3 = New Point3d(0.0, Me.m_DrawPipeDia / 2, -0.75 * Me.m_DrawPipeDia / 2)
            Dim T4 = New Point3d(0.0, -T3.Y, T3.Z)
            Dim T6 = New Point3d(0.0, -T2.Y, T2.Z)
            Dim T5 = New Point3d(0.0, -T1.Y, T1.Z)

            ' The rectangle and central rod repeat horizontal layout 5. The clamp's top corners T1
            ' and T5 take the place of the trapeze corners as the starts of the side rods.
            Dim U2 = New Point3d(0.0, T1.Y, Me.m_Trapeze2zOffset)
            Dim U3 = New Point3d(0.0, U2.Y, U2.Z - 100 * Me.m_scaleFactor_MM2AcadUnits)
            Dim U4 = New Point3d(0.0, -U3.Y, U3.Z)
            Dim U5 = New Point3d(0.0, U4.Y, U2.Z)

            Dim B1 = New Point3d(0.0, 0.0, U2.Z)
            Dim B2 = New Point3d(0.0, 0.0, Me.m_SupportEdim)

            Dim MyDbObjects As DBObjectCollection = New DBObjectCollection
            MyDbObjects.Add(Me.NewLine(T1, T2, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(T2, T3, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(T3, T4, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(T4, T6, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(T6, T5, Me.m_ClampColor))
            MyDbObjects.Add(Me.NewLine(T5, T1, Me.m_ClampColor))
            'Add Rod from B1 to B2
            MyDbObjects.Add(Me.NewLine(B1, B2, Me.m_RodColor))

            'Add Rod from T to U
            MyDbObjects.Add(Me.NewLine(T1, U3, Me.m_RodColor))
            MyDbObjects.Add(Me.NewLine(T5, U4, Me.m_RodColor))
            'add U-Trapez
            MyDbObjects.Add(Me.NewLine(U2, U3, Me.m_TrapezeColor))
            MyDbObjects.Add(Me.NewLine(U3, U4, Me.m_TrapezeColor))
            MyDbObjects.Add(Me.NewLine(U4, U5, Me.m_TrapezeColor))
            MyDbObjects.Add(Me.NewLine(U5, U2, Me.m_TrapezeColor))

            Dim NewMt As Matrix3d = Matrix3d.Displacement(Me.m_PipeCenterPoint.GetAsVector()) * m_RotMat
            For Each MyEntity As Entity In MyDbObjects
                MyEntity.TransformBy(NewMt)
                draw.Geometry.Draw(MyEntity)
                MyEntity.Dispose()
            Next
            MyDbObjects.Dispose()

            Return True
        Catch ex As System.Exception
            Call LogAndPrint(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Exposes the support height the constructor chose for the configuration.
    ''' </summary>
    Public ReadOnly Property SupportEdim As Double
        Get
            Return m_SupportEdim
        End Get
    End Property

End Class
