' Drags a building connection point below the pipe center and records it as BottomCenterPoint.
' Each sample moves the cursor into a frame at the pipe center, with X along the support
' orientation and Z along world Z. Only the local height is kept, and only within the min and max
' limits. Keywords X and Y set the build direction read back through ConPtDir. While StartJig
' runs, a point monitor shows the cursor's local height as a tooltip.
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Public Class LiJig_ConPointBottomCenter
    Inherits LiJig_Template
    'Members
    Protected Friend jigOpt As JigPromptPointOptions    'JigPrompt options
    ''' <summary>
    ''' Point straight below the pipe center at the last accepted height, in world coordinates.
    ''' </summary>
    Private m_BottomCenterPoint As Point3d 'bottom position after jig has finished
    Private m_PipeDiameter As Double
    Private m_min_z As Double
    Private m_max_z As Double
    Private SamplerCallCounter As Integer = 0

    ''' <summary>
    ''' Constructor: defines the input prompt
    ''' </summary>
    Sub New(ByVal ConfigNo As Integer, ByVal PipeKind As String, ByVal ActiveDoc As Document, ByVal ActiveEditor As Editor, ByVal ActiveDb As Database, ByVal ActiveTrans As Transaction, ByVal PipeCenterPt As Point3d, ByVal SupportOrientation As Vector3d, ByVal _PipeDiameter As Double, ByVal RotMat As Matrix3d, ByVal min_Z As Double, ByVal max_Z As Double)
        MyBase.New(ConfigNo, PipeKind, ActiveDoc, ActiveEditor, ActiveDb, ActiveTrans)

        ' Limits arrive in millimetres and are scaled to drawing units. GetInfo passes -20000 and
        ' -(r + 100), so with r = 150 mm a height between -20000 and -250 mm is accepted.
        m_max_z = max_Z * m_scaleFactor_MM2AcadUnits
        m_min_z = min_Z * m_scaleFactor_MM2AcadUnits
        m_JigMessage = My.Resources.Resources.SelectTheBuildingConnectionPointOrientatio

        jigOpt = New JigPromptPointOptions()
        'Starting operation.
        jigOpt.Message = vbCrLf & m_JigMessage
        ' X and Y are read in Sampler as the build direction.
        jigOpt.UserInputControls = (UserInputControls.Accept3dCoordinates)
        jigOpt.Keywords.Add("X")
        jigOpt.Keywords.Add("Y")
        m_PipeDiameter = _PipeDiameter
        m_PipeKind = PipeKind
        m_RotMat = RotMat
        m_BuildDir = Vector3d.XAxis
        m_SupportOri = SupportOrientation
        m_PipeCenterPoint = PipeCenterPt
    End Sub

    ''' <summary>
    ''' The monitor handler is added for the length of the drag and removed in the Finally, even
    ''' after an exception. A keyword ends Drag with status Keyword, so the loop drags again. Only a
    ''' final OK returns True.
    ''' </summary>
    Public Function StartJig()
        Dim PointMonEventHandlerDelegate As PointMonitorEventHandler = AddressOf MyPointMonitorEventHandler
        AddHandler m_ed.PointMonitor, PointMonEventHandlerDelegate
        Try
            Dim jigResPt As PromptPointResult
            Dim JigOk As Boolean = False
            Do
                jigResPt = m_ed.Drag(Me)
                If jigResPt.Status = PromptStatus.OK Then
                    JigOk = True
                End If
            Loop While jigResPt.Status = PromptStatus.Keyword
            Return JigOk
        Catch ex As System.Exception
            GlobalFunctions.LogAndPrint(ex)
            Return False
        Finally
            RemoveHandler m_ed.PointMonitor, PointMonEventHandlerDelegate
        End Try

    End Function
    Public ReadOnly Property ConPtDir() As Vector3d
        Get
            Return m_BuildDir
        End Get
    End Property

    ''' <summary>
    ''' Property to save and get bottom center point
    ''' </summary>
    Public ReadOnly Property BottomCenterPoint() As Point3d
        Get
            Return m_BottomCenterPoint
        End Get
    End Property

    ''' <summary>
    ''' Shared between samples to detect an unmoved cursor; it starts at the origin.
    ''' </summary>
    Dim lastpt As Autodesk.AutoCAD.Geometry.Point3d = Nothing

    ''' <summary>
    ''' Each sample converts the cursor to the pipe-local frame; a height within min_Z and max_Z
    ''' gives the bottom center point straight below the pipe center.
    ''' </summary>
    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
        Dim PPRES As PromptPointResult
        Dim prevPt As Point3d = Point3d.Origin
        Try
            SamplerCallCounter += 1
            GlobalFunctions.LogAndPrint("LiJig_ConPointBottomCenter.Sampler: call counter = " + SamplerCallCounter.ToString + vbCrLf)
            prevPt = lastpt
            PPRES = prompts.AcquirePoint(jigOpt)
            If PPRES.Status = PromptStatus.Keyword Then
                If PPRES.StringResult = "X" Then
                    m_BuildDir = Vector3d.XAxis
                ElseIf PPRES.StringResult = "Y" Then
                    m_BuildDir = Vector3d.YAxis
                End If
                Return SamplerStatus.OK
            ElseIf PPRES.Status = PromptStatus.OK Then
                lastpt = PPRES.Value
                ' Moves under 0.001 units return NoChange, so the jig does not redraw for the same
                ' point.
                If (lastpt - prevPt).Length < 0.001 Then
                    Return SamplerStatus.NoChange
                End If
                Dim NewYv As Vector3d = Vector3d.ZAxis.CrossProduct(m_SupportOri)
                ' The local Y is world Z crossed with the orientation. Example: pipe center
                ' (1000,0,500), orientation X, cursor (1200,50,100). The local point is
                ' (200,50,-400), so SupportEdim is 400 and the bottom point is (1000,0,100).
                Dim PtLocal As Point3d = lastpt.TransformBy(Matrix3d.AlignCoordinateSystem(m_PipeCenterPoint, m_SupportOri, NewYv, Vector3d.ZAxis, Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis))
                ' Heights outside the limits keep the previous bottom point.
                If (PtLocal.Z < m_min_z) Or (m_max_z < PtLocal.Z) Then
                    Return SamplerStatus.NoChange
                End If
                ' the template draws the support down to -SupportEdim
                m_SupportEdim = -PtLocal.Z
                m_BottomCenterPoint = New Point3d(0, 0, PtLocal.Z).TransformBy(Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis, m_PipeCenterPoint, m_SupportOri, NewYv, Vector3d.ZAxis))
                Return SamplerStatus.OK
            End If
        Catch ex As System.Exception
            GlobalFunctions.LogAndPrint(ex)
        End Try
        ' A cancel, a status other than OK or Keyword, or an exception ends the drag.
        Return SamplerStatus.Cancel
    End Function

    ''' <summary>
    ''' Uses the same pipe-local frame as Sampler, so the tooltip height matches the height the
    ''' sample would take. It is shown even outside the limits.
    ''' </summary>
    Protected Sub MyPointMonitorEventHandler(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        If Not e.Context.PointComputed Then Exit Sub
        Dim monitoredPt As Point3d = e.Context.ComputedPoint
        Try
            Dim RotMat4Pnt As Matrix3d
            Dim NewYv As Vector3d
            '(Y-axis: Z-axis x Ori)
            NewYv = Vector3d.ZAxis.CrossProduct(m_SupportOri)
            RotMat4Pnt = Matrix3d.AlignCoordinateSystem(m_PipeCenterPoint, m_SupportOri, NewYv, Vector3d.ZAxis _
                                                        , Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis)
            Dim recordPoint As Point3d = monitoredPt.TransformBy(RotMat4Pnt)
            Dim AnzeigeHöhe As Double = recordPoint.Z

            Dim formatstring As String = "F0"
            ' A scale factor of 1 means millimetre units, shown as a whole number; other units
            ' show three decimals.
            If m_scaleFactor_MM2AcadUnits = 1 Then
                AnzeigeHöhe = Round(AnzeigeHöhe)
            Else
                formatstring = "F3"
            End If

            e.AppendToolTipText(String.Format("Support information: Height = {0}", AnzeigeHöhe.ToString(formatstring)))
        Catch ex As System.Exception
            GlobalFunctions.LogAndPrint(ex)
        End Try
    End Sub
End Class

''' <summary>
''' Pipe and support picked in GetInfo, which clears both at its start.
''' </summary>
Module GlobObjects
    Public SelectedPipeOid As ObjectId = Nothing
    Public SelectedSupportOid As ObjectId = Nothing
End Module
