Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.ProcessPower.DataLinks
Imports Autodesk.ProcessPower.PnP3dDataLinks
Imports Autodesk.AutoCAD.Geometry.Tolerance
Imports Autodesk.ProcessPower.PlantInstance
Imports Autodesk.ProcessPower.PartsRepository
Imports Autodesk.ProcessPower.P3dProjectParts
Imports Autodesk.ProcessPower.ProjectManager
Imports Autodesk.ProcessPower.DataObjects
Imports Autodesk.ProcessPower.PnP3dObjects
Imports System.ComponentModel
''' <summary>
''' Exception class to break out of keyword input.
''' </summary>
Public Class MyKeywordBreakException : Inherits System.Exception
End Class

Public Class SupportDef
    Shared m_markers As New DBObjectCollection
    Shared intColl As New IntegerCollection 'Integer collection defining which view ports the jig should appear on. For more details refer to SetUcs method of AbstractViewTableRecord class.
    ''' <summary>
    ''' Event handler for keyword input.
    ''' </summary>
    Private Shared Sub MyKeywordInputEventHandler(ByVal sender As Object, ByVal e As SelectionTextInputEventArgs)
        ' Any text typed during the selection raises MyKeywordBreakException. Code that subscribes
        ' this handler must catch it to leave the prompt.
        Throw New MyKeywordBreakException()
    End Sub
    Public Shared Sub SetPipeSupportUCS(ByVal pipe As Pipe)
        ' Get the current document and database
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database

        ' Start a transaction
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            ' Open the UCS table for read
            Dim acUCSTbl As Autodesk.AutoCAD.DatabaseServices.UcsTable = acTrans.GetObject(acCurDb.UcsTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            Dim acUCSTblRec As Autodesk.AutoCAD.DatabaseServices.UcsTableRecord
            ' The named record is reused, so repeated calls move one UCS instead of adding new
            ' ones.
            If Not acUCSTbl.Has("DralavikPipeSupportHelpUCS") Then
                ' Create a new UCS table record and assign name and origin
                acUCSTblRec = New Autodesk.AutoCAD.DatabaseServices.UcsTableRecord
                acUCSTblRec.Name = "DralavikPipeSupportHelpUCS"

                ' Upgrade the UCS table for write, and add the new UCS record
                acUCSTbl.UpgradeOpen()
                acUCSTbl.Add(acUCSTblRec)
                acTrans.AddNewlyCreatedDBObject(acUCSTblRec, True)
            Else
                acUCSTblRec = acTrans.GetObject(acUCSTbl("DralavikPipeSupportHelpUCS"), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            End If
            acUCSTblRec.Origin = pipe.StartPoint
            ' X runs from the start point to the end point of the pipe, with the origin at its
            ' start.
            acUCSTblRec.XAxis = (pipe.EndPoint - pipe.StartPoint).GetNormal
            ' World Z cannot be the Y axis of a vertical pipe, so Y is taken as X cross world X.
            ' For a pipe along +Z that is world Y. Otherwise Y is the part of world Z square to X.
            If acUCSTblRec.XAxis.IsParallelTo(Vector3d.ZAxis) Then
                acUCSTblRec.YAxis = acUCSTblRec.XAxis.CrossProduct(Vector3d.XAxis)
            Else
                acUCSTblRec.YAxis = acUCSTblRec.XAxis.CrossProduct(Geometry.Vector3d.ZAxis).CrossProduct(acUCSTblRec.XAxis).GetNormal
            End If
            ' Set the current UCS to the new UCS
            Dim pVportTblRec As Autodesk.AutoCAD.DatabaseServices.ViewportTableRecord = acTrans.GetObject(acDoc.Editor.ActiveViewportId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            pVportTblRec.IconAtOrigin = True
            pVportTblRec.IconEnabled = True
            pVportTblRec.SetUcs(acUCSTblRec.ObjectId)
            ' Without this, the change made through the viewport record does not show in the
            ' drawing.
            acDoc.Editor.UpdateTiledViewportsFromDatabase()
            ' Open the current UCS of the viewport
            Dim acUCSTblNew As Autodesk.AutoCAD.DatabaseServices.UcsTableRecord = acTrans.GetObject(pVportTblRec.UcsName, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            ' Save the changes
            acTrans.Commit()
        End Using
    End Sub
    Private Shared Sub PrintInfos4Oid(ByVal oid As ObjectId)
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        If oid.ObjectClass.IsDerivedFrom(RXObject.GetClass(GetType(SupportClasses.DRALAVIK_Support))) Then
            ed.WriteMessage(vbCrLf & "Object is a DRALAVIK support !!!!!!!!")
        ElseIf oid.ObjectClass.IsDerivedFrom(RXObject.GetClass(GetType(Support))) Then
            ed.WriteMessage(vbCrLf & "Object is only a Plant3D support !!!!!!!!")
        ElseIf oid.ObjectClass.IsDerivedFrom(RXObject.GetClass(GetType(Pipe))) Then
            ed.WriteMessage(vbCrLf & "Object is a pipe !!!!!!!!")
        Else
            ed.WriteMessage(vbCrLf & "Object is NOT a pipe or a support!")
        End If
    End Sub
    Private Shared Sub ClearMarkers()
        ' Each marker is erased with the same viewport collection it was drawn with and then
        ' disposed. The collection is cleared only after all of them are gone.
        For i As Integer = m_markers.Count - 1 To 0 Step -1
            GraphicsInterface.TransientManager.CurrentTransientManager.EraseTransient(m_markers(i), intColl)
            m_markers(i).Dispose()
        Next
        m_markers.Clear()
    End Sub
    ''' <summary>
    ''' This works inside the caller's transaction and does not commit, so the caller must commit
    ''' for the UCS to stay.
    ''' </summary>
    Public Shared Sub NewUCS(ByVal PipeCenterPt As Point3d, ByVal PipeDirection As Vector3d, ByVal acDoc As Document, ByVal acCurDb As Database, ByVal acTrans As Transaction, ByVal ed As Editor)
        Try
            ' Open the UCS table for read
            Dim acUCSTbl As UcsTable = acTrans.GetObject(acCurDb.UcsTableId, OpenMode.ForRead)
            Dim acUCSTblRec As Autodesk.AutoCAD.DatabaseServices.UcsTableRecord
            If Not acUCSTbl.Has("New_UCS") Then
                ' Create a new UCS table record and assign name and origin
                acUCSTblRec = New UcsTableRecord
                acUCSTblRec.Name = "New_UCS"

                ' Upgrade the UCS table for write, and add the new UCS record
                acUCSTbl.UpgradeOpen()
                acUCSTbl.Add(acUCSTblRec)
                acTrans.AddNewlyCreatedDBObject(acUCSTblRec, True)
            Else
                acUCSTblRec = acTrans.GetObject(acUCSTbl("New_UCS"), OpenMode.ForWrite)
            End If
            acUCSTblRec.Origin = PipeCenterPt
            acUCSTblRec.XAxis = PipeDirection
            ' Y is always world Z, so PipeDirection must be horizontal for the axes to be
            ' perpendicular.
            acUCSTblRec.YAxis = Vector3d.ZAxis
            ' Set the current UCS to the new UCS
            Dim pViewportTableRecord As ViewportTableRecord
            pViewportTableRecord = acTrans.GetObject(acDoc.Editor.ActiveViewportId, OpenMode.ForWrite)
            pViewportTableRecord.IconAtOrigin = True
            pViewportTableRecord.IconEnabled = True
            pViewportTableRecord.SetUcs(acUCSTblRec.ObjectId)
            ed.UpdateTiledViewportsFromDatabase()
        Catch ex As System.Exception
            ' Errors are logged and not rethrown, so the caller carries on.
            GlobalFunctions.LogAndPrint(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Asks for the pipe (LICADmod, ConfigNo -1: first for the DRALAVIK support to modify), then
    ''' for the pipe center and the building connection points of the configuration. Returns 0
    ''' when all points are given, otherwise the result of the jig that was left.
    ''' </summary>
    Public Shared Function GetInfo(ByRef ConfigNo As Integer, ByRef PipeCenter As Point3d, ByRef SupportOrientation As Vector3d, ByRef ConPoint As Point3d, ByRef ConPointNormal As Vector3d, ByRef ConPoint2 As Point3d, ByRef ConPoint2Normal As Vector3d, ByRef PipeDiameter As Double, ByRef Trapeze2Zoffset As Double, ByRef width As Double, ByRef PipeKind As String, ByRef MarkNo As String) As Integer
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim ed As Editor = acDoc.Editor
        ' the limits of the jigs are given in millimetres
        Dim mm As Double = UnitConverter.AcadUnits2MM(acCurDb)

        GlobObjects.SelectedPipeOid = Nothing
        GlobObjects.SelectedSupportOid = Nothing
        MarkNo = ""
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            If ConfigNo = -1 Then
                ' LICADmod: the hanger mark is read from the XData of the support's block
                Dim peoSupport As New PromptEntityOptions(vbCrLf & "Select the DRALAVIK support to modify: ")
                peoSupport.SetRejectMessage(vbCrLf & "This is not a DRALAVIK support.")
                peoSupport.AddAllowedClass(GetType(SupportClasses.DRALAVIK_Support), True)
                Dim perSupport As PromptEntityResult = ed.GetEntity(peoSupport)
                If perSupport.Status <> PromptStatus.OK Then
                    Return 1
                End If
                Dim Spt As Support = acTrans.GetObject(perSupport.ObjectId, OpenMode.ForRead)
                Dim rb As ResultBuffer = acTrans.GetObject(Spt.SymbolId, OpenMode.ForRead).XData
                If rb IsNot Nothing Then
                    Dim tvs As TypedValue() = rb.AsArray
                    For i As Integer = 0 To tvs.Length - 2
                        If tvs(i).TypeCode = DxfCode.ExtendedDataAsciiString AndAlso tvs(i).Value.ToString = "Hangermark" Then
                            MarkNo = tvs(i + 1).Value.ToString
                            Exit For
                        End If
                    Next
                End If
                GlobObjects.SelectedSupportOid = perSupport.ObjectId
            End If

            ' Enter places the support freely
            Dim peoPipe As New PromptEntityOptions(vbCrLf & "Select the pipe <free>: ")
            peoPipe.SetRejectMessage(vbCrLf & "This is not a pipe.")
            peoPipe.AddAllowedClass(GetType(Pipe), True)
            peoPipe.AllowNone = True
            Dim perPipe As PromptEntityResult = ed.GetEntity(peoPipe)
            If perPipe.Status = PromptStatus.OK Then
                GlobObjects.SelectedPipeOid = perPipe.ObjectId
            ElseIf perPipe.Status <> PromptStatus.None Then
                Return 1
            End If

            Dim PipeJig As New LiJig_PipeCenter(ConfigNo, acDoc, ed, acCurDb, acTrans, GlobObjects.SelectedPipeOid)
            Dim ret As Integer = PipeJig.StartJig()
            ' The keyword Pipe asks for the pipe again; LICADmod needs a configuration keyword.
            While ret = -1 Or (ret = 0 And PipeJig.ConfigNo < 1)
                If ret = -1 Then
                    perPipe = ed.GetEntity(peoPipe)
                    If perPipe.Status = PromptStatus.OK Then
                        GlobObjects.SelectedPipeOid = perPipe.ObjectId
                    ElseIf perPipe.Status <> PromptStatus.None Then
                        Return 1
                    End If
                    PipeJig = New LiJig_PipeCenter(PipeJig.ConfigNo, acDoc, ed, acCurDb, acTrans, GlobObjects.SelectedPipeOid)
                End If
                ret = PipeJig.StartJig()
            End While
            If ret <> 0 Then
                Return ret
            End If
            ConfigNo = PipeJig.ConfigNo
            PipeKind = PipeJig.PipeKind
            PipeCenter = PipeJig.PipeCenterPoint
            SupportOrientation = PipeJig.SupportOrientation
            ' the keyword FRee leaves the pipe
            GlobObjects.SelectedPipeOid = PipeJig.PipeOid
            If GlobObjects.SelectedPipeOid = Nothing Then
                ' the size the jigs draw
                PipeDiameter = 300 / mm
            Else
                Dim myPipe As Pipe = acTrans.GetObject(GlobObjects.SelectedPipeOid, OpenMode.ForRead)
                PipeDiameter = myPipe.OuterDiameter
            End If
            Dim r As Double = PipeDiameter * mm / 2

            ' Limits in mm of the project: a connection lies at least 200 above (100 below) the pipe
            ' surface and at most 20 m from its center; a trapeze end lies from 50 beyond the pipe surface
            ' to 1000 beside the pipe axis.
            Select Case ConfigNo
                Case 1
                    Dim TopJig As New LiJig_ConPointTopCenter(ConfigNo, PipeKind, acDoc, ed, acCurDb, acTrans, PipeCenter, SupportOrientation, PipeDiameter, PipeJig.RotationMatrix, r + 200, 20000)
                    If Not TopJig.StartJig() Then
                        Return 1
                    End If
                    ConPoint = TopJig.TopCenterPoint
                    ConPointNormal = TopJig.ConPtDir
                Case 2, 3
                    Dim BottomJig As New LiJig_ConPointBottomCenter(ConfigNo, PipeKind, acDoc, ed, acCurDb, acTrans, PipeCenter, SupportOrientation, PipeDiameter, PipeJig.RotationMatrix, -20000, -(r + 100))
                    If Not BottomJig.StartJig() Then
                        Return 1
                    End If
                    ConPoint = BottomJig.BottomCenterPoint
                    ConPointNormal = BottomJig.ConPtDir
                Case 4
                    Dim ConJig1 As New LiJig_ConPoint1_Conf4(ConfigNo, PipeKind, acDoc, ed, acCurDb, acTrans, PipeCenter, SupportOrientation, PipeDiameter, PipeJig.RotationMatrix, r + 50, 1000, r + 200, 20000)
                    If Not ConJig1.StartJig() Then
                        Return 1
                    End If
                    ConPoint = ConJig1.ConPoint1
                    ConPointNormal = ConJig1.ConPtDir
                    width = ConJig1.Width
                    Dim ConJig2 As New LiJig_ConPoint2_Conf4(ConfigNo, PipeKind, acDoc, ed, acCurDb, acTrans, PipeCenter, ConPoint, SupportOrientation, PipeDiameter, PipeJig.RotationMatrix, width * mm, r + 200, 20000, ConJig1.SupportEdim * mm)
                    If Not ConJig2.StartJig() Then
                        Return 1
                    End If
                    ConPoint2 = ConJig2.ConPoint2
                    ConPoint2Normal = ConJig2.ConPtDir
                Case 5
                    Dim EdgeJig As New LiJig_TrapezeEdgePoint_Conf5(ConfigNo, PipeKind, acDoc, ed, acCurDb, acTrans, PipeCenter, SupportOrientation, PipeDiameter, PipeJig.RotationMatrix, r + 50, 1000, r + 200, 20000)
                    If Not EdgeJig.StartJig() Then
                        Return 1
                    End If
                    ConPoint2 = EdgeJig.TrapezeEdgePoint
                    ConPoint2Normal = EdgeJig.ConPtDir
                    width = EdgeJig.Width
                    Trapeze2Zoffset = ConPoint2.Z - PipeCenter.Z
                    Dim TopJig5 As New LiJig_ConPointTopCenter_Conf5(ConfigNo, PipeKind, acDoc, ed, acCurDb, acTrans, PipeCenter, SupportOrientation, PipeDiameter, PipeJig.RotationMatrix, Trapeze2Zoffset, width, Trapeze2Zoffset * mm + 200, 20000)
                    If Not TopJig5.StartJig() Then
                        Return 1
                    End If
                    ConPoint = TopJig5.TopCenterPoint
                    ConPointNormal = TopJig5.ConPtDir
            End Select

            GlobalVars.Supportdata.Hangermark = MarkNo
            GlobalVars.Supportdata.PipeCenter = PipeCenter
            GlobalVars.Supportdata.Xcoor = PipeCenter.X
            GlobalVars.Supportdata.Ycoor = PipeCenter.Y
            GlobalVars.Supportdata.Zcoor = PipeCenter.Z
            GlobalVars.Supportdata.Zangle = System.Math.Atan2(SupportOrientation.Y, SupportOrientation.X) * 180 / System.Math.PI
            GlobalVars.Supportdata.height = ConPoint.Z - PipeCenter.Z
            GlobalVars.Supportdata.breiteEingabe = width
            If ConfigNo >= 4 Then
                GlobalVars.Supportdata.ConnectionPoints = New Point3d() {ConPoint, ConPoint2}
            Else
                GlobalVars.Supportdata.ConnectionPoints = New Point3d() {ConPoint}
            End If
            acTrans.Commit()
        End Using
        Return 0
    End Function
End Class
