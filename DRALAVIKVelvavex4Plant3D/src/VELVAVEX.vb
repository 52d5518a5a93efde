' Designs and deletes pipe supports through late-bound COM calls on "velvavex2010.Application".
' CreateSupport opens the dimension database and gets geometry and the configuration number from
' SupportDef.GetInfo. It passes them down through RunVelvavex and RunVelvavexOleServer to
' RunVelvavexOleServer2020. That method translates the number, converts lengths to millimetres and
' calls DesignSupport; on success it replaces any old support and processes the returned L3D file.
' DelSupport asks the same server to delete a support by hanger mark. Both calls read
' ProjectDirectory, which is looked up anew each time.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.ProcessPower
Imports Autodesk.ProcessPower.PlantInstance
Imports Autodesk.ProcessPower.ProjectManager


#Disable Warning BC42105 ' Function doesn't return a value on all code paths
Partial Public Class VELVAVEX


#Region "Declares"

    ''' <summary>
    ''' Passed to ShowWindow to restore a minimized window before it is brought to the front.
    ''' </summary>
    Const SW_RESTORE As Integer = 9

    ''' <summary>
    ''' These Win32 calls are used only by ShowPreviousInstance, to un-minimize and focus the
    ''' VELVAVEX window.
    ''' </summary>
    Private Declare Auto Function IsIconic Lib "user32" (hWnd As IntPtr) As Boolean
    Private Declare Auto Function SetForegroundWindow Lib "user32" (hwnd As System.IntPtr) As Long
    Private Declare Function ShowWindow Lib "user32.dll" (hWnd As System.IntPtr, nCmdShow As Integer) As Boolean

#End Region

    '##ModelId=454CDECD01C5
    Private width As Double
    '##ModelId=454CDEDE01FD
    Private Trapeze2Zoffset As Double
    '##ModelId=454EA1700030
    Private PipeKind As String = ""

    ''' <summary>
    ''' translates DralavikConfigNo internal VelvaVex Config No.
    ''' Name constants are equal with VelvaVex names
    ''' </summary>
    ''' <param name="ConfigNo">Dralavik Config No</param>
    ''' <returns>VelvaVex Config No</returns>
    Protected Shared Function TranslateConfigNo(ByVal ConfigNo As Integer, ByVal PipeKind As String)
        ' Declared without a return type, so under Option Strict Off it returns Object.
        ' RunVelvavexOleServer2020 converts the boxed Integer back when it assigns the result.
        Dim sMethod = System.Reflection.MethodBase.GetCurrentMethod().Name 'Set the method name here
        Dim sType = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.FullName
        LogAndPrint(sType & "." & sMethod & " started")

        ' The comparison is case-sensitive: only an exact "V" takes the vertical branch, and any
        ' other PipeKind, including "", counts as horizontal. For example, ConfigNo 4 gives 32
        ' with "V" but 2 otherwise.
        If PipeKind = "V" Then
            Const VERTCONF4 As Integer = 32
            Const VERTCONF5 As Integer = 35

            If ConfigNo = 5 Then
                Return VERTCONF5
            ElseIf ConfigNo = 4 Then
                Return VERTCONF4
            Else
                ' Vertical pipes accept only 4 and 5. For example, ConfigNo 1 with "V" logs this
                ' line and returns 0, which the caller treats as having no configuration.
                LogAndPrint(String.Format("Function TranslateConfigNo: Config no out of range Vertical (4 or 5)! ConfigNo = {0}; Return : 0", ConfigNo.ToString()))
                Return 0
            End If
        Else
            Const HORCONF1 As Integer = 13
            Const HORCONF2 As Integer = 30
            Const HORCONF3 As Integer = 29
            Const HORCONF4 As Integer = 2
            Const HORCONF5 As Integer = 17

            ' Each of 1 to 5 maps to its own VELVAVEX number. Values such as 0, -1 or 6 fall
            ' through to the log line and return 0 below.
            If ConfigNo = 5 Then
                Return HORCONF5
            ElseIf ConfigNo = 4 Then
                Return HORCONF4
            ElseIf ConfigNo = 3 Then
                Return HORCONF3
            ElseIf ConfigNo = 2 Then
                Return HORCONF2
            ElseIf ConfigNo = 1 Then
                Return HORCONF1
            End If

            LogAndPrint(String.Format("Function TranslateConfigNo: Config no out of range Horizontal (1 - 5)! ConfigNo = {0}; Return : 0", ConfigNo.ToString()))
            Return 0
        End If

    End Function

    Protected Shared Sub RunVelvavex(ByVal oid As ObjectId,
                         ByVal sHangerMarkNo As String,
                         ByVal ConfigNo As Integer,
                         ByVal PipeCenter As Point3d,
                         ByVal SupportOrientation As Vector3d,
                         ByVal ConPoint As Point3d,
                         ByVal ConPointNormal As Vector3d,
                         ByVal ConPoint2 As Point3d,
                         ByVal ConPoint2Normal As Vector3d,
                         ByVal PipeDiameter As Double,
                         ByVal Trapeze2Zoffset As Double,
                         ByVal width As Double,
                         ByVal PipeKind As String)

        Dim sMethod = System.Reflection.MethodBase.GetCurrentMethod().Name 'Set the method name here
        Dim sType = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.FullName
        LogAndPrint(sType & "." & sMethod & " started")

        ' Pure pass-through. RunVelvavexOleServer forwards again to RunVelvavexOleServer2020, so
        ' the argument order must match at all three levels.
        RunVelvavexOleServer(oid, sHangerMarkNo, ConfigNo, PipeCenter, SupportOrientation, ConPoint, ConPointNormal, ConPoint2, ConPoint2Normal, PipeDiameter, Trapeze2Zoffset, width, PipeKind)
    End Sub

    Private Shared Sub BringVelvavexWindowToFront()
        Try
            ' Waits half a second after the COM server was created, giving its window time to
            ' appear before the process list is scanned.
            System.Threading.Thread.Sleep(500)

            ' Each process whose lowercased name contains "velvavex2010ole" gets the call, so
            ' several running instances are all brought forward. Errors while scanning are only
            ' logged.
            Dim Processes As Process() = Process.GetProcesses()
            For Each Proc As Process In Processes
                If Proc.ProcessName.ToLower().Contains("velvavex2010ole") Then
                    ShowPreviousInstance(Proc.MainWindowHandle)
                End If
            Next
        Catch exExcept As Exception
            LogAndPrint(exExcept)
        End Try

    End Sub

    Private Shared Function ShowPreviousInstance(ByVal handle As System.IntPtr) As Boolean
        ' A zero handle means the process has no main window, so nothing is shown and False comes
        ' back. BringVelvavexWindowToFront ignores the result either way.
        If (handle.ToInt32 <> IntPtr.Zero.ToInt32) Then
            Try
                ' A minimized window is restored first; SetForegroundWindow alone would leave it
                ' iconic.
                If (IsIconic(handle)) Then
                    ShowWindow(handle, SW_RESTORE)
                End If

                SetForegroundWindow(handle)
                Return True
            Catch ex As System.Exception
                Return False
            End Try
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Start OLE Server
    ''' </summary>
    Protected Shared Sub RunVelvavexOleServer(ByVal OldSupOid As ObjectId, ByVal sHangerMarkNo As String,
                         ByVal ConfigNo As Integer, ByVal PipeCenter As Point3d,
                         ByVal SupportOrientation As Vector3d, ByVal ConPoint As Point3d,
                         ByVal ConPointNormal As Vector3d, ByVal ConPoint2 As Point3d, ByVal ConPoint2Normal As Vector3d,
                         ByVal PipeDiameter As Double, ByVal Trapeze2Zoffset As Double, ByVal width As Double,
                         ByVal PipeKind As String)

        RunVelvavexOleServer2020(OldSupOid, sHangerMarkNo, ConfigNo, PipeCenter,
                         SupportOrientation, ConPoint, ConPointNormal, ConPoint2, ConPoint2Normal,
                         PipeDiameter, Trapeze2Zoffset, width, PipeKind)
    End Sub


    ''' <summary>
    ''' Release a COM object
    ''' </summary>
    Private Shared Sub MyReleaseComObject(ByRef Obj As Object)
        ' Releases only a non-null reference and swallows any exception from the release. Because
        ' Obj is ByRef, the caller's variable is set to Nothing afterwards, so a second call on it
        ' does nothing.
        Try
            If Not Obj Is Nothing Then
                Marshal.ReleaseComObject(Obj)
            End If
        Catch ex As System.Exception

        End Try
        Obj = Nothing
    End Sub

    ''' <summary>
    ''' Access Plant3d & PPM API
    ''' </summary>
    ''' <returns>current Project Object from Plant3d</returns>
    Public Shared Function PnPActiveProject() As Autodesk.ProcessPower.ProjectManager.Project
        Dim sMethod = System.Reflection.MethodBase.GetCurrentMethod().Name 'Set the method name here
        Dim sType = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.FullName
        LogAndPrint(sType & "." & sMethod & " started")

        ' Takes the project part named "PnId" from the current Plant project; its user categories
        ' hold the VELVAVEX setting. If no project is open, reading ProjectParts from Nothing
        ' throws, and GetCurrentVelvavexProjectDirectory4Plant3d catches that exception.
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim PnpProjects = PlantApplication.CurrentProject.ProjectParts
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim PnIdProject = PnpProjects.Item("PnId")
        If PnIdProject Is Nothing Then
            Return Nothing
        End If

        Return PnIdProject

    End Function

    ''' <summary>
    ''' Access Plant3d & PPM API and command interface to PID
    ''' </summary>
    ''' <returns>VELVAVEX project directory, searching in Project Category DRALAVIK</returns>
    Private Shared Function GetCurrentVelvavexProjectDirectory4Plant3d() As String
        Dim sMethod = System.Reflection.MethodBase.GetCurrentMethod().Name 'Set the method name here
        Dim sType = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.FullName
        LogAndPrint(sType & "." & sMethod & " started")

        ' Stays "" unless a matching key is found. Callers therefore get "" when there is no
        ' project part, no DRALAVIK category, no key, or an exception.
        Dim sProjectDirectory As String = ""

        Try
            Dim PnPProject = PnPActiveProject()
            If PnPProject Is Nothing Then
                Return sProjectDirectory
            End If

            ' Get a list of category names
            Dim catnames As Collections.Generic.List(Of String) =
               PnPProject.GetCategoryNames(CategoryType.user)

            ' Category and key names are compared upper-cased, so "Dralavik" also matches. The
            ' directory value itself is returned exactly as stored.
            For Each sCatName In catnames
                If sCatName.ToUpper.Equals("DRALAVIK") Then
                    ' Create a collection to receive category parameters
                    Dim colCatParams As Collections.Generic.List(Of KeyValuePair(Of String, String)) =
                        PnPProject.GetCategoryDetails(CategoryType.user, sCatName)

                    ' Cycle through the collection list values
                    For Each paramPair As KeyValuePair(Of String, String) In colCatParams
                        If paramPair.Key.ToUpper.Equals("VELVAVEX PROJECT DIRECTORY") Then
                            sProjectDirectory = paramPair.Value
                            ' Exit Try leaves both loops at the first matching key, so a later
                            ' duplicate key is never read.
                            Exit Try
                        End If
                    Next
                End If
            Next
        Catch ex As System.Exception
            LogAndPrint(ex)
        End Try

        Return sProjectDirectory

    End Function

    ''' <summary>
    ''' Access Plant3d & PPM API and command interface to PID
    ''' </summary>
    ''' <returns>VELVAVEX project directory, searching in Project Category DRALAVIK</returns>
    Private Shared Function GetCurrentVelvavexProjectDirectory() As String
        Dim sMethod = System.Reflection.MethodBase.GetCurrentMethod().Name 'Set the method name here
        Dim sType = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.FullName
        LogAndPrint(sType & "." & sMethod & " started")

        ' Only logs and delegates; the Plant 3D category lookup is the only source of the
        ' directory.
        Return GetCurrentVelvavexProjectDirectory4Plant3d()

    End Function

    ''' <summary>
    ''' Access VelvaVexProjectDirectory from Plant3D and open access to VELVAVEX Project
    ''' </summary>
    Public Shared ReadOnly Property ProjectDirectory() As String
        Get
            Dim sMethod = System.Reflection.MethodBase.GetCurrentMethod().Name 'Set the method name here
            Dim sType = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.FullName
            LogAndPrint(sType & "." & sMethod & " started")

            ' Nothing is cached: every read logs and repeats the category lookup, so the next COM
            ' call sees a changed project setting.
            Return GetCurrentVelvavexProjectDirectory()
        End Get
    End Property

    ''' <summary>
    ''' CalCulate Position for automatic Support
    ''', get connecting elements info and choose Velvavex Config
    ''' </summary>
    ''' <param name="ConfigNo">Velvavex Config no.</param>
    ''' <returns>if function succeeded return value = 0</returns>
    ''' <remarks></remarks>
    '##ModelId=453C3AA502BB
    Public Shared Function CreateSupport(ByRef ConfigNo As Integer) As Integer
        Dim sMethod = System.Reflection.MethodBase.GetCurrentMethod().Name 'Set the method name here
        Dim sType = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.FullName
        LogAndPrint(sType & "." & sMethod & " started")
        ' Failure unless the support was handed to VELVAVEX below.
        CreateSupport = -1

        Try
            ' The inner Catch reports an exception and leaves the result at -1. The outer Finally
            ' calls DBclose on every path, including the early exit below, where DBopen was never
            ' called.
            Try
                Dim dummyEntities(0) As Entity

                '  Delete all elements in SupportParts and PartList
                Dim OldSupportOid As Object = Nothing
                Dim OldSupOid4Del As Object = Nothing
                Dim sMarkNo As String = ""
                ' ReDim to -1 leaves an empty array, and Supportdata is replaced, so nothing from
                ' an earlier run carries into this one.
                ReDim GlobalVars.PartListData(-1)                 '  for Supports (L3P included)
                Dim PartStruct(-1) As L3DfileFuncs.PartStructure

                GlobalVars.Supportdata = New TSupportdata

                Dim PipeCenter As Point3d
                Dim SupportOrientation As Vector3d
                Dim ConPoint As Point3d
                Dim ConPointNormal As Vector3d
                Dim ConPoint2 As Point3d
                Dim ConPoint2Normal As Vector3d
                Dim PipeDiameter As Double

                Dim Trapeze2Zoffset As Double
                Dim width As Double
                Dim PipeKind As String

                ' A nonzero Dbok stops the run with a message box before the database is opened,
                ' and the result stays -1.
                If GlobalDbVar.DimDataDb.Dbok <> 0 Then
                    MsgBox(My.Resources.CanTOpenTheDatabaseExitingFunction)
                    Exit Function
                End If
                GlobalDbVar.DimDataDb.DBopen()

                PipeKind = ""

                LogAndPrint("Get Position of Support from AutoCAD")
                ' GetInfo receives ConfigNo before RunVelvavex does, so VELVAVEX gets whatever value
                ' ConfigNo holds after GetInfo. Any result other than 0 skips VELVAVEX without a
                ' message here.
                If SupportDef.GetInfo(ConfigNo, _
                                      PipeCenter,
                                      SupportOrientation,
                                      ConPoint,
                                      ConPointNormal,
                                      ConPoint2,
                                      ConPoint2Normal,
                                      PipeDiameter,
                                      Trapeze2Zoffset,
                                      width,
                                      PipeKind,
                                      sMarkNo).Equals(0) Then

                    ' The selected support's id goes in as the old support.
                    ' RunVelvavexOleServer2020 erases that support and its block after VELVAVEX
                    ' succeeds, unless the id is null.
                    RunVelvavex(GlobObjects.SelectedSupportOid, _
                    sMarkNo, ConfigNo, _
                        PipeCenter, _
                        SupportOrientation, _
                        ConPoint, _
                        ConPointNormal, _
                        ConPoint2, _
                        ConPoint2Normal, _
                        PipeDiameter, _
                        Trapeze2Zoffset, _
                        width, _
                        PipeKind)
                    ' Set as soon as RunVelvavex returns, whatever happened inside.
                    ' RunVelvavexOleServer2020 handles its own exceptions, VELVAVEX error codes
                    ' and a 0 configuration, and only reports them as messages.
                    CreateSupport = 0
                End If
            Catch ex As System.Exception
                ShowExceptionMessage(ex)
            End Try

        Finally
            GlobalDbVar.DimDataDb.DBclose()
        End Try

    End Function

    Public Shared Function DelSupport(ByVal sHangerMarkNo As String) As Integer
        Dim SupportOle As Object = Nothing
        ' -9999 is what comes back when creating the COM object or calling DeleteSupport
        ' throws, since no VELVAVEX code replaced it.
        Dim retval As Integer = -9999

        ' The editor is taken before the COM call so that ReportVelvavexCode can write the result.
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Try
            ' A new server object is created for each call and released in the Finally, even when
            ' DeleteSupport throws.
            SupportOle = CreateObject("velvavex2010.Application")
            ' ProjectDirectory is looked up again here, and it is an empty string when the
            ' DRALAVIK category or key is missing.
            retval = SupportOle.DeleteSupport(sHangerMarkNo, "", ProjectDirectory)

            ' Every returned code is reported, including 0, whose message is the text for a
            ' successful deletion.
            ReportVelvavexCode(ed, retval)
        Catch ex As System.Exception
            ShowExceptionMessage(ex)
        Finally
            MyReleaseComObject(SupportOle)
        End Try

        Return retval

    End Function

    Protected Shared Sub RunVelvavexOleServer2020(ByVal OldSupOid As ObjectId, ByVal sHangerMarkNo As String,
                         ByVal ConfigNo As Integer, ByVal PipeCenter As Point3d,
                         ByVal SupportOrientation As Vector3d, ByVal ConPoint As Point3d,
                         ByVal ConPointNormal As Vector3d, ByVal ConPoint2 As Point3d, ByVal ConPoint2Normal As Vector3d,
                         ByVal PipeDiameter As Double, ByVal Trapeze2Zoffset As Double, ByVal width As Double,
                         ByVal PipeKind As String)
        Dim sMethod = System.Reflection.MethodBase.GetCurrentMethod().Name 'Set the method name here
        Dim sType = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.FullName
        LogAndPrint(sType & "." & sMethod & " started")

        Dim SupportOle As Object = Nothing
        Dim retval As Integer = -9999
        Dim sL3Dfile As String = ""
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        ' VELVAVEX gets the geometry in millimetres
        Dim mm As Double = UnitConverter.AcadUnits2MM(doc.Database)

        ' 0: VELVAVEX has no such configuration, which GetInfo lets through only for a vertical pipe
        Dim VelvavexConfigNo As Integer = TranslateConfigNo(ConfigNo, PipeKind)
        ' This check runs before any COM object exists, so a configuration without a VELVAVEX
        ' number never starts the server.
        If VelvavexConfigNo = 0 Then
            ed.WriteMessage(ControlChars.CrLf & String.Format(My.Resources.VerticalPipeSupportWithConfigNoX0NotPossib, ConfigNo.ToString))
            Exit Sub
        End If

        Try
            ' Positions, diameter, Z offset and width are multiplied by mm, while the three
            ' direction vectors are sent unscaled. For example, with a factor of 25.4 a pipe
            ' centre X of 10 is sent as 254. sL3Dfile is passed as a variable to a late-bound
            ' call, so VELVAVEX can fill it in.
            SupportOle = CreateObject("velvavex2010.Application")
            BringVelvavexWindowToFront()
            ' An empty hanger mark makes a new support; VELVAVEX gives back its mark and its L3D file.
            retval = SupportOle.DesignSupport(sHangerMarkNo, "", ProjectDirectory, VelvavexConfigNo,
                                              New Double() {PipeCenter.X * mm, PipeCenter.Y * mm, PipeCenter.Z * mm},
                                              New Double() {SupportOrientation.X, SupportOrientation.Y, SupportOrientation.Z},
                                              New Double() {ConPoint.X * mm, ConPoint.Y * mm, ConPoint.Z * mm},
                                              New Double() {ConPointNormal.X, ConPointNormal.Y, ConPointNormal.Z},
                                              New Double() {ConPoint2.X * mm, ConPoint2.Y * mm, ConPoint2.Z * mm},
                                              New Double() {ConPoint2Normal.X, ConPoint2Normal.Y, ConPoint2Normal.Z},
                                              PipeDiameter * mm, Trapeze2Zoffset * mm, width * mm, sL3Dfile)

            ' Only 0 goes on to change the drawing; every other code is reported and the drawing
            ' stays as it was.
            Select Case retval
                Case 0
                    ' LICADmod: the old support and its block make room for the new one
                    If OldSupOid <> Nothing Then
                        Dim BlockName As String
                        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
                            Dim OldSupport As Autodesk.ProcessPower.PnP3dObjects.Support = tr.GetObject(OldSupOid, OpenMode.ForWrite)
                            ' The block name is read before Erase, while the support is still
                            ' open, so that it is still known for DeleteBlock after the commit.
                            BlockName = CType(tr.GetObject(OldSupport.SymbolId, OpenMode.ForRead), BlockTableRecord).Name
                            OldSupport.Erase()
                            tr.Commit()
                        End Using
                        ' Runs after the transaction is committed, once the erased support no
                        ' longer refers to the block.
                        DeleteBlock(BlockName)
                    End If
                    ' The L3D file that VELVAVEX wrote is processed whether or not an old support
                    ' was removed first.
                    L3DfileFuncs.ProcessL3D2020(sL3Dfile, True, "VELVAVEX_OLE")
                Case Else
                    ReportVelvavexCode(ed, retval)
            End Select
        Catch ex As System.Exception
            ' Exceptions from creating the server, from the COM call or from the replacement are
            ' shown, and the server reference is still released.
            ShowExceptionMessage(ex)
        Finally
            MyReleaseComObject(SupportOle)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the message for a code that VELVAVEX returned.
    ''' </summary>
    Private Shared Sub ReportVelvavexCode(ByVal ed As Editor, ByVal retval As Integer)
        ' Codes -5 to -93 and any other unlisted value fall to Case Else, where they are printed
        ' with their number.
        Select Case retval
            Case 0
                ed.WriteMessage(ControlChars.CrLf & My.Resources.SupportDeletedInVELVAVEX)
            Case 1
                ed.WriteMessage(ControlChars.CrLf & My.Resources.WarningSupportDoesnTExistInTheVELVAVEXProject)
            Case -1
                ed.WriteMessage(ControlChars.CrLf & My.Resources.ErrorVELVAVEXProjectDirectoryDoesnTExist)
            Case -2
                ed.WriteMessage(ControlChars.CrLf & My.Resources.ErrorVELVAVEXProjectDirectoryNotSpecified)
            Case -3
                ed.WriteMessage(ControlChars.CrLf & My.Resources.ErrorVELVAVEXDrawingNumberNotSpecified)
            Case -4
                ed.WriteMessage(ControlChars.CrLf & My.Resources.ErrorVELVAVEXDrawingNumberHasWrongFormat)

            Case -94
                ed.WriteMessage(ControlChars.CrLf & My.Resources.ErrorFileKonstz8DbDoesnTExistInVELVAVEXProjec)
            Case -95
                ed.WriteMessage(ControlChars.CrLf & My.Resources.ErrorFileKonstr8DbDoesnTExistInVELVAVEXProjec)
            Case -96
                ed.WriteMessage(ControlChars.CrLf & My.Resources.ErrorFileKonbtl8DbDoesnTExistInVELVAVEXProjec)
            Case -97
                ed.WriteMessage(ControlChars.CrLf & My.Resources.ErrorFileKonetr8DbDoesnTExistInVELVAVEXProjec)
            Case -98
                ed.WriteMessage(ControlChars.CrLf & My.Resources.ErrorCheckIfSupportExistFailed)
            Case -99
                ed.WriteMessage(ControlChars.CrLf & My.Resources.ErrorDuringDeletionOfSupportInVELVAVEX)

            Case Else
                ed.WriteMessage(ControlChars.CrLf & String.Format(My.Resources.UnknownErrorX0Occured, retval.ToString))
        End Select
    End Sub
End Class
