' Lets the user drag out the height of a support's top connection point above a known pipe center,
' with X or Y as build-direction keywords. The constructor scales the height limits from
' millimetres to drawing units and builds the prompt. StartJig hooks a point monitor that shows
' the current height as a tooltip, then calls Drag until a point or a cancel comes back. Each
' Sampler call maps the cursor into a frame with its origin at the pipe center, X along the
' support orientation and Z up, and keeps the point only when its Z lies within the limits. After
' StartJig returns True, TopCenterPoint and ConPtDir hold the result.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


#Region "Classes for AutoCAD Jig functionality"

''' <summary>
''' Dragged Object wird mit diesem Event ständig neu gezeichnet
''' </summary>
''' <remarks></remarks>
Public Class LiJig_ConPointTopCenter

    Inherits LiJig_Template
    ''' <summary>
    ''' Built once in the constructor and passed to every AcquirePoint call; the X and Y keywords
    ''' set the build direction.
    ''' </summary>
    Protected Friend jigOpt As JigPromptPointOptions          ' Prompt for the jig
    Private m_PipeDiameter As Double        ' Der Rohrdurchmesser aus dem Node Typ Key=3
    Private m_TopCenterPoint As Point3d     ' Anlage Punkt in WCS
    ''' <summary>
    ''' Both limits are heights in the pipe-local frame, already multiplied by
    ''' m_scaleFactor_MM2AcadUnits, so they compare directly with the local Z of the cursor.
    ''' </summary>
    Private m_Min_Z As Double               ' Absolute Höhe zum Pipe diameter für untere Grenze
    Private m_Max_Z As Double               ' Absolute Höhe zur Decke
    ''' <summary>
    ''' Counts Sampler calls and is only written to the log.
    ''' </summary>
    Private SamplerCallCounter As Int32 = 0 ' 0-basierter Counter, 1. Zeigerposition ungleich  0
    ''' <summary>
    ''' Last cursor point taken by Sampler; the next call compares against it to skip redraws for
    ''' moves under 0.001 units.
    ''' </summary>
    Private lastpt As Point3d = Point3d.Origin

    Public Sub New(ByVal ConfigNo As Int32,
                       ByVal PipeKind As String,
                       ByVal ActiveDoc As Document,
                       ByVal ActiveEditor As Editor,
                       ByVal ActiveDb As Database,
                       ByVal ActiveTrans As Transaction,
                       ByVal PipeCenterPt As Point3d,
                       ByVal SupportOrientation As Vector3d,
                       ByVal _PipeDiameter As Double,
                       RotMat As Matrix3d, Min_Z As Double, Max_Z As Double)


        MyBase.New(ConfigNo, PipeKind, ActiveDoc, ActiveEditor, ActiveDb, ActiveTrans)

        ' Example: with a factor of 0.001, Min_Z 150 and Max_Z 3000 become 0.15 and 3.0.
        m_Min_Z = Min_Z * m_scaleFactor_MM2AcadUnits
        m_Max_Z = Max_Z * m_scaleFactor_MM2AcadUnits

        m_JigMessage = My.Resources.SelectTheBuildingConnectionPointOrientatio
        jigOpt = New JigPromptPointOptions(vbCrLf & m_JigMessage)
        jigOpt.UserInputControls = UserInputControls.Accept3dCoordinates
        jigOpt.Keywords.Add("X")
        jigOpt.Keywords.Add("Y")

        m_PipeDiameter = _PipeDiameter
        m_PipeKind = PipeKind
        m_RotMat = RotMat
        m_BuildDir = Vector3d.XAxis
        m_SupportOri = SupportOrientation
        m_PipeCenterPoint = PipeCenterPt
    End Sub

    Function StartJig()

        Dim h As New PointMonitorEventHandler(AddressOf MyPointMonitorEventHandler)
        AddHandler m_ed.PointMonitor, h

        Try
            ' Get start point
            '------------------------------------------------------------
            Dim res As PromptPointResult
            Dim IsOk As Boolean = False
            ' For a keyword, Drag returns with Keyword status after Sampler has already stored the
            ' new build direction, so the loop simply drags again; any other status that isn't OK
            ' ends the loop with False.
            Do
                res = m_ed.Drag(Me)
                If res.Status = PromptStatus.OK Then
                    m_EnteredPoint = res.Value
                    IsOk = True
                End If
            Loop While res.Status = PromptStatus.Keyword
            StartJig = IsOk
        Catch ex As System.Exception
            LogAndPrint(ex)
            StartJig = False
        Finally
            ' Removing the handler in Finally keeps the height tooltip out of later prompts,
            ' whether the drag ended normally or with an exception.
            RemoveHandler m_ed.PointMonitor, h
        End Try
    End Function


    ''' <summary>
    ''' Each sample converts the cursor to the pipe-local frame; a height within Min_Z and Max_Z
    ''' gives the top center point straight above the pipe center.
    ''' </summary>
    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus

        Dim PPRES As PromptPointResult
        Dim prevPt As Point3d = Point3d.Origin
        Try
            SamplerCallCounter += 1
            ' get new position
            LogAndPrint("LiJig_ConPointTopCenter.Sampler: call counter = " + SamplerCallCounter.ToString + vbCrLf)
            prevPt = lastpt
            PPRES = prompts.AcquirePoint(jigOpt)
            If PPRES.Status = PromptStatus.Keyword Then
                If PPRES.StringResult = "X" Then
                    m_BuildDir = Vector3d.XAxis
                ElseIf PPRES.StringResult = "Y" Then
                    m_BuildDir = Vector3d.YAxis
                End If
                ' No new point is taken for a keyword, so m_TopCenterPoint keeps its last value.
                Return SamplerStatus.OK
            ElseIf PPRES.Status = PromptStatus.OK Then
                lastpt = PPRES.Value
                ' does position differ from previous?
                If (lastpt - prevPt).Length < 0.001 Then
                    Return SamplerStatus.NoChange
                End If
                ' Y completes a right-handed frame with the support orientation as X and world Z
                ' as Z.
                Dim Y_Dir As Vector3d = Vector3d.ZAxis.CrossProduct(m_SupportOri)
                ' AlignCoordinateSystem from the pipe frame to the world axes turns a world point
                ' into local coordinates; with a horizontal support orientation, local Z is the
                ' height above the pipe center. Example: pipe center at Z 1000 and cursor at Z
                ' 1600 give PtLocal.Z 600.
                Dim PtLocal As Point3d = lastpt.TransformBy(Matrix3d.AlignCoordinateSystem(m_PipeCenterPoint, m_SupportOri, Y_Dir, Vector3d.ZAxis, Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis))
                ' Outside the range the preview stays where it was instead of following the
                ' cursor. Example: with limits 150 and 3000, a local Z of 100 is ignored.
                If (PtLocal.Z < m_Min_Z) Or (m_Max_Z < PtLocal.Z) Then
                    Return SamplerStatus.NoChange
                End If
                m_SupportEdim = PtLocal.Z
                ' The inverse mapping puts local (0, 0, Z) back into world space, so the top
                ' center lies straight above the pipe center whatever the cursor's horizontal
                ' position was.
                m_TopCenterPoint = New Point3d(0, 0, PtLocal.Z).TransformBy(Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis, m_PipeCenterPoint, m_SupportOri, Y_Dir, Vector3d.ZAxis))
                Return SamplerStatus.OK
            End If
        Catch Ex As System.Exception
            LogAndPrint(Ex)
        End Try
        ' Reached on an exception or on any status other than OK or Keyword, which ends the drag.
        Return SamplerStatus.Cancel
    End Function

    '************************************************************************************************************

    Public ReadOnly Property ConPtDir() As Vector3d
        Get
            ' Vector3d.XAxis unless Y was the last direction keyword chosen.
            Return m_BuildDir
        End Get
    End Property

    Public ReadOnly Property TopCenterPoint() As Point3d
        Get
            Return m_TopCenterPoint
        End Get
    End Property
    Protected Sub MyPointMonitorEventHandler(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        If Not e.Context.PointComputed Then
            Return
        End If

        ' Aktuelle Anzeige für die Höhe des Anschlusspunktes "auftunen" und anzeigen
        ' Die Information wird als Tooltip angezeigt
        '------------------------------------------------------------
        Dim monitoredPt As Point3d = e.Context.ComputedPoint
        Try
            ' den Punkt in zum Rohrpunkt bezogener Lage anzeigen
            '------------------------------------------------------------
            Dim dh As Double
            Dim rmat As Matrix3d
            Dim pt As Point3d
            Dim Y_Dir As Vector3d
            Y_Dir = Vector3d.ZAxis.CrossProduct(m_SupportOri)
            ' Same world-to-pipe-frame mapping as in Sampler, so the tooltip shows the height
            ' Sampler would use, though the tooltip also appears outside Min_Z and Max_Z.
            rmat = Matrix3d.AlignCoordinateSystem(m_PipeCenterPoint, m_SupportOri, Y_Dir, Vector3d.ZAxis, Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis)
            pt = monitoredPt.TransformBy(rmat)
            dh = pt.Z
            Dim format As String = "F0"
            ' With a factor of 1 the height is rounded to a whole number, e.g. 523.6 shows as 524;
            ' otherwise three decimals, e.g. 0.5236 shows as 0.524.
            If m_scaleFactor_MM2AcadUnits = 1 Then
                dh = Math.Round(dh)
            Else
                format = "F3"
            End If
            e.AppendToolTipText(String.Format("Support information: Height = {0}", dh.ToString(format)))
        Catch ex As System.Exception
            LogAndPrint(ex)
        End Try

    End Sub
    '************************************************************************************************************

End Class
#End Region
