' Decides whether the drawing open in AutoCAD belongs to the Plant 3D project that is currently
' open, and reports the answer to the log and the command line. The public property
' IsDwgPartOfPlant3D and the public sub CheckDwgBelongsToPlant3DProject both hand off to the
' private EvalIsDwgPartOfPlant3D. The sub throws away the result and is called only for its
' messages. Nothing is cached, so every call evaluates the project again.
#Region " Imports  "
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.ProcessPower.PnP3dObjects
Imports Autodesk.ProcessPower.PlantInstance
Imports Autodesk.ProcessPower.ProjectManager
Imports Autodesk.ProcessPower.DataObjects
Imports Autodesk.ProcessPower.DataLinks ' for definedTables

Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Microsoft.VisualBasic.FileIO ' has to be copied from assembly "Microsoft.VisualBasic.dll", because it seems not to be referenced automatically
#End Region ' Imports

''' <summary>
''' This class is dedicated o easy and unified access to a Plant3D project
''' </summary>
Public Class Plant3DProjectInfo

#Region " Methods "

  ' ****************************************************************
  ''' <summary>
  ''' gets whether the currently opened DWG file belongs to the current Plant 3D project
  ''' </summary>
  ''' <value>
  ''' True if current DWG belong to a Plant 3D project, else False.
  ''' </value>
  ''' <remarks></remarks>
  Public Shared ReadOnly Property IsDwgPartOfPlant3D() As Boolean
    Get
      Dim strMeth As String = System.Reflection.MethodBase.GetCurrentMethod.Name
      Dim strClas As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.FullName
      LogAndPrint(strClas & "." & strMeth & " started")

      ' Evaluated on each read, so every access also logs and prints the status message again.
      Return EvalIsDwgPartOfPlant3D()
    End Get
  End Property


#Region " CheckDwgBelongsToPlant3DProject "
  ' *******************************
  '  CheckDwgBelongsToPlant3DProject
  ' *******************************
  Public Shared Sub CheckDwgBelongsToPlant3DProject()
    Dim strMeth As String = System.Reflection.MethodBase.GetCurrentMethod.Name
    Dim strClas As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.FullName
    LogAndPrint(strClas & "." & strMeth & " started")

    ' The Boolean result is dropped on purpose; only the logging and the command-line message
    ' matter here.
    EvalIsDwgPartOfPlant3D()
  End Sub
#End Region

#Region " private Functions "
  ' **************************
  '  EvalIsDwgPartOfPlant3D
  ' **************************
  Private Shared Function EvalIsDwgPartOfPlant3D() As Boolean
    Dim strMeth As String = System.Reflection.MethodBase.GetCurrentMethod.Name
    Dim strClas As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.FullName
    LogAndPrint(strClas & "." & strMeth & " started")

    Dim CurrentDwgBelongsToCurrentProject As Boolean = False

    ' Any exception from the Plant 3D project API is caught below and treated as "not part of the
    ' project".
    Try
      Dim CurrProject As Autodesk.ProcessPower.ProjectManager.PlantProject
      CurrProject = PlantApplication.CurrentProject
      ' With no project open, the project utility is never asked; Exit Try skips to the message
      ' step with the result still False.
      If CurrProject Is Nothing Then
        CurrentDwgBelongsToCurrentProject = False
        Exit Try
      End If

      Dim projectName As String = ""
      Dim DwgName As String = ""
      Dim MyRetVal As Autodesk.ProcessPower.ProjectManager.DwgProject = PnPProjectUtils.DoesCurrentDwgBelongtoCurrentProject(projectName, DwgName)
      ' Only DwgProject.Current counts as belonging; every other returned value gives False.
      CurrentDwgBelongsToCurrentProject = (MyRetVal = Autodesk.ProcessPower.ProjectManager.DwgProject.Current)

    Catch ex As System.Exception
      CurrentDwgBelongsToCurrentProject = False
    End Try

    Dim strMessage As String = My.Resources.Velvavex4Plant3DTheCurrentDwgFileIsnTPartOfTh

    If CurrentDwgBelongsToCurrentProject Then
      strMessage = My.Resources.Velvavex4Plant3DTheCurrentDwgFileBelongsToThe
    Else
      strMessage = My.Resources.Velvavex4Plant3DTheCurrentDwgFileIsnTPartOfTh
    End If

    LogAndPrint(strMessage)

    ' Without an active document the message goes only to the log, never to the editor.
    If Not AcadApp.DocumentManager.MdiActiveDocument Is Nothing Then
      Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = AcadApp.DocumentManager.MdiActiveDocument
      Dim ed As Editor = doc.Editor
      ed.WriteMessage(vbCrLf & strMessage & vbCrLf)
    End If

    Return CurrentDwgBelongsToCurrentProject
  End Function
#End Region

#End Region
End Class
