#Region " Imports  "

Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Windows
Imports System.Windows.Forms
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

#End Region ' Imports

''' <summary>
''' This class implements zooming to objects
''' </summary>
Public Class Class_Zoom

  '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
  '   ZoomToEntity
  ' 
  ' creates a zoom command in the AutoCAD command line to zoom to the given
  ' AutoCAD object.
  ' 
  ' Input Parameter
  ' ent = entity to be zoomed to
  ' 
  '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
  Public Shared Sub ZoomToEntity(ByVal ent As Entity)
    Dim db As Database
    Dim doc As Document = AcadApp.DocumentManager.MdiActiveDocument
    db = doc.Database
    Dim ed As Editor = doc.Editor
    ' GeometricExtents is in WCS, while points typed at the ZOOM prompt are read in the current
    ' UCS, so the box is moved into UCS first.
    Dim ext As Extents3d = ent.GeometricExtents
    ext.TransformBy(ed.CurrentUserCoordinateSystem.Inverse())
    Class_Zoom.ZoomWin3(ed, ext.MinPoint, ext.MaxPoint)
  End Sub

  '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
  '   ZoomWindow
  ' 
  ' creates a zoom command in the AutoCAD command line to zoom to the given
  ' window.
  ' 
  ' Input Parameter
  ' min = Lower left point of the zoom window
  ' max = Upper right point of the zoom window
  ' 
  '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
  Public Shared Sub ZoomWindow(ByVal min As Point3d, ByVal max As Point3d)
    ' Get the current document and its editor
    Dim doc As Document = AcadApp.DocumentManager.MdiActiveDocument
    Dim ed As Editor = doc.Editor
    Class_Zoom.ZoomWin3(ed, min, max)
  End Sub

  ''' <summary>
  ''' The window is passed as command-line text, not set through the view API, so it runs as an
  ''' ordinary ZOOM command.
  ''' </summary>
  Private Shared Sub ZoomWin3(ByVal ed As Editor, ByVal min As Point3d, ByVal max As Point3d)
    ' This is needed to eliminate many locale related problems.
    Dim minToZoom As String = min.ToString(CultureInfo.InvariantCulture).Substring(1, min.ToString.Length - 2)
    Dim maxToZoom As String = max.ToString(CultureInfo.InvariantCulture).Substring(1, max.ToString.Length - 2)

    ' "_." calls the English name of the built-in command. The trailing space acts as Enter to
    ' finish the command.
    Dim strOutput As String = "_.ZOOM _W " + minToZoom + " " + maxToZoom + " "

    Dim DNZM1Config As Boolean = False
    Dim nomutt As Object
    'NOMUTT sollte auf alle Fälle deaktiviert werden
    If DNZM1Config = True Then

      nomutt = AcadApp.GetSystemVariable("NOMUTT")
      strOutput = strOutput + "_NOMUTT 0 "
      AcadApp.SetSystemVariable("NOMUTT", 1)

    End If

    'send zoom command to AutoCAD Command Line
    Try

      ' SendStringToExecute only queues the text; the zoom runs after the current command returns,
      ' so the view has not changed when this method ends.
      ed.Document.SendStringToExecute(strOutput, False, False, False)

    Catch ex As Exception

      ShowExceptionMessage("Can not zoom to support!", ex)

    End Try


  End Sub

  <DllImport("user32.dll")> _
  Public Shared Function ClientToScreen(ByVal hWnd As IntPtr, ByRef pt As System.Drawing.Point) _
  As Boolean
  End Function

  ''' <summary>
  ''' Converts a drawing point to Windows screen pixels for viewport vpNum.
  ''' </summary>
  Private Shared Function ScreenFromDrawingPoint(ByVal ed As Editor, ByVal hWnd As IntPtr, ByVal pt As Point3d, ByVal vpNum As Short, ByVal useUcs As Boolean) As System.Drawing.Point

    'applies the active or passed vpNum for pointToScreen overload
    Dim newPt As System.Drawing.Point
    Dim tempPt As Point3d
    ' With useUcs, pt is treated as a UCS point and taken into WCS before PointToScreen.
    Dim origPt As Object = IIf(useUcs, pt.TransformBy(ed.CurrentUserCoordinateSystem), pt)
    tempPt = CType(origPt, Point3d)
    Dim tempWinPt As System.Windows.Point = ed.PointToScreen(tempPt, vpNum)
    ' CInt rounds to the nearest pixel, with halves going to the even number.
    newPt.X = CInt(tempWinPt.X)
    newPt.Y = CInt(tempWinPt.Y)
    ' PointToScreen gives coordinates relative to the client area of hWnd; ClientToScreen turns
    ' them into screen coordinates in place through ByRef.
    ClientToScreen(hWnd, newPt)
    Return newPt
  End Function


End Class
