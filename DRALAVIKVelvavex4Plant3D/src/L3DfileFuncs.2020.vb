Imports System.IO
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DRALAVIK.Velvavex4Plant3D.TypeDefs
Partial Module L3DfileFuncs
    ''' <summary>
    ''' Reads one L3D file and writes its support into the drawing. The lines above the part list
    ''' each hold a keyword and its values (Hangermark, height, breiteEingabe, breiteDB, Xcoor,
    ''' Ycoor, Zcoor, Zangle, PipeCenter x y z, ConPt x y z; mm and degrees) and fill Supportdata.
    ''' The part list headline (PartlistColumns.IsHeadline) follows, then one part per line. A
    ''' DRALAVIK support with the same hanger mark is replaced, after asking unless
    ''' SkipOverrideDialog. A file without Xcoor, Ycoor and Zcoor is placed with SupportJig. Any
    ''' error shows its message, and the drawing then gets nothing from this file.
    ''' </summary>
    Public Sub ProcessL3D2020(ByVal filename As String, ByVal UseZoomToSupport As Boolean, Optional ByVal SupportGeneratedBy As String = "L3D_IMPORT")
        LogAndPrint("Sub ProcessL3D2020: " & filename)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' Positions in the file are millimetres; parts and support are placed in drawing units.
        Dim units As Double = UnitConverter.MM2AcadUnits(db)
        Dim Parts(-1) As PartStructure
        Dim preview As Solid3d = Nothing
        Try
            If My.VelvavexAcadPlugInSettings.ChangeToModelSpace Then
                Application.SetSystemVariable("TILEMODE", 1)
            End If
            ReDim PartListData(-1)
            Supportdata = New TSupportdata
            Dim PartList As Boolean = False
            Dim HasPosition As Boolean = False
            Dim key As String = ""
            Dim x, y, z As Double
            For Each line As String In File.ReadAllLines(filename)
                If Trim(line) = "" Then
                    ' Empty lines are skipped in both parts of the file.
                ElseIf PartList Then
                    AddPartListData(line)
                ElseIf PartlistColumns.IsHeadline(line) Then
                    ' IsHeadline is not called again after this, because a failing call would
                    ' overwrite the column positions just found.
                    PartList = True
                Else
                    GetFirstStrInStr(line, key)
                    Select Case key
                        Case "Hangermark" : GetFirstStrInStr(line, Supportdata.Hangermark)
                        Case "height" : GetFirstDoubleInStr(line, Supportdata.height)
                        Case "breiteEingabe" : GetFirstDoubleInStr(line, Supportdata.breiteEingabe)
                        Case "breiteDB" : GetFirstDoubleInStr(line, Supportdata.breiteDB)
                        Case "Xcoor" : GetFirstDoubleInStr(line, Supportdata.Xcoor) : HasPosition = True
                        Case "Ycoor" : GetFirstDoubleInStr(line, Supportdata.Ycoor) : HasPosition = True
                        Case "Zcoor" : GetFirstDoubleInStr(line, Supportdata.Zcoor) : HasPosition = True
                        Case "Zangle" : GetFirstDoubleInStr(line, Supportdata.Zangle)
                        Case "PipeCenter", "ConPt"
                            GetFirstDoubleInStr(line, x) : GetFirstDoubleInStr(line, y) : GetFirstDoubleInStr(line, z)
                            If key = "PipeCenter" Then
                                Supportdata.PipeCenter = New Point3d(x, y, z)
                            Else
                                ' Each ConPt line adds one connection point, in file order.
                                Dim n As Integer = If(Supportdata.ConnectionPoints Is Nothing, 0, Supportdata.ConnectionPoints.Length)
                                ReDim Preserve Supportdata.ConnectionPoints(n)
                                Supportdata.ConnectionPoints(n) = New Point3d(x, y, z)
                            End If
                        Case Else
                            ' Any other line above the part list, e.g. a title, is not support data.
                            LogAndPrint("L3D line not used: " & key & " " & line)
                    End Select
                End If
            Next
            If PartListData.Length = 0 Then
                Application.ShowAlertDialog(String.Format("No part list found in file '{0}' !", filename))
                Return
            End If

            ' The hanger mark names the support block (or group).
            Dim SupportName As String = Supportdata.Hangermark
            MakeBlockNameValid(SupportName)

            ' The generators read their input from GlobalVars: E from the part line, the support's
            ' entered and catalogue widths, the part's width and the pipe diameter.
            GlobalVars.insertPartManual = False
            ReDim Parts(UBound(PartListData))
            For i As Integer = 0 To UBound(PartListData)
                With PartListData(i)
                    GlobalVars.LiEMass = .E_DIM
                    GlobalVars.LiBreiteEing = Supportdata.breiteEingabe
                    GlobalVars.LiBreiteOrig = Supportdata.breiteDB
                    GlobalVars.LiBreiteArtikel = .width
                    GlobalVars.LiRohrDM = .pipe
                    Parts(i).PartNo = .typ
                    Parts(i).Obj = LiPart.CreateLipart(.typ)
                    Parts(i).Pos = New Point3d(.Xoff * units, .Yoff * units, .zoff * units)
                    Parts(i).Dreh90 = (.Rot90 <> 0)
                    Parts(i).Kipp = (.Ori_Bottom <> 0)
                End With
            Next

            ' One solid of all parts, placed as MakePartBlock places them, shows the support in
            ' the jig and gives the extents for the zoom.
            For Each part As PartStructure In Parts
                Dim s As Solid3d = part.Obj.Clone()
                If part.Dreh90 Then TransformObjFuncs.RotateObjectAboutZ(s, PI / 2)
                If part.Kipp Then TransformObjFuncs.RotateObjectAboutX(s, PI)
                TransformObjFuncs.MoveObject(s, part.Pos.X, part.Pos.Y, part.Pos.Z)
                If preview Is Nothing Then
                    preview = s
                Else
                    preview.BooleanOperation(BooleanOperationType.BoolUnite, s)
                    s.Dispose()
                End If
            Next
            TransformObjFuncs.RotateObjectAboutZ(preview, Supportdata.Zangle * PI / 180)

            If My.VelvavexAcadPlugInSettings.Show_Hangermark Then
                ' The hanger mark text is written with the parts, at the support's insertion point.
                Dim txt As New DBText
                txt.TextString = Supportdata.Hangermark
                txt.Height = My.VelvavexAcadPlugInSettings.HangermarkFontHeight * units
                txt.Layer = My.VelvavexAcadPlugInSettings.Layer_Hangermark
                ReDim Preserve Parts(Parts.Length)
                Parts(UBound(Parts)).PartNo = Supportdata.Hangermark
                Parts(UBound(Parts)).Obj = txt
            End If

            Dim InsertPosition As New Point3d(Supportdata.Xcoor * units, Supportdata.Ycoor * units, Supportdata.Zcoor * units)
            If HasPosition Then
                TransformObjFuncs.MoveObject(preview, InsertPosition.X, InsertPosition.Y, InsertPosition.Z)
            Else
                Dim jig As New SupportJig(preview, Supportdata.Hangermark, InsertPosition)
                If doc.Editor.Drag(jig).Status <> PromptStatus.OK Then
                    Throw New OperationCanceledException
                End If
                ' The picked point goes into the support data, so the XData holds the position.
                InsertPosition = jig.GetPosition()
                Supportdata.Xcoor = InsertPosition.X / units
                Supportdata.Ycoor = InsertPosition.Y / units
                Supportdata.Zcoor = InsertPosition.Z / units
            End If

            ' The drawing's support of the same name is replaced only now, after the placing.
            If BlockOrGroupExists(SupportName) AndAlso IsDralavikSupport(SupportName) Then
                If Not My.VelvavexAcadPlugInSettings.SkipOverrideDialog Then
                    If MsgBox(String.Format("{0} '{1}' already exists. Replace it?", NameOfCombination(), SupportName), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then
                        Throw New OperationCanceledException
                    End If
                End If
                If BlockExist(SupportName) Then DeleteBlock(SupportName) Else DeleteGroup(SupportName)
            End If

            AddEntitiesAsSupport(db, SupportName, Parts, InsertPosition, Supportdata.Zangle, SupportGeneratedBy)

            If UseZoomToSupport And My.VelvavexAcadPlugInSettings.ZoomToSupport Then
                Class_Zoom.ZoomToEntity(preview)
            End If
        Catch ex As System.Exception
            ' A cancelled placing or a "No" to the replace question only drops the parts.
            For Each part As PartStructure In Parts
                If part.Obj IsNot Nothing Then part.Obj.Dispose()
            Next
            If Not TypeOf ex Is OperationCanceledException Then ShowExceptionMessage(ex)
        Finally
            If preview IsNot Nothing Then preview.Dispose()
        End Try
    End Sub
End Module
