Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.ProcessPower.DataLinks
Imports Autodesk.ProcessPower.PnP3dDataLinkManager
Imports Autodesk.AutoCAD.Geometry.Tolerance
Imports Autodesk.ProcessPower.PlantInstance
Imports Autodesk.ProcessPower.PartsRepository
Imports Autodesk.ProcessPower.P3dProjectParts
Imports Autodesk.ProcessPower.ProjectManager
Imports Autodesk.ProcessPower.DataObjects
Imports Autodesk.ProcessPower.PnP3dObjects
Imports System.ComponentModel
Imports DRALAVIK.Velvavex4Plant3D.SupportClasses.MeasurementWithTolerance
''' <summary>
''' Exception class to break out of keyword input.
''' </summary>
Public Class MyKeywordBreakException : Inherits System.Exception
End Class

Public Class SupportDef
    Shared m_mrkers As New DBObjectCollection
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
            ' For a pipe along +Z that is world Y.
            If acUCSTblRec.XAxis.IsParallelTo(Vector3d.ZAxis) Then
                acUCSTblRec.YAxis = acUCSTblRec.XAxis.CrossProduct(Vector3d.XAxis)
            Else
                acUCSTblRec.YAxis = Geometry.Vector3d.ZAxis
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
        ' Only the last test looks at oid; the first two test the ids stored in GlobObjects.
        If GlobObjects.SelectedSupportOid.ObjectClass.IsDerivedFrom(RXObject.GetClass(GetType(SupportClasses.DRALAVIK_Support))) Then
            ed.WriteMessage(vbCrLf & "Object is a DRALAVIK support !!!!!!!!")
        ElseIf GlobObjects.SelectedPipeOid.ObjectClass.IsDerivedFrom(RXObject.GetClass(GetType(Support))) Then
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
        For i As Integer = m_mrkers.Count - 1 To 0 Step -1
            GraphicsInterface.TransientManager.CurrentTransientManager.EraseTransient(m_mrkers(i), intColl)
            m_mrkers(i).Dispose()
        Next
        m_mrkers.Clear()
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
            Dim vpId As ObjectId = acDoc.Editor.ActiveViewportId
            pViewportTableRecord = acTrans.GetObject(vpId, OpenMode.ForWrite)
            pViewportTableRecord.IconAtOrigin = True
            pViewportTableRecord.IconEnabled = True
            pViewportTableRecord.SetUcs(acUCSTblRec.ObjectId)
            ed.UpdateTiledViewportsFromDatabase()
        Catch ex As System.Exception
            ' Errors are logged and not rethrown, so the caller carries on.
            GlobalFunctions.LogAndPrint(ex)
        End Try
    End Sub
    Public Shared Function GetInfo(ByRef ConfigNo As Integer, ByRef PipeCenter As Point3d, ByRef SupportOrientation As Vector3d, ByRef ConPoint As Point3d, ByRef ConPointNormal As Vector3d, ByRef ConPoint2 As Point3d, ByRef ConPoint2Normal As Vector3d, ByRef PipeDiameter As Double, ByRef Trapeze2Zoffset As Double, ByRef width As Double, ByRef PipeKind As String, ByRef MarkNo As String) As Integer
        Return -1
    End Function
End Class
