' Registers the add-in's AutoCAD commands and hands each one to its worker: a settings dialog, a
' part dialog, two L3D import paths (a file picker and a typed path), and the VELVAVEX support
' runs. Every command except the settings one logs its call, checks the database settings and
' stops unless the active drawing belongs to the current Plant 3D project. All VELVAVEX commands
' end in lise_RunVelvavex_int, which passes the Shared m_LastConfigNo to VELVAVEX.CreateSupport.
' The numbered commands set that field first, plain VELVAVEX reuses it, and LICADmod replaces it
' only for the length of its own run.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.ProcessPower.PlantInstance
Imports Autodesk.ProcessPower.ProjectManager


''' <summary>
''' Entry points for the add-in commands, all registered under the "L4P_" group. The settings
''' and dialog commands are Modal; the VELVAVEX commands use UsePickSet so objects selected before
''' the command starts are available to them.
''' </summary>
Public Class Commands

#Region "Constants"

    ''' <summary>
    ''' Each name is what the user types at the AutoCAD prompt. Each constant is used both in its
    ''' CommandMethod attribute and in its handler's log line, so renaming one here changes both.
    ''' </summary>
    Private Const CMD_OPEN_SET_DIALOG As String = "LISET"
    Private Const CMD_PLACE_PART As String = "LIPART"
    Private Const CMD_L3D_IMPORT As String = "L3DIMP"
    Private Const CMD_L3D_IMPORT_NO_GUI As String = "-L3DIMP"
    Private Const CMD_RUN_VELVAVEX As String = "VELVAVEX"
    Private Const CMD_RUN_VELVAVEX1 As String = "VELVAVEX1"
    Private Const CMD_RUN_VELVAVEX2 As String = "VELVAVEX2"
    Private Const CMD_RUN_VELVAVEX3 As String = "VELVAVEX3"
    Private Const CMD_RUN_VELVAVEX4 As String = "VELVAVEX4"
    Private Const CMD_RUN_VELVAVEX5 As String = "VELVAVEX5"
    Private Const CMD_RUN_VELVAVEX_MOD As String = "LICADmod"


#End Region


    'control variable for config no
    Protected Friend Shared m_LastConfigNo As Integer = 1

    ''' <summary>
    ''' Function checks if the current dwg file is a part of the current project
    ''' It is possible to work with various active dwg files at the same time.
    ''' </summary>
    ''' <returns></returns>
    Private Shared Function IsDwgOk4PlugIn() As Boolean
        ' Starts False. When no project is open, or the lookup throws and the empty Catch swallows
        ' the exception, the drawing counts as not belonging.
        Dim IsDwgOk As Boolean = False

        Try
            If PlantApplication.CurrentProject IsNot Nothing Then
                ' After the call only the returned DwgProject value is read; these two strings are
                ' not used again here.
                Dim projectFolder As String = ""
                Dim drawingFileFullName As String = ""
                Dim retVal As DwgProject = PnPProjectUtils.DoesCurrentDwgBelongtoCurrentProject(projectFolder, drawingFileFullName)
                ' Only DwgProject.Current is accepted. Any other result rejects the drawing.
                IsDwgOk = (retVal = DwgProject.Current)
            End If
        Catch ex As System.Exception

        End Try

        ' This function only reports a rejection, writing the message to both the log and the
        ' command line. Each caller must exit on False itself.
        If Not IsDwgOk Then
            Dim sMessage = My.Resources.Velvavex4Plant3DTheCurrentDwgFilesIsnTPartOfT
            LogAndPrint(sMessage)
            Dim ed = Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(ControlChars.CrLf & sMessage & ControlChars.CrLf)
        End If

        Return IsDwgOk

    End Function

#Region "Dialog commands"

    ''' <summary>
    ''' Open Settings dialog
    ''' </summary>
    ''' <remarks></remarks>
    <CommandMethod("L4P_", CMD_OPEN_SET_DIALOG, CommandFlags.Modal)> _
    Public Shared Sub lise_set()
        ' The handler reads its own name by reflection so that the log line names the method that
        ' ran.
        Dim methodName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        LogAndPrint("Command " & CMD_OPEN_SET_DIALOG & " / method( " & methodName & " ) called")

        ' When logging is on, the log file path appears in an alert box. The other commands write
        ' it to the command line instead.
        If My.VelvavexAcadPlugInSettings.LoggingEnabled Then
            Application.ShowAlertDialog(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
        End If

        Try
            ' No settings or drawing check comes before this dialog, unlike every other command
            ' here, so it opens even for a drawing outside the project.
            Dim myset As New dlg_VelvavexAcadPlugInSettings
            ' Show as Modeless dialog
            Application.ShowModelessDialog(Application.MainWindow.Handle, myset)
        Catch ex As System.Exception
            ' Any failure while creating or showing the dialog is reported by
            ' ShowExceptionMessage, and the command then ends normally.
            ShowExceptionMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Call Dialog to insert supports
    ''' </summary>
    ''' <remarks></remarks>
    <CommandMethod("L4P_", CMD_PLACE_PART, CommandFlags.Modal)>
    Public Shared Sub lise_part()
        Dim methodName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        LogAndPrint("Command " & CMD_PLACE_PART & " / method( " & methodName & " ) called")

        If My.VelvavexAcadPlugInSettings.LoggingEnabled Then
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
        End If

        ' The settings are checked before the drawing test, so this check runs even when the
        ' drawing is rejected next.
        CheckSettings.CheckDbSettings(False)

        If Not IsDwgOk4PlugIn() Then
            Exit Sub
        End If

        Try
            ' The dialog is shown modeless, so the command returns at once while the dialog stays
            ' open for further work.
            Dim myPartDialog = New ExportDialog
            ' Show as Modeless dialog
            Application.ShowModelessDialog(Application.MainWindow.Handle, myPartDialog)
        Catch ex As System.Exception
            ShowExceptionMessage(ex)
        End Try

    End Sub

''' <summary>
''' Imports L3D files chosen through SelectL3DFiles, after the same log, settings and drawing checks
''' as LIPART. Exceptions from the import are shown here and not passed back to AutoCAD.
''' </summary>
<CommandMethod("L4P_", CMD_L3D_IMPORT, CommandFlags.Modal)> _
Public Shared Sub lise_L3Dimport()
  Dim methodName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
  LogAndPrint("Command " & CMD_L3D_IMPORT & " / method( " & methodName & " ) called")

  If My.VelvavexAcadPlugInSettings.LoggingEnabled Then
    Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
  End If

  CheckSettings.CheckDbSettings(False)

  If Not IsDwgOk4PlugIn() Then
    Exit Sub
  End If

  Try
    L3DfileFuncs.SelectL3DFiles()
  Catch ex As System.Exception
    ShowExceptionMessage(ex)
  End Try

End Sub

''' <summary>
''' Variant for the command line: the L3D path is typed at the prompt instead of picked in a dialog.
''' Unlike the other handlers this method is not Shared.
''' </summary>
<CommandMethod("L4P_", CMD_L3D_IMPORT_NO_GUI, CommandFlags.Modal)> _
Public Sub lise_L3DimportNoGui()
  Dim methodName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
  LogAndPrint("Command " & CMD_L3D_IMPORT_NO_GUI & " / method( " & methodName & " ) called")

  If My.VelvavexAcadPlugInSettings.LoggingEnabled Then
    Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
  End If

  CheckSettings.CheckDbSettings(False)

  If Not IsDwgOk4PlugIn() Then
    Exit Sub
  End If

  Try
    Dim result As PromptResult
    Dim strL3dFilePath As String = ""
    ' Any status other than OK, such as Esc, prints the canceled message and ends the command. On
    ' OK the typed text goes to ImportL3DFile unchanged, with no check of its own here.
    result = Application.DocumentManager.MdiActiveDocument.Editor.GetString(My.Resources.EnterCompleteL3DFilePath)
    If (result.Status <> PromptStatus.OK) Then
      Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(ControlChars.CrLf & String.Format(My.Resources.X0CommandCanceled, CMD_L3D_IMPORT_NO_GUI) & ControlChars.CrLf)
      Exit Sub
    Else
      strL3dFilePath = result.StringResult
    End If

    L3DfileFuncs.ImportL3DFile(strL3dFilePath)
  Catch ex As System.Exception
    ShowExceptionMessage(ex)
  End Try
End Sub


#End Region

#Region "VELVAVEX commands"


    ''' <summary>
    ''' Run VELVAVEX with last configuration
    ''' </summary>
    ''' <remarks></remarks>
    <CommandMethod("L4P_", CMD_RUN_VELVAVEX, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunVelvavex()
        LogAndPrint("Command " & CMD_RUN_VELVAVEX & " / method( " & System.Reflection.MethodBase.GetCurrentMethod().Name & " ) called")

        ' Brings any value outside 1..5 back to 1, e.g. 0 or 6 becomes 1. VELVAVEX then reruns
        ' the last valid configuration.
        If m_LastConfigNo < 1 Or m_LastConfigNo > 5 Then
            m_LastConfigNo = 1
        End If
        ' Runs with whatever number the field holds after the range check above.
        lise_RunVelvavex_int()
    End Sub

    ''' <summary>
    ''' Run VELVAVEX with config 1 (Trapeze)
    ''' </summary>
    ''' <remarks></remarks>
    <CommandMethod("L4P_", CMD_RUN_VELVAVEX1, CommandFlags.UsePickSet)> _
    Public Shared Sub lise_RunVelvavex1()
        LogAndPrint("Command " & CMD_RUN_VELVAVEX1 & " / method( " & System.Reflection.MethodBase.GetCurrentMethod().Name & " ) called")
        ' Stored in a Shared field, so a later plain VELVAVEX reuses this number in every open
        ' drawing.
        m_LastConfigNo = 1
        lise_RunVelvavex_int()
    End Sub

    ''' <summary>
    ''' Configurations 2 to 5 follow the same pattern as VELVAVEX1: they store the number in the
    ''' Shared field, then run.
    ''' </summary>
    <CommandMethod("L4P_", CMD_RUN_VELVAVEX2, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunVelvavex2()
        LogAndPrint("Command " & CMD_RUN_VELVAVEX2 & " / method( " & System.Reflection.MethodBase.GetCurrentMethod().Name & " ) called")
        m_LastConfigNo = 2
        lise_RunVelvavex_int()
    End Sub

    <CommandMethod("L4P_", CMD_RUN_VELVAVEX3, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunVelvavex3()
        LogAndPrint("Command " & CMD_RUN_VELVAVEX3 & " / method( " & System.Reflection.MethodBase.GetCurrentMethod().Name & " ) called")
        m_LastConfigNo = 3
        lise_RunVelvavex_int()
    End Sub

    <CommandMethod("L4P_", CMD_RUN_VELVAVEX4, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunVelvavex4()
        LogAndPrint("Command " & CMD_RUN_VELVAVEX4 & " / method( " & System.Reflection.MethodBase.GetCurrentMethod().Name & " ) called")
        m_LastConfigNo = 4
        lise_RunVelvavex_int()
    End Sub

    <CommandMethod("L4P_", CMD_RUN_VELVAVEX5, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunVelvavex5()
        LogAndPrint("Command " & CMD_RUN_VELVAVEX5 & " / method( " & System.Reflection.MethodBase.GetCurrentMethod().Name & " ) called")
        m_LastConfigNo = 5
        lise_RunVelvavex_int()
    End Sub

    <CommandMethod("L4P_", CMD_RUN_VELVAVEX_MOD, CommandFlags.UsePickSet)>
    Public Shared Sub lise_RunVelvavex_Mod()
        ' Keeps the previous number so that LICADmod does not change what a later plain VELVAVEX
        ' reuses. The Finally restores it even when the run throws.
        Dim LastValue As Integer = m_LastConfigNo
        Try
            LogAndPrint("Command " & CMD_RUN_VELVAVEX_MOD & " / method( " & System.Reflection.MethodBase.GetCurrentMethod().Name & " ) called")
            ' -1 matches none of TranslateConfigNo's cases. Unless SupportDef.GetInfo replaces it
            ' during CreateSupport, RunVelvavexOleServer2020 gets 0 and stops with a message.
            m_LastConfigNo = -1
            lise_RunVelvavex_int()
        Finally
            m_LastConfigNo = LastValue
        End Try
    End Sub

    ''' <summary>
    ''' Run VELVAVEX
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub lise_RunVelvavex_int()
        ' Reset at the start of every run, before any check, so it is False even when the drawing
        ' is then rejected.
        GlobalVars.insertPartManual = False
        LogAndPrint(String.Format("method( {0} ) called, Configno = {1}", _
                                  System.Reflection.MethodBase.GetCurrentMethod().Name, m_LastConfigNo.ToString()))

        If My.VelvavexAcadPlugInSettings.LoggingEnabled Then
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(String.Format(My.Resources.LoggingInformationWillBeWrittenToTheFileX0, My.Application.Log.DefaultFileLogWriter.FullLogFileName))
        End If

        ' Both settings checks run before the drawing test, each with False. Only the VELVAVEX
        ' path makes the support layer check.
        CheckSettings.CheckDbSettings(False)
        CheckSettings.CheckDoc4DralavikSupportLayer(False)

        If Not IsDwgOk4PlugIn() Then
            Exit Sub
        End If

        Try
            ' m_LastConfigNo is a field, so passing it to the ByRef parameter lets CreateSupport
            ' and GetInfo write straight into it. A number changed there becomes the one a later
            ' plain VELVAVEX reuses. CreateSupport's return code is not read here.
            VELVAVEX.CreateSupport(m_LastConfigNo)
        Catch ex As System.Exception
            ShowExceptionMessage(ex)
        Finally
        End Try
    End Sub


#End Region


End Class
