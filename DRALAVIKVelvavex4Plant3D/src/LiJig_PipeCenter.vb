' Lets the user pick a support's pipe center point, on an existing pipe or free, while choosing
' pipe kind, orientation and configuration number by keyword. The constructor reads the pipe, if
' one is given, and classifies it: within 4 degrees of world Z it is vertical ("V"), otherwise
' horizontal ("H") with the support orientation along the pipe's horizontal direction. The point
' monitor projects the cursor onto the pipe axis and writes m_PipeCenterPoint, which Sampler and
' the properties read. Every keyword that changes state makes Sampler rebuild the keyword list.
' StartJig returns 0 for a picked point, -1 for the Pipe keyword and 1 when the prompt ends
' otherwise.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices


''' <summary>
''' Dragged Object wird mit diesem Event ständig neu gezeichnet
''' </summary>
''' <remarks></remarks>
Public Class LiJig_PipeCenter

    Inherits LiJig_Template

    ''' <summary>
    ''' "X" or "Y"; decides the support orientation when no pipe is set or the pipe is vertical.
    ''' </summary>
    Private m_PipeOri As String
    ''' <summary>
    ''' A null ObjectId means free placement; the keyword builders, Sampler and the constructor all
    ''' branch on it.
    ''' </summary>
    Private m_PipeOid As ObjectId = New ObjectId
    Private m_Pipe As Autodesk.ProcessPower.PnP3dObjects.Pipe
    Private m_HintAlreadyShown As Boolean = False
    ''' <summary>
    ''' Replaced, not edited, by CreateJigOptKeywords whenever the keyword set must change.
    ''' </summary>
    Private jigOpt As JigPromptPointOptions


    Public Sub New(ConfigNo As Int32,
                   ActiveDoc As Document,
                   ActiveEditor As Editor,
                   ActiveDb As Database,
                   ActiveTrans As Transaction,
                   PipeOid As ObjectId)

        MyBase.New(ConfigNo, "H", ActiveDoc, ActiveEditor, ActiveDb, ActiveTrans)

        m_PipeOid = PipeOid
        Dim PipeOri As Vector3d
        Dim angle_ As Double
        Dim Y_Dir As Vector3d

        'Lasche hat Rohrbezug
        '------------------------------------------------------------
        If m_PipeOid <> New ObjectId Then
            ' Das Rohr suchen
            '------------------------------------------------------------
            m_Pipe = ActiveTrans.GetObject(m_PipeOid, OpenMode.ForRead)
            ' Unit direction from start to end. Example: (0.6, 0, 0.8) lies 36.9 degrees from Z,
            ' so the pipe is horizontal and its projected direction below is (1, 0, 0).
            PipeOri = (m_Pipe.EndPoint - m_Pipe.StartPoint).GetNormal
            ' GetAngleTo gives 0 to pi, so a pipe drawn upward and one drawn downward both count
            ' as vertical. Example: direction (0, 0.05, 1) normalised is about 2.9 degrees from Z.
            angle_ = PipeOri.GetAngleTo(Vector3d.ZAxis)
            angle_ = Math.Abs(angle_)
            If angle_ <= (Piover180 * 4) Or angle_ >= (Piover180 * 176) Then
                ' Lasche ist horizontal
                '------------------------------------------------------------
                m_PipeKind = "V"                                           ' Übergebener Rohrtyp passt nicht zum Rohr
                m_SupportOri = Vector3d.XAxis       ' ACAD-X Achse aufnehmen
                m_PipeOri = "X"
                ' A vertical pipe allows only configurations 4 and 5; any other number becomes 4.
                If m_ConfigNo < 4 Or m_ConfigNo > 5 Then
                    m_ConfigNo = 4
                End If
            Else
                If (Piover180 * 86) <= angle_ Or angle_ <= (Piover180 * 94) Then
                    ' Lasche ist vertikal
                    '------------------------------------------------------------
                    m_PipeKind = "H"
                Else
                    ' Lasche nicht waagerecht und nicht senkrecht, Richtung Rohr ersetzen
                    '------------------------------------------------------------
                    m_PipeKind = "H"
                End If
            End If

            If m_PipeKind = "H" Then
                ' Lasche ist horizontal oder gerade
                '----------------------------------------------
                ' A sloped pipe gives its horizontal direction, so the axes below stay orthonormal.
                PipeOri = New Vector3d(PipeOri.X, PipeOri.Y, 0).GetNormal
                m_SupportOri = PipeOri
                Y_Dir = Vector3d.ZAxis.CrossProduct(PipeOri)
                ' The matrix turns world X onto the pipe direction and keeps Z; e.g. a pipe along
                ' world Y gives Y_Dir (-1, 0, 0), a 90 degree turn about Z.
                m_RotMat = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis, Point3d.Origin, PipeOri, Y_Dir, Vector3d.ZAxis)
            Else
                ' Lasche ist senkrecht, wird erst später festgelegt
                '----------------------------------------------
                m_RotMat = Matrix3d.Identity
                ' The orientation at a vertical pipe then comes from the X or Y keyword in
                ' Sampler, starting with X.
                m_SupportOri = Vector3d.XAxis
            End If

        End If
        ' Without a pipe nothing restricts the choice, so the kind defaults to horizontal and the
        ' orientation to X.
        If m_PipeOid = New ObjectId Then
            ' keine Einschränkungen
            '-------------------------------------------------
            m_PipeKind = "H"
            m_SupportOri = Vector3d.XAxis
            m_PipeOri = "X"
            PipeOri = Vector3d.XAxis
        End If

        m_JigMessage = My.Resources.SelectThePipeCenterPointOrientationOfClamp
        ' Must come last, since the keyword set is derived from m_JigMessage, m_PipeKind,
        ' m_PipeOri and m_ConfigNo as set above.
        Me.CreateJigOptKeywords()
    End Sub

    ''' <summary>
    ''' Offers only configuration numbers other than the current one, and 1 to 3 only for the
    ''' horizontal kind. Example: kind H with config 2 gives 1, 3, 4, 5; kind V with config 4 gives
    ''' only 5.
    ''' </summary>
    Public Sub AddJigOptKeywords4ConfigNo()
        If m_PipeKind = "H" Then
            If m_ConfigNo <> 1 Then
                jigOpt.Keywords.Add("1")
            End If
            If m_ConfigNo <> 2 Then
                jigOpt.Keywords.Add("2")
            End If
            If m_ConfigNo <> 3 Then
                jigOpt.Keywords.Add("3")
            End If
        End If
        If m_ConfigNo <> 4 Then
            jigOpt.Keywords.Add("4")
        End If
        If m_ConfigNo <> 5 Then
            jigOpt.Keywords.Add("5")
        End If
    End Sub
    ''' <summary>
    ''' The kind can be switched only in free placement, since with a pipe it follows from the
    ''' pipe's direction; the opposite of the current kind is offered.
    ''' </summary>
    Public Sub AddJigOptKeywords4PipeKind()
        If m_PipeOid = Nothing Then
            If m_PipeKind = "H" Then
                jigOpt.Keywords.Add("Vertical")
            Else
                jigOpt.Keywords.Add("Horizontal")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Offers the other one of X and Y when the orientation isn't fixed by a horizontal pipe.
    ''' </summary>
    Public Sub AddJigOptKeywords4PipeOri()
        If m_PipeOid = Nothing Or m_PipeKind = "V" Then
            If m_PipeOri = "X" Then
                jigOpt.Keywords.Add("Y")
            Else
                jigOpt.Keywords.Add("X")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Free placement offers Pipe, which ends the jig; a pipe-bound jig offers FRee, which detaches
    ''' it. In AutoCAD the capital letters mark the short form, so FR selects FRee.
    ''' </summary>
    Public Sub AddJigOptKeywords4OnPipeOrFree()
        If m_PipeOid = Nothing Then
            jigOpt.Keywords.Add("Pipe")
        Else
            jigOpt.Keywords.Add("FRee")
        End If
    End Sub

    Public Sub CreateJigOptKeywords()
        ' A new options object drops every old keyword; the call order below is the order of the
        ' keywords in the prompt.
        jigOpt = New JigPromptPointOptions
        jigOpt.Message = vbCrLf & m_JigMessage
        jigOpt.UserInputControls = UserInputControls.Accept3dCoordinates

        AddJigOptKeywords4OnPipeOrFree()
        AddJigOptKeywords4PipeKind()
        AddJigOptKeywords4PipeOri()
        AddJigOptKeywords4ConfigNo()
    End Sub
    Protected Sub MyPointMonitorEventHandler(ByVal sender As Object, ByVal e As PointMonitorEventArgs)

        If Not e.Context.PointComputed Then
            Return
        End If

        Dim pt As Point3d = e.Context.ComputedPoint

        ' Without a pipe the raw cursor point becomes the center point.
        If m_Pipe <> Nothing Then

            Dim Rohrnormale, StartToPt, EndToPoint As Vector3d
            StartToPt = pt - m_Pipe.StartPoint
            Rohrnormale = m_Pipe.EndPoint - m_Pipe.StartPoint

            ' A zero-length pipe or a cursor exactly at the start gives no usable direction, so
            ' the start point is used.
            If Rohrnormale.Length = 0 Or StartToPt.Length = 0 Then
                pt = m_Pipe.StartPoint
            Else
                Rohrnormale = Rohrnormale.GetNormal
                ' t is the distance along the axis from the start to the foot of the
                ' perpendicular. Example: start (0,0,0), end (1000,0,0), cursor (300,50,20) give t
                ' 300 and the point (300,0,0).
                Dim t As Double = StartToPt.DotProduct(Rohrnormale)
                pt = m_Pipe.StartPoint + t * Rohrnormale
            End If

            StartToPt = (pt - m_Pipe.StartPoint)
            EndToPoint = (pt - m_Pipe.EndPoint)
            ' Inside the segment the vectors to start and end point opposite ways (180 degrees);
            ' beyond either end they point the same way (0 degrees), and the point is clamped to
            ' the nearer end. Example: a projected (1200,0,0) on the pipe above is 200 from the
            ' end, so it becomes (1000,0,0).
            If StartToPt.IsZeroLength = False And EndToPoint.IsZeroLength = False Then
                Dim Winkel = Math.Abs(StartToPt.GetAngleTo(EndToPoint))
                If Winkel < Piover180 Then
                    If StartToPt.Length < EndToPoint.Length Then
                        pt = m_Pipe.StartPoint
                    Else
                        pt = m_Pipe.EndPoint
                    End If
                End If
            End If
        End If
        ' Sampler does not use the value from AcquirePoint; the point stored here is the picked
        ' center.
        m_PipeCenterPoint = pt

    End Sub

    ''' <summary>
    ''' A keyword changes the pipe kind, the orientation or the configuration and renews the
    ''' keywords; a point is taken as the point monitor has put it on the pipe axis.
    ''' </summary>
    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus

        Dim PPRES As PromptPointResult
        ' Snapshot taken before AcquirePoint; the comparison below sees a change only if the point
        ' monitor has updated m_PipeCenterPoint in between.
        Dim prevPt As Point3d = m_PipeCenterPoint
        Try
            PPRES = prompts.AcquirePoint(jigOpt)
            If PPRES.Status = PromptStatus.Keyword Then
                Select Case PPRES.StringResult
                    Case "Pipe"
                        ' StartJig ends the jig, the caller asks for the pipe
                    Case "FRee"
                        ' Clearing the pipe stops the point monitor's projection and makes the
                        ' free-placement keywords apply.
                        m_PipeOid = Nothing
                        m_Pipe = Nothing
                        m_PipeKind = "H"
                        m_PipeOri = "X"
                    Case "Vertical"
                        m_PipeKind = "V"
                    Case "Horizontal"
                        m_PipeKind = "H"
                    Case "X", "Y"
                        m_PipeOri = PPRES.StringResult
                    Case Else
                        ' Only the digit keywords 1 to 5 reach this branch.
                        m_ConfigNo = CInt(PPRES.StringResult)
                End Select
                ' without a pipe (or at a vertical one) the orientation follows the X or Y keyword
                If m_PipeOid = Nothing Or m_PipeKind = "V" Then
                    If m_PipeOri = "Y" Then
                        m_SupportOri = Vector3d.YAxis
                    Else
                        m_SupportOri = Vector3d.XAxis
                    End If
                    ' Same frame as in the constructor: X along the chosen axis, Z up; Y gives a
                    ' 90 degree turn about Z.
                    m_RotMat = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis, Point3d.Origin, m_SupportOri, Vector3d.ZAxis.CrossProduct(m_SupportOri), Vector3d.ZAxis)
                End If
                ' Rebuilt after every keyword so the prompt offers the alternatives to the new
                ' state, e.g. after Y it offers X.
                Me.CreateJigOptKeywords()
                Return SamplerStatus.OK
            ElseIf PPRES.Status = PromptStatus.OK Then
                ' does position differ from previous?
                If (m_PipeCenterPoint - prevPt).Length < 0.001 Then
                    Return SamplerStatus.NoChange
                End If
                Return SamplerStatus.OK
            End If
        Catch Ex As System.Exception
            LogAndPrint(Ex)
        End Try
        Return SamplerStatus.Cancel
    End Function

    '************************************************************************************************************

    Public ReadOnly Property PipeCenterPoint() As Point3d
        Get
            Return m_PipeCenterPoint
        End Get
    End Property

    Public ReadOnly Property SupportOrientation() As Vector3d
        Get
            Return m_SupportOri
        End Get
    End Property

    Public ReadOnly Property ConfigNo() As Int32
        Get
            Return m_ConfigNo
        End Get
    End Property

    Public ReadOnly Property RotationMatrix() As Matrix3d
        Get
            Return m_RotMat
        End Get
    End Property

    Public ReadOnly Property PipeKind() As String
        Get
            Return m_PipeKind
        End Get
    End Property

    Public ReadOnly Property PipeOid() As ObjectId
        Get
            Return m_PipeOid
        End Get
    End Property

    Function StartJig() As Int32
        Dim h As New PointMonitorEventHandler(AddressOf MyPointMonitorEventHandler)
        AddHandler m_ed.PointMonitor, h
        Try
            StartJig = StartJig_internal()
        Catch ex As System.Exception
            LogAndPrint(ex)
            StartJig = -2
        Finally
            ' Removed in Finally so the projection onto the pipe doesn't stay attached to the
            ' editor after the jig ends.
            RemoveHandler m_ed.PointMonitor, h
        End Try
    End Function

    Private Function StartJig_internal() As Int32
        Try
            Dim res As PromptPointResult
            Dim ret_value As Int32 = 1
            Dim status As PromptStatus
            Dim keyword As String = ""
            '-----------------------------------------

            Do
                res = m_ed.Drag(Me)
                status = res.Status
                Select Case status
                    Case PromptStatus.Keyword
                        ' Falls der User eine Keyword eingibt, hier entscheiden was passiert
                        '-----------------------------------------
                        keyword = res.StringResult
                        ' Any keyword starting with P, in either case, ends the loop with -1 so
                        ' the caller can ask for a pipe; other keywords keep dragging.
                        If (keyword.Length > 0 AndAlso (keyword.ToUpper()(0) = "P")) Then
                            ret_value = -1
                        End If
                    Case PromptStatus.OK
                        '-------------------------------
                        If m_ConfigNo = 1 And m_PipeKind = "V" Then
                            m_ed.WriteMessage(String.Format(My.Resources.VerticalPipeSupportWithConfigNoX0NotPossib, m_ConfigNo.ToString) & vbCrLf)
                            status = PromptStatus.Keyword
                            keyword = ""
                        Else
                            m_EnteredPoint = res.Value
                            ret_value = 0
                        End If
                End Select
            Loop While (status = PromptStatus.Keyword) And (Not ret_value = -1)
            Return ret_value

        Catch ex As System.Exception
            LogAndPrint(ex)
            ' StartJig passes -99 through; its own -2 covers exceptions raised outside this
            ' method.
            Return -99
        End Try
    End Function


    '************************************************************************************************************

End Class
