' Runs an interactive point jig that lets the user pick the edge point of a trapeze pipe support
' around a known pipe center. StartJig drags the jig with a cursor tooltip attached. While
' dragging, both the point monitor and Sampler express the cursor in a pipe-local frame: its
' origin is the pipe center, its X axis is the support orientation, its Y axis is world Z crossed
' with that orientation, and its Z axis is world Z. Sampler accepts only points whose lateral and
' vertical offsets lie inside the configured limits, and from them stores the width, the vertical
' offset and the edge point, which the read-only properties expose after the jig ends.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface

Public Class LiJig_TrapezeEdgePoint_Conf5
    Inherits LiJig_Template
    ''' <summary>
    ''' Built once in the constructor and reused by every Sampler call, so message and input
    ''' controls stay the same for the whole drag.
    ''' </summary>
    Protected Friend jigOpt As JigPromptPointOptions
    Private m_PipeDiameter As Double 'pipediameter for trapeze supports
    Private m_TrapezeEdgePoint As Point3d 'trapeze point for trapeze supportes
    ''' <summary>
    ''' The Y limits bound the absolute lateral distance from the pipe center, and the Z limits
    ''' bound the signed height above it, all in drawing units.
    ''' </summary>
    Private m_Min_YOffset As Double
    Private m_Max_YOffset As Double
    Private m_Min_ZOffset As Double
    Private m_Max_ZOffset As Double

    Sub New(ConfigNo As Integer,
            PipeKind As String,
            ActiveDoc As Document,
            ActiveEditor As Editor,
            ActiveDb As Database,
            ActiveTrans As Transaction,
            PipeCenterPt As Point3d,
            SupportOrientation As Vector3d,
            _PipeDiameter As Double,
            RotMat As Matrix3d,
            Min_YOffset As Double,
            Max_YOffset As Double,
            Min_ZOffset As Double,
            Max_ZOffset As Double)
        MyBase.New(ConfigNo, PipeKind, ActiveDoc, ActiveEditor, ActiveDb, ActiveTrans)
        ' Limits arrive in millimetres and are scaled to drawing units, e.g. 600 with a scale
        ' factor of 0.001 becomes 0.6.
        m_Min_YOffset = Min_YOffset * m_scaleFactor_MM2AcadUnits
        m_Max_YOffset = Max_YOffset * m_scaleFactor_MM2AcadUnits
        m_Min_ZOffset = Min_ZOffset * m_scaleFactor_MM2AcadUnits
        m_Max_ZOffset = Max_ZOffset * m_scaleFactor_MM2AcadUnits

        ' Configuration 4 shows a building connection prompt instead of the trapeze point prompt.
        If ConfigNo = 4 Then
            m_JigMessage = My.Resources.Resources.SelectFirstBuildingConnectionPointOrientat
        Else
            m_JigMessage = My.Resources.Resources.SelectTrapezePoint
        End If

        jigOpt = New JigPromptPointOptions()
        jigOpt.Message = vbCrLf & m_JigMessage
        jigOpt.UserInputControls = UserInputControls.Accept3dCoordinates
        m_PipeDiameter = _PipeDiameter
        m_PipeKind = PipeKind
        m_RotMat = RotMat
        ' Build direction starts as X and changes only when Sampler receives an "X" or "Y"
        ' keyword.
        m_BuildDir = Vector3d.XAxis
        m_SupportOri = SupportOrientation
        m_PipeCenterPoint = PipeCenterPt
    End Sub
    ''' <summary>
    ''' Attaches the tooltip handler for the duration of the drag and returns True only if a drag
    ''' ended with OK, leaving the picked point in m_EnteredPoint.
    ''' </summary>
    Public Function StartJig()
        Dim monitor As PointMonitorEventHandler = AddressOf MyPointMonitorEventHandler
        AddHandler m_ed.PointMonitor, monitor

        Try
            Dim _AcceptedPoint As Boolean = False
            Dim jigRes As PromptPointResult
            ' A keyword result restarts the drag, so a direction switch does not end the jig.
            Do
                jigRes = m_ed.Drag(Me)
                If jigRes.Status = PromptStatus.OK Then
                    m_EnteredPoint = jigRes.Value
                    _AcceptedPoint = True
                End If
            Loop While jigRes.Status = PromptStatus.Keyword
            Return _AcceptedPoint
        Catch ex As Exception
            GlobalFunctions.LogAndPrint(ex)
            Return False
        Finally
            'remove the handler when we are done
            RemoveHandler m_ed.PointMonitor, monitor
        End Try
    End Function
    Public ReadOnly Property ConPtDir() As Vector3d
        Get
            Return m_BuildDir
        End Get
    End Property
    Public ReadOnly Property Width() As Double
        Get
            Return m_width
        End Get
    End Property
    Public ReadOnly Property TrapezeEdgePoint() As Point3d
        Get
            Return m_TrapezeEdgePoint
        End Get
    End Property

    ''' <summary>
    ''' Shared between Sampler calls to detect cursor movement; because it starts at the origin, a
    ''' first sample within 0.001 of the origin counts as unchanged.
    ''' </summary>
    Private lastpt As Point3d = Point3d.Origin

    Protected Sub MyPointMonitorEventHandler(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        'make sure a point has actually been selected
        If Not e.Context.PointComputed Then
            Return
        End If
        'the monitored point is only shown; Sampler keeps the last sampled point in lastpt
        Dim monitoredPt As Point3d = e.Context.ComputedPoint
        Try
            '   GET SUPPORTS ORIENTATION VECTOR BY CROSS PRODUCT 
            Dim Y_Dir As Vector3d = Vector3d.ZAxis.CrossProduct(m_SupportOri)
            Dim _mtxA As Matrix3d = Matrix3d.AlignCoordinateSystem(m_PipeCenterPoint, m_SupportOri, Y_Dir, Vector3d.ZAxis,
                                                                   Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis)
            ' Maps the world point into the pipe-local frame, so local Y is the lateral distance
            ' and local Z the height relative to the pipe center.
            Dim tmpPt1 As Point3d = monitoredPt.TransformBy(_mtxA)
            Dim _TrapezeOff As Double = tmpPt1.Z
            ' Width is symmetric about the pipe, e.g. local Y = -150.4 and Z = 320.6 in a
            ' millimetre drawing show Width = 301 and Offset = 321.
            Dim _Width As Double = Math.Abs(tmpPt1.Y) * 2
            Dim DecimalMask As String = "F0"
            ' A scale factor of 1 means millimetre units, so values are rounded to whole numbers;
            ' other units show three decimals.
            If m_scaleFactor_MM2AcadUnits = 1 Then
                _TrapezeOff = Math.Round(_TrapezeOff)
                _Width = Math.Round(_Width)
            Else
                DecimalMask = "F3"
            End If
            e.AppendToolTipText(String.Format("Support information: Trapeze Offset = {0} / Width = {1}", _TrapezeOff.ToString(DecimalMask), _Width.ToString(DecimalMask)))
        Catch ex As Exception
            LogAndPrint(ex)
        End Try
    End Sub
    Private SamplerCallCounter As Integer = 0

    ''' <summary>
    ''' Each call reads one cursor position, rejects repeats and out-of-range points, and updates
    ''' width, vertical offset, support height and edge point for accepted points.
    ''' </summary>
    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Try
            SamplerCallCounter += 1
            ' Logs every call, so the log grows with each cursor movement.
            LogAndPrint("LiJig_ConPoint.Sampler: call counter = " & SamplerCallCounter.ToString() & vbCrLf)
            'save last position
            Dim _prevPos As Point3d = lastpt
            '     select a point with point jigging
            Dim DirPrPtr As PromptPointResult = prompts.AcquirePoint(jigOpt)
            '     check keywords
            If DirPrPtr.Status = PromptStatus.Keyword Then
                '          change build direction
                If DirPrPtr.StringResult = "X" Then
                    m_BuildDir = Vector3d.XAxis
                ElseIf DirPrPtr.StringResult = "Y" Then
                    m_BuildDir = Vector3d.YAxis
                End If
                '         go back to sampler with new build dir
                Return SamplerStatus.OK
            Else
                '         ok, status isn't keyword: check for regular pt selection or escape
                If DirPrPtr.Status = PromptStatus.OK Then
                    ' Kept before the movement test, so the next call compares against this
                    ' sample.
                    lastpt = DirPrPtr.Value
                    '         check whether selected point is not equal to the last sampled point
                    If (lastpt - _prevPos).Length < 0.001 Then
                        '             if its same pt, return no changed
                        Return SamplerStatus.NoChange
                    Else
                        '             check whether there is a cross support
                        Dim tmpPt1 As Point3d
                        Try
                            Dim _mtxA As Matrix3d = Matrix3d.AlignCoordinateSystem(m_PipeCenterPoint, m_SupportOri, Vector3d.ZAxis.CrossProduct(m_SupportOri), Vector3d.ZAxis,
                                                                                   Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis)
                            ' The following range check returns NoChange for points outside the
                            ' limits, which keeps the last valid values. For example, with lateral
                            ' limits 100 to 600 in a millimetre drawing, Y = -250 is accepted with
                            ' width 500, while Y = 650 is rejected.
                            tmpPt1 = lastpt.TransformBy(_mtxA)
                            ' Logs the lateral offset converted back to millimetres.
                            LogAndPrint("tmpPt1.Y = " & Math.Round(tmpPt1.Y / m_scaleFactor_MM2AcadUnits).ToString())
                            _mtxA = Nothing
                        Catch ex As Exception
                            LogAndPrint(ex)
                            ' A failed transform ends the drag.
                            Return SamplerStatus.Cancel
                        End Try
                        '             change edge point
                        '             set point has been selected
                        Dim _PointSelected As Boolean = True
                        '              check Y value for offset
                        Dim _YOffset As Double = Math.Abs(tmpPt1.Y)
                        '              check offsets
                        If m_Min_YOffset > _YOffset Or _YOffset > m_Max_YOffset Or m_Min_ZOffset > tmpPt1.Z Or tmpPt1.Z > m_Max_ZOffset Then
                            '              offset point isn't allowed, return sampler no changed
                            Return SamplerStatus.NoChange
                        End If
                        '              check y offset for width
                        If m_Min_YOffset <= _YOffset And _YOffset <= m_Max_YOffset Then m_width = _YOffset * 2
                        '              check z offset for top edim
                        If m_Min_ZOffset <= tmpPt1.Z And tmpPt1.Z <= m_Max_ZOffset Then
                            m_Trapeze2zOffset = tmpPt1.Z
                            ' Support height lies 500 mm above the vertical offset, e.g. a local Z
                            ' of 800 in a millimetre drawing gives 1300.
                            m_SupportEdim = m_Trapeze2zOffset + 500 * m_scaleFactor_MM2AcadUnits
                        End If

                        '              transform cs
                        tmpPt1 = New Point3d(0, tmpPt1.Y, tmpPt1.Z)
                        ' Inverse of the earlier mapping. Zeroing local X first projects the edge
                        ' point into the plane through the pipe center perpendicular to the
                        ' support orientation.
                        Dim _mtx As Matrix3d = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis,
                                                                              m_PipeCenterPoint, m_SupportOri, Vector3d.ZAxis.CrossProduct(m_SupportOri), Vector3d.ZAxis)
                        ' Stored only for accepted points, so TrapezeEdgePoint always reflects the
                        ' last in-range sample.
                        m_TrapezeEdgePoint = tmpPt1.TransformBy(_mtx)
                        '              ending jig is possible, return sampler OK
                        Return SamplerStatus.OK
                    End If
                ElseIf DirPrPtr.Status = PromptStatus.Cancel Then
                    '         escape pressed, return sampler cancel
                    Return SamplerStatus.Cancel
                End If
            End If
        Catch ex As Exception
            LogAndPrint(ex)
            ' Any unexpected error is logged and cancels the drag instead of propagating out of
            ' the jig.
            Return SamplerStatus.Cancel
        End Try
        '     default return
        Return SamplerStatus.NoChange
    End Function
End Class
