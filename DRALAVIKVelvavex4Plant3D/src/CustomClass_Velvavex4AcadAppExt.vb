#Region " Imports  "

Imports System
Imports System.Diagnostics

Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.MsgBoxStyle
Imports Microsoft.VisualBasic.FileIO

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.ProcessPower
Imports Autodesk.ProcessPower.PlantInstance
Imports Autodesk.ProcessPower.ProjectManager
Imports Autodesk.ProcessPower.DataLinks
Imports Autodesk.ProcessPower.PnP3dObjects

Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports acMgd = Autodesk.AutoCAD.ApplicationServices
Imports acadEx = Autodesk.AutoCAD.Runtime
Imports DRALAVIK.Velvavex4Plant3D.SupportClasses

#End Region ' Imports

''' <summary>
''' Class that is used for the initialization of the function library
''' </summary>
Public MustInherit Class CustomClass_Velvavex4AcadAppExt

  Implements acadEx.IExtensionApplication

#Region "Private fields"

  ''' <summary>
  ''' Object that holds the application commands.
  ''' </summary>
  ''' <remarks></remarks>
  Private cmds As Commands = New Commands

  ''' <summary>
  ''' Registers handler for DocumentActivated event.
  ''' </summary>
  ''' <remarks></remarks>
  Private DocEventMgr As DocumentEventManager

  ''' <summary>
  ''' MajorVersionNo
  ''' </summary>
  ''' <remarks></remarks>
  Public MustOverride ReadOnly Property AssemblyCompiled4AcadMajorVersion() As Integer


#End Region

#Region "Private methods"

  ''' <summary>
  ''' Only the major number is compared: with MajorVersionNo 20, a running version 20.1 passes and
  ''' 21.0 throws.
  ''' </summary>
  Private Sub CheckVersionAndShowConflict(ByVal MajorVersionNo As Integer)
    Dim strMeth As String = System.Reflection.MethodBase.GetCurrentMethod.Name
    Dim strClas As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.FullName
    LogAndPrint(strClas & "." & strMeth & " started")

    Dim v As Version = acApp.Version
    If Not v.Major.Equals(MajorVersionNo) Then
      Dim strOut As String = String.Format(My.Resources.AssemblyDesignedForAutoCADVersionX0XX1Plea, MajorVersionNo, vbCrLf, v.ToString)
      LogAndPrint(strOut)
      ' The exception is caught in Initialize, shown to the user, and rethrown so the load is
      ' aborted.
      Throw New System.Exception(strOut)
    End If
  End Sub

  ''' <summary>
  ''' Returns the value of the Is64Process property of this class's assembly.
  ''' </summary>
  ''' <value>
  ''' True if .DLL is running in 64Bit process, else False.
  ''' </value>
  ''' <remarks></remarks>
  Public Shared Function Is64Process() As Boolean
    'The .NET "Environment" class has a property "Is64BitProcess" to check
    'whether the current process is running as 64 bit.
    Return Environment.Is64BitProcess
  End Function

#End Region

#Region "Public methods"

  ''' <summary>
  ''' Initializes the extension application.
  ''' @ send any output to the AutoCAD command line 
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub Initialize() Implements acadEx.IExtensionApplication.Initialize

    Dim strMeth As String = System.Reflection.MethodBase.GetCurrentMethod.Name
    Dim strClas As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.FullName
    LogAndPrint(strClas & "." & strMeth & " started")

    Try
      ' Settings are loaded first because the logging calls below read them.
      My.VelvavexAcadPlugInSettings.Initialize()

      ' check that this assembly is designed for the started version of AutoCAD 
      CheckVersionAndShowConflict(AssemblyCompiled4AcadMajorVersion)

      ' The active document's editor is used for the load message; this needs a document open at
      ' load time.
      Dim ed As Editor = acApp.DocumentManager.MdiActiveDocument.Editor

      ' The current user has to be initialized before anything else uses it.
      My.User.InitializeWithWindowsUser()


      Dim assemblyPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location

      If My.VelvavexAcadPlugInSettings.LoggingEnabled Then
        ' Only this line depends on LoggingEnabled; the LogAndPrint calls below are made either
        ' way.
        My.Application.Log.DefaultFileLogWriter.WriteLine(String.Format(My.Resources.AssemblyX0Loaded, assemblyPath))
      End If

      LogAndPrint("Log file location : """ & My.Application.Log.DefaultFileLogWriter.Location & """")
      LogAndPrint("Log file name """ & My.Application.Log.DefaultFileLogWriter.BaseFileName & """")
      LogAndPrint("Full Log file """ & My.Application.Log.DefaultFileLogWriter.FullLogFileName & """")

      Dim myOSVersion As System.OperatingSystem = System.Environment.OSVersion
      LogAndPrint("OS version info : VersionString : """ & myOSVersion.VersionString & """")
      LogAndPrint("OS version info : ServicePack   : """ & myOSVersion.ServicePack & """")
      LogAndPrint("OS version info : Platform      : """ & myOSVersion.Platform.ToString & """")
      LogAndPrint("OS version info : Build         : """ & myOSVersion.Version.Build.ToString & """")
      LogAndPrint("OS version info : Major         : """ & myOSVersion.Version.Major.ToString & """")
      LogAndPrint("OS version info : MajorRevision : """ & myOSVersion.Version.MajorRevision.ToString & """")
      LogAndPrint("OS version info : Minor         : """ & myOSVersion.Version.Minor.ToString & """")
      LogAndPrint("OS version info : MinorRevision : """ & myOSVersion.Version.MinorRevision.ToString & """")
      LogAndPrint("OS version info : Revision      : """ & myOSVersion.Version.Revision.ToString & """")
      LogAndPrint("-------------------------------------------------------------------------")

      Dim acadVersion As Version = acApp.Version
      LogAndPrint("AutoCAD version        : """ & acadVersion.ToString & """")
      LogAndPrint("AutoCAD major version  : """ & acadVersion.Major.ToString & """")
      LogAndPrint("AutoCAD MajorRevision  : """ & acadVersion.MajorRevision.ToString & """")
      LogAndPrint("AutoCAD minor version  : """ & acadVersion.Minor.ToString & """")
      LogAndPrint("AutoCAD MinorRevision  : """ & acadVersion.MinorRevision.ToString & """")
      LogAndPrint("AutoCAD Revision       : """ & acadVersion.Revision.ToString & """")

      ed.WriteMessage(vbCrLf & String.Format(My.Resources.DOTNET_assembly_XXX_loaded, assemblyPath, My.Application.Info.Version.ToString) & vbCrLf)

      ' Register the Plant3DApp and DocumentsCollection event handlers
      DocEventMgr = DocumentEventManager.GetInstance()

      CheckSettings.CheckAll(True)

    Catch exp As System.Exception
      LogAndPrint(exp)
      ' An exception with an empty Message falls back to its full ToString, so the dialog is never
      ' blank.
      If exp.Message.Equals(String.Empty) = True Then
        MsgBox(exp.ToString(), Exclamation, My.Resources.ErrorDuringPlugInInitialization)
        acApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & exp.ToString & vbCrLf)
      Else
        MsgBox(exp.Message, Exclamation, My.Resources.ErrorDuringPlugInInitialization)
        acApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & exp.Message & vbCrLf)
      End If
      acApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & My.Resources.ErrorDuringPlugInInitialization2 & vbCrLf)
      acApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & My.Resources.LoadingAborted & vbCrLf)

      '  will signal a load abort  to the system, 
      '  and provide a message about the failed load operation. 
      Throw exp
    End Try

  End Sub

  ''' <summary>
  ''' Called by AutoCAD when the application is terminated.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub Terminate() Implements acadEx.IExtensionApplication.Terminate

    Dim strMeth As String = System.Reflection.MethodBase.GetCurrentMethod.Name
    Dim strClas As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.FullName
    LogAndPrint(strClas & "." & strMeth & " started")

    ' User settings are saved before document event handling is turned off.
    My.VelvavexAcadPlugInSettings.saveUserSettings()
    DocEventMgr.DisableEventHandling()
    DocEventMgr = Nothing
  End Sub

#End Region 'Methods

End Class
