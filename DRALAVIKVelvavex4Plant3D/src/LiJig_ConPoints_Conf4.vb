#Region "Imports"

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

#End Region

''' <summary>
''' This jig is for the top center point in configuration 5. Its Z limits are converted from
''' millimetres to drawing units in the constructor.
''' </summary>
Public Class LiJig_ConPointTopCenter_Conf5
    Inherits LiJig_Template


#Region "Properties"
    Protected Friend jigOpt As JigPromptPointOptions

    Private m_PipeDiameter As Double
    Private m_TopCenterPoint As Point3d

    Private m_Min_Z As Double
    Private m_Max_Z As Double

    ' Variables to control Sampler() call.

    Private SamplerCallCounter As Integer = 0
    Private lastpt As Point3d = Point3d.Origin
#End Region

    ''' <summary>
    ''' Constructor sub
    ''' </summary>
    ''' <param name="ConfigNo">the selected configuration</param>
    ''' <param name="PipeKind">the selected pipe kind</param>
    ''' <param name="ActiveDoc">the active document</param>
    ''' <param name="ActiveEditor">the active editor</param>
    ''' <param name="ActiveDb">the active database</param>
    ''' <param name="ActiveTrans">the active transaction</param>
    ''' <param name="PipeCenterPt">the center point of the pipe, projected on the support orientation vaktor</param>
    ''' <param name="SupportOrientation">the traveling direction of the tube towards the support</param>
    ''' <param name="_PipeDiameter">the pipe diameter to check the correct width</param>
    ''' <param name="Width">the support width </param>
    ''' <param name="Min_Z">the min Z coordinate of the top point. This is given from the project specific DLL</param>
    ''' <param name="Max_Z">the max Z coordinate of the top point. This is given from the project specific DLL</param>
    Public Sub New(ByVal ConfigNo As Integer,
                   ByVal PipeKind As String,
                   ByVal ActiveDoc As Document,
                   ByVal ActiveEditor As Editor,
                   ByVal ActiveDb As Database,
                   ByVal ActiveTrans As Transaction,
                   ByVal PipeCenterPt As Point3d,
                   ByVal SupportOrientation As Vector3d,
                   ByVal _PipeDiameter As Double,
                   ByVal RotMat As Matrix3d,
                   ByVal TrapezeZoffset As Double,
                   ByVal Width As Double,
                   ByVal Min_Z As Double,
                   ByVal Max_Z As Double)

        MyBase.New(ConfigNo, PipeKind, ActiveDoc, ActiveEditor, ActiveDb, ActiveTrans)
        ' set member variables --------------------------------------------------------------------------------
        m_Min_Z = Min_Z * m_scaleFactor_MM2AcadUnits
        m_Max_Z = Max_Z * m_scaleFactor_MM2AcadUnits

        m_JigMessage = My.Resources.SelectTheBuildingConnectionPointOrientatio
        ' prepare prompt options structures with prompt message and key words
        jigOpt = New Autodesk.AutoCAD.EditorInput.JigPromptPointOptions(vbCrLf & m_JigMessage)
        ' With 3D coordinates accepted, the picked Z is used as entered rather than projected,
        ' and the height depends on it.
        jigOpt.UserInputControls = UserInputControls.Accept3dCoordinates
        jigOpt.Keywords.Add("X")
        jigOpt.Keywords.Add("Y")

        m_PipeDiameter = _PipeDiameter
        m_PipeKind = PipeKind
        m_RotMat = RotMat
        ' The build direction starts along X and changes only through the X and Y keywords
        ' handled in Sampler.
        m_BuildDir = Vector3d.XAxis
        m_SupportOri = SupportOrientation
        m_PipeCenterPoint = PipeCenterPt
        m_Trapeze2zOffset = TrapezeZoffset
    End Sub

    ''' <summary>
    ''' Sub to start the jig
    ''' </summary>
    ''' <returns>True in case of success</returns>
    Public Function StartJig()
        Try
            Dim bRetOK As Boolean = False
            ' get point
            Dim PPRES As PromptPointResult
            ' A keyword ends Drag, so Drag is started again. Any status other than OK or
            ' Keyword, such as a cancel, leaves the loop and returns False.
            Do
                PPRES = m_ed.Drag(Me)
                If PPRES.Status = PromptStatus.OK Then
                    ' This is the raw picked point. The computed connection point is kept
                    ' separately.
                    m_EnteredPoint = PPRES.Value
                    bRetOK = True
                    Exit Do
                End If
            Loop While PPRES.Status = PromptStatus.Keyword
            Return bRetOK
        Catch Ex As System.Exception
            LogAndPrint(Ex)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Each sample converts the picked point to the pipe-local frame; a height within Min_Z and
    ''' Max_Z gives the top center point straight above the pipe center.
    ''' </summary>
    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus

        Dim PPRES As PromptPointResult
        Dim prevPt As Point3d = Point3d.Origin
        Try
            SamplerCallCounter += 1
            ' get new position
            LogAndPrint("LiJig_ConPointTopCenter_Conf5.Sampler: call counter = " + SamplerCallCounter.ToString + vbCrLf)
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
                ' this jig has no point monitor, the picked point is taken directly
                lastpt = PPRES.Value
                If (lastpt - prevPt).Length < 0.001 Then
                    Return SamplerStatus.NoChange
                End If
                Dim Y_Direction As Vector3d = Vector3d.ZAxis.CrossProduct(m_SupportOri)
                Dim PtLocal1 As Point3d = lastpt.TransformBy(Matrix3d.AlignCoordinateSystem(m_PipeCenterPoint, m_SupportOri, Y_Direction, Vector3d.ZAxis,
                                                                                             Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis))
                If (PtLocal1.Z < m_Min_Z) Or (m_Max_Z < PtLocal1.Z) Then
                    Return SamplerStatus.NoChange
                End If
                m_SupportEdim = PtLocal1.Z
                m_TopCenterPoint = New Point3d(0, 0, PtLocal1.Z).TransformBy(Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis,
                                                                                                            m_PipeCenterPoint, m_SupportOri, Y_Direction, Vector3d.ZAxis))
                Return SamplerStatus.OK
            End If
        Catch Ex As System.Exception
            LogAndPrint(Ex)
        End Try
        Return SamplerStatus.Cancel
    End Function

    Public ReadOnly Property ConPtDir() As Vector3d
        Get
            Return m_BuildDir
        End Get
    End Property

    ''' <summary>
    ''' Property to get the top center point
    ''' </summary>
    ''' <value>top center point</value>
    ''' <returns>top center point</returns>
    Public ReadOnly Property TopCenterPoint() As Point3d
        Get
            Return m_TopCenterPoint
        End Get
    End Property

End Class


''' <summary>
''' This jig picks the first connection point. The cursor's sideways offset from the pipe center
''' sets the width, and its height above the center sets the height. Each is kept only while it
''' lies inside its configured range.
''' </summary>
Public Class LiJig_ConPoint1_Conf4
    Inherits LiJig_Template

#Region "Properties"
    Protected Friend jigOpt As JigPromptPointOptions

    Private m_PipeDiameter As Double
    Private m_ConPoint1 As Point3d

    Private m_Min_YOffset As Double
    Private m_Max_YOffset As Double

    Private m_Min_ZOffset As Double
    Private m_Max_ZOffset As Double

    ' Variables to control Sampler() call.

    Private SamplerCallCounter As Integer = 0
    Private lastpt As Point3d = Point3d.Origin
#End Region

    ''' <summary>
    ''' Constructor sub
    ''' </summary>
    ''' <param name="ConfigNo">the selected configuration</param>
    ''' <param name="PipeKind">the selected pipe kind</param>
    ''' <param name="ActiveDoc">the active document</param>
    ''' <param name="ActiveEditor">the active editor</param>
    ''' <param name="ActiveDb">the active database</param>
    ''' <param name="ActiveTrans">the active transaction</param>
    ''' <param name="PipeCenterPt">the center point of the pipe, projected on the support orientation vaktor</param>
    ''' <param name="SupportOrientation">the traveling direction of the tube towards the support</param>
    ''' <param name="_PipeDiameter">the pipe diameter to check the correct width</param>
    ''' <param name="Min_YOffset">the min Y coordinate of the pipe center to the width offset point. This is given from the project specific DLL</param>
    ''' <param name="Max_YOffset">the max Y coordinate of the pipe center to the width offset point. This is given from the project specific DLL</param>
    ''' <param name="Min_ZOffset">the min Z coordinate of the first connection point. This is given from the project specific DLL</param>
    ''' <param name="Max_ZOffset">the max Z coordinate of the first connection point. This is given from the project specific DLL</param>
    Public Sub New(ByVal ConfigNo As Integer,
                   ByVal PipeKind As String,
                   ByVal ActiveDoc As Document,
                   ByVal ActiveEditor As Editor,
                   ByVal ActiveDb As Database,
                   ByVal ActiveTrans As Transaction,
                   ByVal PipeCenterPt As Point3d,
                   ByVal SupportOrientation As Vector3d,
                   ByVal _PipeDiameter As Double,
                   ByVal RotMat As Matrix3d,
                   ByVal Min_YOffset As Double,
                   ByVal Max_YOffset As Double,
                   ByVal Min_ZOffset As Double,
                   ByVal Max_ZOffset As Double)

        MyBase.New(ConfigNo, PipeKind, ActiveDoc, ActiveEditor, ActiveDb, ActiveTrans)
        ' set member variables --------------------------------------------------------------------------------
        m_Min_YOffset = Min_YOffset * m_scaleFactor_MM2AcadUnits
        m_Max_YOffset = Max_YOffset * m_scaleFactor_MM2AcadUnits
        m_Min_ZOffset = Min_ZOffset * m_scaleFactor_MM2AcadUnits
        m_Max_ZOffset = Max_ZOffset * m_scaleFactor_MM2AcadUnits

        ' Configuration 4 asks for a building connection point, and any other configuration
        ' asks for a trapeze point.
        If ConfigNo = 4 Then
            m_JigMessage = My.Resources.SelectFirstBuildingConnectionPointOrientat
        Else
            m_JigMessage = My.Resources.SelectTrapezePoint
        End If


        ' prepare prompt options structures with prompt message and key words
        jigOpt = New Autodesk.AutoCAD.EditorInput.JigPromptPointOptions(vbCrLf & m_JigMessage)
        jigOpt.Message = vbCrLf & m_JigMessage
        ' With 3D coordinates accepted, the picked Z is kept, and the height depends on it.
        jigOpt.UserInputControls = UserInputControls.Accept3dCoordinates
        ' The X and Y direction keywords are offered only in configuration 4. Other
        ' configurations use this jig for a trapeze point.
        If ConfigNo = 4 Then
            jigOpt.Keywords.Add("X")
            jigOpt.Keywords.Add("Y")
        End If


        m_PipeDiameter = _PipeDiameter
        m_PipeKind = PipeKind
        m_RotMat = RotMat
        m_BuildDir = Vector3d.XAxis
        m_SupportOri = SupportOrientation
        m_PipeCenterPoint = PipeCenterPt
    End Sub

    ''' <summary>
    ''' Sub to start the jig
    ''' </summary>
    ''' <returns>True in case of success</returns>
    Public Function StartJig()

        ' define the pointmonitor
        Dim _pmeh As PointMonitorEventHandler
        ' The monitor is attached before Drag and detached in Finally, so the tooltip handler
        ' never outlives this jig, even on cancel or exception.
        _pmeh = New PointMonitorEventHandler(AddressOf MyPointMonitorEventHandler)
        ' start the points mentioner
        AddHandler m_ed.PointMonitor, _pmeh

        Try
            Dim bRetOK As Boolean = False
            ' get point
            Dim PPRES As PromptPointResult
            ' A keyword ends Drag, so dragging restarts. Cancel or any other status returns
            ' False.
            Do
                PPRES = m_ed.Drag(Me)
                If PPRES.Status = PromptStatus.OK Then
                    ' This is the raw pick. ConPoint1 holds the projected point that Sampler
                    ' computed.
                    m_EnteredPoint = PPRES.Value
                    bRetOK = True
                    Exit Do
                End If
            Loop While PPRES.Status = PromptStatus.Keyword
            Return bRetOK
        Catch Ex As System.Exception
            LogAndPrint(Ex)
            Return False
        Finally
            ' tell the points mentioner to pack away again
            RemoveHandler m_ed.PointMonitor, _pmeh
        End Try
    End Function

    ''' <summary>
    ''' Property to get the connection point direction
    ''' </summary>
    ''' <value>connection point direction</value>
    ''' <returns>connection point direction</returns>
    Public ReadOnly Property ConPtDir() As Vector3d
        Get
            Return m_BuildDir
        End Get
    End Property

    ''' <summary>
    ''' Property to get the support width
    ''' </summary>
    ''' <value>support width</value>
    ''' <returns>support width</returns>
    Public ReadOnly Property Width() As Double
        Get
            Return m_width
        End Get
    End Property

    ''' <summary>
    ''' Property to get the first connection point
    ''' </summary>
    ''' <value>first connection point</value>
    ''' <returns>first connection point</returns>
    Public ReadOnly Property ConPoint1() As Point3d
        Get
            Return m_ConPoint1
        End Get
    End Property

    Protected Sub MyPointMonitorEventHandler(ByVal sender As Object, ByVal e As PointMonitorEventArgs)

        ' Without a computed point, ComputedPoint has no meaningful value, so nothing is
        ' shown.
        If e.Context.PointComputed = False Then
            Exit Sub
        End If

        ' Only shown here; Sampler keeps the last sampled point in lastpt.
        Dim monitoredPt As Point3d = e.Context.ComputedPoint
        Try
            ' The local frame has its origin at the pipe center, X along m_SupportOri, Y = Z x
            ' m_SupportOri sideways, and Z as world Z. The three axes are only orthogonal when
            ' m_SupportOri is horizontal. If m_SupportOri is parallel to world Z, the cross
            ' product is zero and the frame collapses.
            Dim Y_Direction As Vector3d = Vector3d.ZAxis.CrossProduct(m_SupportOri)
            ' build matrix of real coordinate system
            Dim _matUCS2OCS As Matrix3d = Matrix3d.AlignCoordinateSystem(m_PipeCenterPoint, m_SupportOri, Y_Direction, Vector3d.ZAxis,
                                                                         Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis)
            Dim monitoredPtLocal As Point3d = monitoredPt.TransformBy(_matUCS2OCS)

            ' Height is the cursor's Z offset above the pipe center, so points below the pipe
            ' show negative values.
            Dim EDIM As Double = monitoredPtLocal.Z
            ' The support is symmetric about the pipe center, so the cursor's sideways
            ' distance is half the width. A point 150 to either side shows a width of 300.
            Dim WDIM As Double = Math.Abs(monitoredPtLocal.Y) * 2

            Dim DecimalMask As String = "F0"

            ' If the scaling factor is 1 (drawing in mm) then round to the mm.
            ' Otherwise make sure that the string will show 3 decimals
            If m_scaleFactor_MM2AcadUnits = 1.0 Then
                EDIM = System.Math.Round(EDIM)
                WDIM = System.Math.Round(WDIM)
            Else
                DecimalMask = "F3"
            End If

            e.AppendToolTipText(String.Format("Support information: Height = {0} / Width = {1}", EDIM.ToString(DecimalMask), WDIM.ToString(DecimalMask)))

        Catch ex As System.Exception
            LogAndPrint(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each sample converts the cursor to the pipe-local frame, checks it against the offset
    ''' ranges, and stores the resulting point back in world coordinates.
    ''' </summary>
    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus

        Dim PPRES As PromptPointResult
        Dim prevPt As Point3d = Point3d.Origin
        Try
            SamplerCallCounter += 1
            ' get new position
            LogAndPrint("LiJig_ConPoint.Sampler: call counter = " + SamplerCallCounter.ToString + vbCrLf)
            prevPt = lastpt
            PPRES = prompts.AcquirePoint(jigOpt)
            If PPRES.Status = PromptStatus.Keyword Then
                ' if keyword, get new point within command, jig does not sample!
                If PPRES.StringResult = "X" Then
                    m_BuildDir = Vector3d.XAxis
                ElseIf PPRES.StringResult = "Y" Then
                    m_BuildDir = Vector3d.YAxis
                End If
                ' A keyword only switches the build direction. OK makes the jig redraw with
                ' the new direction while the point stays unchanged.
                Return SamplerStatus.OK
            ElseIf PPRES.Status = PromptStatus.OK Then
                lastpt = PPRES.Value
                ' does position differ from previous?
                If (lastpt - prevPt).Length < 0.001 Then
                    Return SamplerStatus.NoChange
                End If
                Dim _matUCS2OCS As Matrix3d
                Dim PtLocal1 As Point3d
                Try
                    Dim Y_Direction As Vector3d = Vector3d.ZAxis.CrossProduct(m_SupportOri)
                    ' build matrix of real coordinate system
                    _matUCS2OCS = Matrix3d.AlignCoordinateSystem(m_PipeCenterPoint, m_SupportOri, Y_Direction, Vector3d.ZAxis,
                                                                 Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis)
                    ' translate in local coordinates
                    PtLocal1 = lastpt.TransformBy(_matUCS2OCS)

                    LogAndPrint("--------------------------------------------------------------------------------------------------------------------------------------------------")
                    LogAndPrint(String.Format("lastpt  (x: {0} / Y: {1} / Z: {2} ) = ", System.Math.Round(lastpt.X / m_scaleFactor_MM2AcadUnits).ToString, System.Math.Round(lastpt.Y / m_scaleFactor_MM2AcadUnits).ToString, System.Math.Round(lastpt.Z / m_scaleFactor_MM2AcadUnits).ToString))
                    LogAndPrint(String.Format("ptLocal (x: {0} / Y: {1} / Z: {2} ) = ", System.Math.Round(PtLocal1.X / m_scaleFactor_MM2AcadUnits).ToString, System.Math.Round(PtLocal1.Y / m_scaleFactor_MM2AcadUnits).ToString, System.Math.Round(PtLocal1.Z / m_scaleFactor_MM2AcadUnits).ToString))
                    _matUCS2OCS = Nothing
                Catch ex As System.Exception
                    LogAndPrint(ex)
                    ' A failed transform cancels the drag. Drag then returns a status other
                    ' than OK or Keyword, so StartJig returns False.
                    Return SamplerStatus.Cancel
                End Try

                Dim absValue As Double = Math.Abs(PtLocal1.Y)
                ' A sample is rejected only when both the side offset and the height are out
                ' of range. If just one of them is out, the other still updates below, and the
                ' jig reports OK.
                If ((absValue < m_Min_YOffset) Or (m_Max_YOffset < absValue)) And ((PtLocal1.Z < m_Min_ZOffset) Or (m_Max_ZOffset < PtLocal1.Z)) Then
                    Return SamplerStatus.NoChange
                End If
                ' Width changes only while |local Y| is inside the range, and otherwise keeps
                ' the last accepted value. It keeps the sign of local Y, so a point on the
                ' negative side stores a negative width. For example, with a Y range of 100 to
                ' 400 and a Z range of 200 to 800, a point at Y = 500, Z = 300 leaves the
                ' width as it was and sets the height to 300.
                If (m_Min_YOffset <= absValue) And (absValue <= m_Max_YOffset) Then
                    m_width = PtLocal1.Y * 2.0
                End If
                If (m_Min_ZOffset <= PtLocal1.Z) And (PtLocal1.Z <= m_Max_ZOffset) Then
                    m_SupportEdim = PtLocal1.Z
                End If
                ' Dropping local X puts the point in the plane through the pipe center that is
                ' perpendicular to the support orientation; it is built from the width and
                ' height kept above, so an offset out of range does not reach it.
                PtLocal1 = New Point3d(0, m_width / 2, m_SupportEdim)

                '--------------------------
                'set m_ConPt as LOCAL value
                '--------------------------

                Dim Y_Direction1 As Vector3d = Vector3d.ZAxis.CrossProduct(m_SupportOri)
                ' build matrix of real coordinate system
                Dim _matLCS2UCS As Matrix3d = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis,
                                                                 m_PipeCenterPoint, m_SupportOri, Y_Direction1, Vector3d.ZAxis)
                ' translate in UCS
                m_ConPoint1 = PtLocal1.TransformBy(_matLCS2UCS)

                Return SamplerStatus.OK
            End If
        Catch Ex As System.Exception
            LogAndPrint(Ex)
            Return SamplerStatus.Cancel
        End Try
        Return SamplerStatus.OK
    End Function
End Class

''' <summary>
''' This jig picks the second connection point. Its height comes from the cursor and is
''' range-checked, while its side position mirrors the first connection point.
''' </summary>
Public Class LiJig_ConPoint2_Conf4
    Inherits LiJig_Template

#Region "Properties"
    Protected Friend jigOpt As JigPromptPointOptions

    Private m_PipeDiameter As Double
    Private m_ConPoint2 As Point3d

    Private m_Min_ZOffset As Double
    Private m_Max_ZOffset As Double

    Private m_ConPt1 As Point3d

    ' Variables to control Sampler() call.

    Private SamplerCallCounter As Integer = 0
    Private lastpt As Point3d = Point3d.Origin
#End Region

    ''' <summary>
    ''' Constructor sub
    ''' </summary>
    ''' <param name="ConfigNo">the selected configuration</param>
    ''' <param name="PipeKind">the selected pipe kind</param>
    ''' <param name="ActiveDoc">the active document</param>
    ''' <param name="ActiveEditor">the active editor</param>
    ''' <param name="ActiveDb">the active database</param>
    ''' <param name="ActiveTrans">the active transaction</param>
    ''' <param name="PipeCenterPt">the center point of the pipe, projected on the support orientation vaktor</param>
    ''' <param name="ConPt1">the first connection point, 'local' value</param>
    ''' <param name="SupportOrientation">the traveling direction of the tube towards the support</param>
    ''' <param name="_PipeDiameter">the pipe diameter to check the correct width</param>
    ''' <param name="Width">the support width </param>
    ''' <param name="Min_ZOffset">the min Z coordinate of the first connection point. This is given from the project specific DLL</param>
    ''' <param name="Max_ZOffset">the max Z coordinate of the first connection point. This is given from the project specific DLL</param>
    ''' <param name="SupportEdim1">the first dimention, in case of configuration 7</param>
    Public Sub New(ByVal ConfigNo As Integer,
                   ByVal PipeKind As String,
                   ByVal ActiveDoc As Document,
                   ByVal ActiveEditor As Editor,
                   ByVal ActiveDb As Database,
                   ByVal ActiveTrans As Transaction,
                   ByVal PipeCenterPt As Point3d,
                   ByVal ConPt1 As Point3d,
                   ByVal SupportOrientation As Vector3d,
                   ByVal _PipeDiameter As Double,
                   ByVal RotMat As Matrix3d,
                   ByVal Width As Double,
                   ByVal Min_ZOffset As Double,
                   ByVal Max_ZOffset As Double,
                   ByVal SupportEdim1 As Double)

        MyBase.New(ConfigNo, PipeKind, ActiveDoc, ActiveEditor, ActiveDb, ActiveTrans)
        ' set member variables --------------------------------------------------------------------------------
        m_SupportEdim = SupportEdim1 * m_scaleFactor_MM2AcadUnits
        m_Min_ZOffset = Min_ZOffset * m_scaleFactor_MM2AcadUnits
        m_Max_ZOffset = Max_ZOffset * m_scaleFactor_MM2AcadUnits
        m_width = Width * m_scaleFactor_MM2AcadUnits

        ' Configuration 4 asks for the second building connection point, and any other
        ' configuration asks for a trapeze point.
        If ConfigNo = 4 Then
            m_JigMessage = My.Resources.SelectSecondBuildingConnectionPoint
        Else
            m_JigMessage = My.Resources.SelectTrapezePoint
        End If

        ' prepare prompt options structures with prompt message and key words
        jigOpt = New Autodesk.AutoCAD.EditorInput.JigPromptPointOptions
        jigOpt.Message = vbCrLf & m_JigMessage
        jigOpt.UserInputControls = UserInputControls.Accept3dCoordinates
        ' The direction keywords are offered only in configuration 4.
        If ConfigNo = 4 Then
            jigOpt.Keywords.Add("X")
            jigOpt.Keywords.Add("Y")
        End If

        m_PipeDiameter = _PipeDiameter
        m_PipeKind = PipeKind
        m_RotMat = RotMat
        m_BuildDir = Vector3d.XAxis
        m_SupportOri = SupportOrientation
        m_PipeCenterPoint = PipeCenterPt
        m_ConPt1 = ConPt1

    End Sub

    ''' <summary>
    ''' Sub to start the jig
    ''' </summary>
    ''' <returns>True in case of success</returns>
    Public Function StartJig()
        ' define the pointmonitor
        Dim _pmeh As PointMonitorEventHandler
        ' The monitor is attached before Drag and detached in Finally, so it is removed on
        ' every exit path.
        _pmeh = New PointMonitorEventHandler(AddressOf MyPointMonitorEventHandler)
        ' start the points mentioner
        AddHandler m_ed.PointMonitor, _pmeh

        Try
            Dim bRetOK As Boolean = False
            ' get point
            Dim PPRES As PromptPointResult
            ' A keyword ends Drag, so dragging restarts. Cancel or any other status returns
            ' False.
            Do
                PPRES = m_ed.Drag(Me)
                If PPRES.Status = PromptStatus.OK Then
                    ' This is the raw pick. ConPoint2 holds the mirrored point that Sampler
                    ' computed.
                    m_EnteredPoint = PPRES.Value
                    bRetOK = True
                    Exit Do
                End If
            Loop While PPRES.Status = PromptStatus.Keyword
            Return bRetOK
        Catch Ex As System.Exception
            LogAndPrint(Ex)
            Return False
        Finally
            ' tell the points mentioner to pack away again
            RemoveHandler m_ed.PointMonitor, _pmeh
        End Try
    End Function

    ''' <summary>
    ''' Property to get the connection point direction
    ''' </summary>
    ''' <value>connection point direction</value>
    ''' <returns>connection point direction</returns>
    Public ReadOnly Property ConPtDir() As Vector3d
        Get
            Return m_BuildDir
        End Get
    End Property

    ''' <summary>
    ''' Property to get the second connection point
    ''' </summary>
    ''' <value>second connection point</value>
    ''' <returns>second connection point</returns>
    Public ReadOnly Property ConPoint2() As Point3d
        Get
            Return m_ConPoint2
        End Get
    End Property

    Protected Sub MyPointMonitorEventHandler(ByVal sender As Object, ByVal e As PointMonitorEventArgs)

        If e.Context.PointComputed = False Then
            Exit Sub
        End If

        Dim monitoredPt As Point3d = e.Context.ComputedPoint

        Try
            Dim Y_Direction As Vector3d = Vector3d.ZAxis.CrossProduct(m_SupportOri)
            ' build matrix of real coordinate system
            Dim _matUCS2OCS As Matrix3d = Matrix3d.AlignCoordinateSystem(m_PipeCenterPoint, m_SupportOri, Y_Direction, Vector3d.ZAxis,
                                                                         Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis)
            Dim monitoredPtLocal As Point3d = monitoredPt.TransformBy(_matUCS2OCS)

            Dim EDIM1 As Double = m_SupportEdim
            ' Height 2 is live from the cursor, while Height 1 and the width are shown
            ' unchanged from the constructor.
            Dim EDIM2 As Double = monitoredPtLocal.Z
            Dim WDIM As Double = m_width

            Dim DecimalMask As String = "F0"

            ' If the scaling factor is 1 (drawing in mm) then round to the mm.
            ' Otherwise make sure that the string will show 3 decimals
            If m_scaleFactor_MM2AcadUnits = 1.0 Then
                EDIM1 = System.Math.Round(EDIM1)
                EDIM2 = System.Math.Round(EDIM2)
                WDIM = System.Math.Round(WDIM)
            Else
                DecimalMask = "F3"
            End If

            e.AppendToolTipText(String.Format("Support information: Height 2 = {0} / Width = {1} / Height 1 = {2}", EDIM2.ToString(DecimalMask), WDIM.ToString(DecimalMask), EDIM1.ToString(DecimalMask)))

        Catch ex As System.Exception
            LogAndPrint(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each sample converts the cursor to the pipe-local frame, checks the height range, and
    ''' mirrors ConPt1 sideways to build the second point.
    ''' </summary>
    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus

        Dim PPRES As PromptPointResult
        Dim prevPt As Point3d = Point3d.Origin
        Try
            SamplerCallCounter += 1
            ' get new position
            LogAndPrint("LiJig_ConPoint.Sampler: call counter = " + SamplerCallCounter.ToString + vbCrLf)
            ' The position tested below is the picked PPRES.Value, against the last sampled one.
            prevPt = lastpt
            PPRES = prompts.AcquirePoint(jigOpt)
            If PPRES.Status = PromptStatus.Keyword Then
                ' if keyword, get new point within command, jig does not sample!
                If PPRES.StringResult = "X" Then
                    m_BuildDir = Vector3d.XAxis
                ElseIf PPRES.StringResult = "Y" Then
                    m_BuildDir = Vector3d.YAxis
                End If
                ' A keyword only switches the build direction, and the point stays unchanged.
                Return SamplerStatus.OK
            ElseIf PPRES.Status = PromptStatus.OK Then
                lastpt = PPRES.Value
                ' does position differ from previous?
                If (lastpt - prevPt).Length < 0.001 Then
                    Return SamplerStatus.NoChange
                End If
                Dim _matUCS2OCS As Matrix3d
                Try

                    ' build matrix of computed coordinate system
                    _matUCS2OCS = Matrix3d.AlignCoordinateSystem(m_PipeCenterPoint, m_SupportOri, Vector3d.ZAxis.CrossProduct(m_SupportOri), Vector3d.ZAxis,
                                                                     Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis)
                    ' translate in local coordinates
                    Dim PtLocal1 As Point3d = lastpt.TransformBy(_matUCS2OCS)
                    ' ConPt1 goes through the same world-to-local matrix as the cursor, so its
                    ' local Y can be mirrored below.
                    Dim PtLocal2 As Point3d = m_ConPt1.TransformBy(_matUCS2OCS)
                    _matUCS2OCS = Nothing

                    ' Only the height is range-checked here, because the side offset is not
                    ' taken from the cursor.
                    If ((m_Min_ZOffset <= PtLocal1.Z) = False) Or ((PtLocal1.Z <= m_Max_ZOffset) = False) Then
                        Return SamplerStatus.NoChange
                    End If

                    'set m_ConPt as LOCAL value
                    m_SupportEdim2 = PtLocal1.Z
                    ' The point is rebuilt below from the mirrored Y of ConPt1.
                    PtLocal1 = New Point3d(0, -m_width / 2, PtLocal1.Z)
                    If PtLocal1.Y = 0 Then
                        PtLocal1 = New Point3d(PtLocal1.X, 1, PtLocal1.Z)
                    End If
                    ' The second point mirrors the first across the vertical plane through the
                    ' pipe axis. Its local Y is the negated Y of ConPt1, and its Z comes from
                    ' the cursor. For example, ConPt1 at local Y = 200 with the cursor at Z =
                    ' 350 gives (0, -200, 350).
                    PtLocal1 = New Point3d(0, -PtLocal2.Y, PtLocal1.Z)

                    ' translate in UCS
                    Dim _matLCS2UCS As Matrix3d = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis,
                                                                  m_PipeCenterPoint, m_SupportOri, Vector3d.ZAxis.CrossProduct(m_SupportOri), Vector3d.ZAxis)
                    ' translate in UCS
                    m_ConPoint2 = PtLocal1.TransformBy(_matLCS2UCS)

                    Return SamplerStatus.OK
                Catch ex As System.Exception
                    LogAndPrint(ex)
                    ' A failed transform cancels the drag, so StartJig returns False.
                    Return SamplerStatus.Cancel
                End Try
            End If
        Catch Ex As System.Exception
            LogAndPrint(Ex)
            Return SamplerStatus.Cancel
        End Try
        Return SamplerStatus.OK
    End Function
End Class
