' Builds a 3D solid for a part from its article code and lets the user place it interactively.
' CreateLipart chooses a geometry builder from the article text, then applies the support layer
' from the plug-in settings and scales the solid about the origin by MM2AcadUnits for the active
' drawing. If no builder matches, or a builder returns Nothing, it throws ELiPart. The jig class
' takes such a solid, moves its origin to a start point, then follows each sampled point by moving
' the solid by the difference from where it last sat.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Module LiPart
    Public Function CreateLipart(ByVal strLiArtikel As String) As Solid3d
        Dim mySolid3d As Solid3d = Nothing
        Dim strLiTypeSection As String
        ' Mid takes the first two characters; for "112345" this is "11", and a shorter article
        ' gives only what is there.
        strLiTypeSection = Mid(strLiArtikel, 1, 2)
        ' The suffix test comes first, so any article ending in "-IP" goes to Li__IP whatever its
        ' first two characters are.
        If Right(strLiArtikel, 3) = "-IP" Then
            mySolid3d = LiType42.Li__IP(strLiArtikel)
        ElseIf strLiTypeSection = "3L" Then
            mySolid3d = LiType36.Li_3L(strLiArtikel)
        ElseIf strLiTypeSection = "11" Then
            ' The shared flag insertPartManual switches to the "m" builder; only types 11, 12–14,
            ' 25, 27 and 71 have such a variant here.
            If insertPartManual Then
                mySolid3d = LiType11.Li11m(strLiArtikel)
            Else
                mySolid3d = LiType11.Li11(strLiArtikel)
            End If
        ElseIf strLiTypeSection = "12" Or strLiTypeSection = "13" Or strLiTypeSection = "14" Then
            If insertPartManual Then
                mySolid3d = LiType12.Li12m(strLiArtikel)
            Else
                mySolid3d = LiType12.Li12(strLiArtikel)
            End If
        ElseIf strLiTypeSection = "16" Then
            mySolid3d = LiType16.Li16(strLiArtikel)
        ElseIf strLiTypeSection = "18" Then
            mySolid3d = LiType18.Li18(strLiArtikel)
        ElseIf strLiTypeSection = "19" Then
            mySolid3d = LiType19.Li19(strLiArtikel)
        ElseIf strLiTypeSection = "20" Then
            mySolid3d = LiType20.Li20(strLiArtikel)
        ElseIf strLiTypeSection = "21" Then
            mySolid3d = LiType21.Li21(strLiArtikel)
        ElseIf strLiTypeSection = "22" Then
            mySolid3d = LiType22.Li22(strLiArtikel)
        ElseIf strLiTypeSection = "25" Then
            If insertPartManual Then
                mySolid3d = LiType25.Li25m(strLiArtikel)
            Else
                mySolid3d = LiType25.Li25(strLiArtikel)
            End If
        ElseIf strLiTypeSection = "26" Then
            mySolid3d = LiType26.Li26(strLiArtikel)
        ElseIf strLiTypeSection = "27" Then
            If insertPartManual Then
                mySolid3d = LiType27.Li27m(strLiArtikel)
            Else
                mySolid3d = LiType27.Li27(strLiArtikel)
            End If
        ElseIf strLiTypeSection = "28" Then
            mySolid3d = LiType28.Li28(strLiArtikel)
        ElseIf strLiTypeSection = "29" Then
            mySolid3d = LiType29.Li29(strLiArtikel)
        ElseIf strLiTypeSection = "30" Then
            mySolid3d = LiType30.Li30(strLiArtikel)
        ElseIf strLiTypeSection = "32" Then
            mySolid3d = LiType32.Li32(strLiArtikel)
        ElseIf strLiTypeSection = "33" Then
            mySolid3d = LiType33.Li33(strLiArtikel)
        ElseIf strLiTypeSection = "34" Then
            mySolid3d = LiType34.Li34(strLiArtikel)
        ElseIf strLiTypeSection = "35" Then
            mySolid3d = LiType35.Li35(strLiArtikel)
        ElseIf strLiTypeSection = "36" Then
            mySolid3d = LiType36.Li36(strLiArtikel)
        ElseIf strLiTypeSection = "37" Then
            mySolid3d = LiType37.Li37(strLiArtikel)
        ElseIf strLiTypeSection = "39" Then
            mySolid3d = LiType39.Li39(strLiArtikel)
        ElseIf strLiTypeSection = "40" Then
            mySolid3d = LiType40.Li40(strLiArtikel)
        ElseIf strLiTypeSection = "41" Then
            mySolid3d = LiType41.Li41(strLiArtikel)
        ElseIf strLiTypeSection = "42" Then
            mySolid3d = LiType42.Li42(strLiArtikel)
        ElseIf strLiTypeSection = "43" Then
            mySolid3d = LiType43.Li43(strLiArtikel)
        ElseIf strLiTypeSection = "44" Then
            mySolid3d = LiType44.Li44(strLiArtikel)
        ElseIf strLiTypeSection = "45" Then
            mySolid3d = LiType45.Li45(strLiArtikel)
        ElseIf strLiTypeSection = "46" Then
            mySolid3d = LiType46.Li46(strLiArtikel)
        ElseIf strLiTypeSection = "48" Then
            mySolid3d = LiType48.Li48(strLiArtikel)
        ElseIf strLiTypeSection = "49" Then
            mySolid3d = LiType49.Li49(strLiArtikel)
        ElseIf strLiTypeSection = "51" Then
            mySolid3d = LiType51.Li51(strLiArtikel)
        ElseIf strLiTypeSection = "52" Then
            mySolid3d = LiType52.Li52(strLiArtikel)
        ElseIf strLiTypeSection = "53" Then
            mySolid3d = LiType53.Li53(strLiArtikel)
        ElseIf strLiTypeSection = "54" Then
            mySolid3d = LiType54.Li54(strLiArtikel)
        ElseIf strLiTypeSection = "56" Then
            mySolid3d = LiType56.Li56(strLiArtikel)
        ElseIf strLiTypeSection = "57" Then
            mySolid3d = LiType57.Li57(strLiArtikel)
        ElseIf strLiTypeSection = "58" Then
            mySolid3d = LiType58.Li58(strLiArtikel)
        ElseIf strLiTypeSection = "60" Then
            mySolid3d = LiType60.Li60(strLiArtikel)
        ElseIf strLiTypeSection = "61" Then
            mySolid3d = LiType61.Li61(strLiArtikel)
        ElseIf strLiTypeSection = "62" Then
            mySolid3d = LiType62.Li62(strLiArtikel)
        ElseIf strLiTypeSection = "63" Then
            mySolid3d = LiType63.Li63(strLiArtikel)
        ElseIf strLiTypeSection = "64" Then
            mySolid3d = LiType64.Li64(strLiArtikel)
        ElseIf strLiTypeSection = "65" Or strLiTypeSection = "66" Or strLiTypeSection = "67" Then
            mySolid3d = LiType65.Li65(strLiArtikel)
        ElseIf strLiTypeSection = "70" Then
            mySolid3d = LiType70.Li70(strLiArtikel)
        ElseIf strLiTypeSection = "71" Then
            If insertPartManual Then
                mySolid3d = LiType71.Li71m(strLiArtikel)
            Else
                mySolid3d = LiType71.Li71(strLiArtikel)
            End If
        ElseIf strLiTypeSection = "72" Then
            mySolid3d = LiType72.Li72(strLiArtikel)
        ElseIf strLiTypeSection = "73" Then
            mySolid3d = LiType73.Li73(strLiArtikel)
        ElseIf strLiTypeSection = "74" Then
            mySolid3d = LiType74.Li74(strLiArtikel)
        ElseIf strLiTypeSection = "75" Then
            mySolid3d = LiType75.Li75(strLiArtikel)
        ElseIf strLiTypeSection = "76" Then
            mySolid3d = LiType76.Li76(strLiArtikel)
        ElseIf strLiTypeSection = "77" Then
            mySolid3d = LiType77.Li77(strLiArtikel)
        ElseIf strLiTypeSection = "78" Then
            mySolid3d = LiType78.Li78(strLiArtikel)
        ElseIf strLiTypeSection = "79" Then
            mySolid3d = LiType79.Li79(strLiArtikel)
        Else
            mySolid3d = Nothing
        End If

        If mySolid3d IsNot Nothing Then
            '-2 Layer 
            If Not (My.VelvavexAcadPlugInSettings.Layer_Support = "") Then
                mySolid3d.Layer = My.VelvavexAcadPlugInSettings.Layer_Support
            End If
            '-3 Umrechenfaktor berücksichtigen 
            Dim mConvFact As Double
            mConvFact = MM2AcadUnits(Application.DocumentManager.MdiActiveDocument.Database)
            ' Scaling about the origin keeps the part's reference point at the origin, so the
            ' jig's displacement later puts that point exactly on the picked position.
            mySolid3d.TransformBy(Matrix3d.Scaling(mConvFact, Point3d.Origin))
        Else
            ' Gives "CreateLipart" for the error text.
            Dim cMethod As String = System.Reflection.MethodBase.GetCurrentMethod().Name
            Throw New ELiPart(String.Format(My.Resources.FunctionX0NoGeometryCreatedForPartNX1, cMethod, strLiArtikel))
        End If
        Return mySolid3d
    End Function

    ''' <summary>
    ''' Message always returns the fixed text "ELiPart"; the formatted detail passed to the
    ''' constructor is only available through ToString.
    ''' </summary>
    Public Class ELiPart
        Inherits Exception
        Private fMsg As String
        Public Sub New(ByVal ErrMsg As String)
            MyBase.New(ErrMsg)
            fMsg = ErrMsg
        End Sub
        Public Overrides ReadOnly Property Message() As String
            Get
                Return "ELiPart"
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return fMsg
        End Function
    End Class

End Module
''' <summary>
''' Drags a solid with the cursor; the caller reads the final solid and point through GetEntity and
''' GetPosition.
''' </summary>
Public Class DralavikPartJig
    Inherits EntityJig
    ''' <summary>
    ''' mPosition is the latest sampled point and mlastPos is where the solid currently sits; after
    ''' each successful Update both are equal.
    ''' </summary>
    Private mPosition As Point3d
    Private mlastPos As Point3d
    Private mPartNo As String
    Sub New(ByVal part As Solid3d, PartNo As String, Position As Point3d)
        MyBase.New(part)
        mPosition = Position
        mPartNo = PartNo
        ' Starting with both equal means Update moves nothing until a different point is sampled.
        mlastPos = mPosition
        'move to position
        Dim xform As Matrix3d
        Dim vctr As New Vector3d(Position.X, Position.Y, Position.Z)
        xform = Matrix3d.Displacement(vctr)
        ' The solid is assumed to be built around the origin, so displacing by the position vector
        ' puts its origin at Position.
        Me.Entity.TransformBy(xform)
    End Sub
    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Dim pRes As PromptPointResult
        Dim pOpts As New JigPromptPointOptions()
        ' Accept3dCoordinates lets the user supply a Z value as well as X and Y.
        pOpts.UserInputControls = (UserInputControls.Accept3dCoordinates Or UserInputControls.NoZeroResponseAccepted Or UserInputControls.NoNegativeResponseAccepted)
        ' The first format argument is a line break, so the prompt starts on a new line, followed
        ' by the part number.
        pOpts.Message = String.Format(My.Resources.X0PlaceDRALAVIKPartX1, vbCrLf, mPartNo)
        pRes = prompts.AcquirePoint(pOpts)
        If pRes.Status = PromptStatus.Cancel Then
            Return SamplerStatus.Cancel
        Else
            Dim pt As Point3d = pRes.Value
            ' Returning NoChange for a repeated point spares the editor a redraw.
            If Not (pt = mPosition) Then
                mlastPos = mPosition
                mPosition = pt
                Return SamplerStatus.OK
            Else
                Return SamplerStatus.NoChange
            End If
        End If
    End Function
    ''' <summary>
    ''' Moves the solid by the offset from its current place rather than to an absolute point,
    ''' because TransformBy adds to the transforms already applied; from (10,0,0) to a sample at
    ''' (15,5,0) it applies a displacement of (5,5,0).
    ''' </summary>
    Protected Overrides Function Update() As Boolean
        If mlastPos <> mPosition Then
            Try
                Dim xform As Matrix3d
                Dim svgPart As Solid3d = Me.Entity
                Dim vctr As New Vector3d(mPosition.X - mlastPos.X, mPosition.Y - mlastPos.Y, mPosition.Z - mlastPos.Z)
                Dim vctr2 As Vector3d = mlastPos.GetVectorTo(mPosition)
                Dim t = vctr2 - vctr
                If t.Length < 0.0 Then
                End If
                xform = Matrix3d.Displacement(vctr)
                svgPart.TransformBy(xform)
                ' Updating mlastPos only after the move keeps it equal to the solid's real
                ' location.
                mlastPos = mPosition
            Catch
                ' On failure mlastPos stays unchanged, so the next Update applies the whole
                ' remaining offset.
                Return False
            End Try
        End If
        Return True
    End Function
    Public Function GetEntity() As Entity
        Return Me.Entity
    End Function
    ''' <summary>
    ''' The last sampled point, which equals where the solid sits once Update has run.
    ''' </summary>
    Public Function GetPosition() As Point3d
        Return mPosition
    End Function
End Class
