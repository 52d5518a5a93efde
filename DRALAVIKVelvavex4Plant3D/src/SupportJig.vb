' Drags a support entity in the AutoCAD editor until the user picks a location. The constructor
' moves the entity from the origin to the start position. During the jig, Sampler reads the cursor
' point into mPosition, and Update moves the entity by the difference to mlastPos. GetEntity and
' GetPosition hand back the moved entity and the last sampled point.
Imports System
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices

Public Class SupportJig
    Inherits Autodesk.AutoCAD.EditorInput.EntityJig

    Dim mPosition As Point3d
    Dim mlastPos As Point3d
    Dim mHangerMarkNo As String

    Public Sub New(ByVal MyEntity As Entity,
                   ByVal HangerMarkNo As String,
                   ByVal Position As Point3d)

        MyBase.New(MyEntity)
        GlobalFunctions.LogAndPrint("In SupportJig.New")

        Try
            mPosition = Position
            mHangerMarkNo = HangerMarkNo
            mlastPos = mPosition
            ' Displacement by the position vector assumes the entity was built around the origin.
            ' mlastPos equals mPosition at this point, so the first Update moves nothing extra.
            Entity.TransformBy(Matrix3d.Displacement(Position.GetAsVector()))

        Catch ex As Exception
            GlobalFunctions.LogAndPrint("Error in constructor SupportJig.New" & ex.ToString)
        End Try
    End Sub

    Protected Overrides Function Sampler(ByVal prompts As Autodesk.AutoCAD.EditorInput.JigPrompts) As Autodesk.AutoCAD.EditorInput.SamplerStatus
        Dim jigOpts As JigPromptPointOptions

        Dim res As PromptPointResult
        Dim pt As Point3d

        Try
            GlobalFunctions.LogAndPrint("In SupportJig.Sampler")
            jigOpts = New JigPromptPointOptions

            jigOpts.UserInputControls = (UserInputControls.Accept3dCoordinates)

            jigOpts.Message = ControlChars.CrLf &
                              "Place DRALAVIK support """ &
                              mHangerMarkNo &
                              """"
            GlobalFunctions.LogAndPrint("In method Sampler before AcquirePoint")

            ' get location for the support
            res = prompts.AcquirePoint(jigOpts)
            GlobalFunctions.LogAndPrint("In method Sampler after AcquirePoint")

            ' Only Cancel stops the jig. Any other status falls through and uses res.Value.
            If (res.Status = PromptStatus.Cancel) Then
                Sampler = SamplerStatus.Cancel
                Exit Function
            End If


            pt = res.Value

            ' Sampler reports NoChange when the point is the same, so AutoCAD skips a redraw. It
            ' keeps the old point in mlastPos so that Update knows how far to move.
            If (pt <> mPosition) Then
                mlastPos = mPosition
                mPosition = pt
                Sampler = SamplerStatus.OK
            Else
                Sampler = SamplerStatus.NoChange
            End If

        Catch ex As Exception
            GlobalFunctions.LogAndPrint("Error in method Sampler : " & ex.ToString)
            ' Errors are logged and reported as OK, so the drag continues instead of ending.
            Return SamplerStatus.OK
        End Try

    End Function

    Protected Overrides Function Update() As Boolean
        GlobalFunctions.LogAndPrint("In SupportJig.Update")
        Try
            If (mlastPos <> mPosition) Then
                Try
                    ' Moves by the delta only. For example, mlastPos (0,0,0) and mPosition (5,2,0)
                    ' give a shift of (5,2,0). Syncing mlastPos afterward prevents the shift from
                    ' being applied twice.
                    Entity.TransformBy(Matrix3d.Displacement(mPosition - mlastPos))
                    mlastPos = mPosition
                    Return True
                Catch
                    Return False
                End Try
            End If

            Return True
        Catch ex As Exception
            GlobalFunctions.LogAndPrint("Error in method Update : " & ex.ToString)
            Return False
        End Try
    End Function

    Public Function GetEntity() As Entity
        Return Me.Entity
    End Function

    Public Function GetPosition() As Point3d
        Return mPosition
    End Function

End Class
