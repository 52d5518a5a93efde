' Builds AutoCAD extended data (XData) for drawing entities under one of two registered
' application names, one for single parts and one for whole supports. A module-level array is
' shared by all the routines. An init routine registers the application name, resets the array and
' puts the name first. Typed add routines then append name/value pairs, and the result is wrapped
' in a ResultBuffer that is either assigned to an entity or returned. An init call must come
' before any add call, because the add routines size the array from its current bounds. Errors are
' written to the log instead of being raised to the caller.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Aec.DatabaseServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Aec.PropertyData
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.GraphicsSystem
Imports Autodesk.AutoCAD.Windows
Imports System.Runtime.InteropServices
Imports Autodesk.Aec.ApplicationServices

Partial Module xDataFuncs

    ''' <summary>
    ''' Support data and part data are stored under separate application names, so each kind can be
    ''' read or replaced without touching the other.
    ''' </summary>
    Public Const appName_Support As String = "DRALAVIK_SUPPORT"
    Public Const appName_Part As String = "DRALAVIK_PART"
    ''' <summary>
    ''' Every init call replaces this array, so the building of two XData sets must not be
    ''' interleaved.
    ''' </summary>
    Dim xDataArray() As TypedValue


    Private Sub AddRegAppTableRecord(regAppName As String)
        Using myT As Transaction = HostApplicationServices.WorkingDatabase. _
                               TransactionManager.StartTransaction()
            Using doclock As DocumentLock = Autodesk.AutoCAD.ApplicationServices. _
                                    Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                ' The table is opened for read, so an already registered name leads to no write at
                ' all.
                Dim rat As RegAppTable = DirectCast _
                    (myT.GetObject(HostApplicationServices.WorkingDatabase.RegAppTableId, _
                                   OpenMode.ForRead, False), RegAppTable)
                If (Not rat.Has(regAppName)) Then
                    Using ratr As RegAppTableRecord = New RegAppTableRecord
                        ratr.Name = regAppName
                        ' The table is upgraded to write only when a new record has to be added.
                        rat.UpgradeOpen()
                        rat.Add(ratr)
                        ' This ties the new record to the transaction, so the commit below makes
                        ' it part of the database.
                        myT.AddNewlyCreatedDBObject(ratr, True)
                    End Using
                End If
                ' The commit runs even when nothing was added; without it, disposing the
                ' transaction would abort and discard any new record.
                myT.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The value -99999 means that an argument was left out, so passing exactly -99999 has the same
    ''' effect as omitting it. For example, a call with PartNo "X1" and Ldim 250 yields the
    ''' application name, "PartNo", "X1", "Ldim", 250.0.
    ''' </summary>
    Public Sub AddXdataToLISEGApart(part As Entity, PartNo As String, Optional Edim As Double = -99999, Optional Ldim As Double = -99999, Optional BlockPos As Double = -99999)
        Try
            If IsNothing(part) Then
                ' This exception is caught by the Catch of the same Try and only logged, so the
                ' caller sees no error and the entity is left unchanged.
                Throw New Exception("Methode AddXdataToLISEGApart: Parameter part can't be Nothing")
            Else
                Call initXDataArray4Part()
                AddString2XdataArray("PartNo", PartNo)
                If Edim <> -99999 Then
                    AddDouble2XdataArray("Edim", Edim)
                End If
                If Ldim <> -99999 Then
                    AddDouble2XdataArray("Ldim", Ldim)
                End If
                If BlockPos <> -99999 Then
                    AddDouble2XdataArray("BlockPos", BlockPos)
                End If
                ' Assigning XData replaces the data held under this application name on the
                ' entity, and the entity must be open for write.
                part.XData = New ResultBuffer(xDataArray)
            End If

        Catch ex As Exception
            GlobalFunctions.LogAndPrint(ex)
        End Try


    End Sub

#Region "xData with ResultBuffer"

    Public Sub SetXDataArray(SupportGeneratedBy As String)
        ' The init call sits outside the Try, so a failure while registering the name reaches the
        ' caller. A failure while adding pairs is only logged and leaves a partly filled array.
        Call initXDataArray4Support()
        Try
            AddString2XdataArray("SupGenBy", SupportGeneratedBy)
            ' When there is no support data, the array holds only the application name and the
            ' SupGenBy pair.
            If IsNothing(GlobalVars.Supportdata) = False Then
                AddString2XdataArray("Hangermark", GlobalVars.Supportdata.Hangermark)
                AddDouble2XdataArray("height", GlobalVars.Supportdata.height)
                AddDouble2XdataArray("breiteEingabe", GlobalVars.Supportdata.breiteEingabe)
                AddDouble2XdataArray("breiteDB", GlobalVars.Supportdata.breiteDB)
                AddDouble2XdataArray("Xcoor", GlobalVars.Supportdata.Xcoor)
                AddDouble2XdataArray("Ycoor", GlobalVars.Supportdata.Ycoor)
                AddDouble2XdataArray("Zcoor", GlobalVars.Supportdata.Zcoor)
                AddDouble2XdataArray("Zangle", GlobalVars.Supportdata.Zangle)
                AddPoint3D2XdataArray("PipeCenter", GlobalVars.Supportdata.PipeCenter)

                If IsNothing(GlobalVars.Supportdata.ConnectionPoints) = False Then

                    ' The names are one-based, so ConnectionPoints(0) is stored as "ConPt1".
                    For i As Integer = 0 To GlobalVars.Supportdata.ConnectionPoints.Length - 1
                        AddPoint3D2XdataArray("ConPt" & (i + 1).ToString, GlobalVars.Supportdata.ConnectionPoints(i))
                    Next
                End If

                ' Every part repeats the same eleven names, starting with "typ", so a reader has
                ' to tell the parts apart by their position. An empty array has a UBound of -1, so
                ' the loop does not run.
                If IsNothing(GlobalVars.PartListData) = False Then
                    For i As Integer = 0 To UBound(GlobalVars.PartListData)
                        AddString2XdataArray("typ", GlobalVars.PartListData(i).typ)
                        AddInt2XdataArray("Ori", GlobalVars.PartListData(i).Ori)
                        AddInt2XdataArray("Rot90", GlobalVars.PartListData(i).Rot90)
                        AddInt2XdataArray("Ori_Bottom", GlobalVars.PartListData(i).Ori_Bottom)
                        AddInt2XdataArray("E_DIM", GlobalVars.PartListData(i).E_DIM)
                        AddInt2XdataArray("Pipe", GlobalVars.PartListData(i).pipe)
                        AddInt2XdataArray("Width", GlobalVars.PartListData(i).width)
                        AddInt2XdataArray("Xoff", GlobalVars.PartListData(i).Xoff)
                        AddInt2XdataArray("Yoff", GlobalVars.PartListData(i).Yoff)
                        AddInt2XdataArray("zoff", GlobalVars.PartListData(i).zoff)
                        AddInt2XdataArray("topCon", GlobalVars.PartListData(i).topCon)
                    Next
                End If
            End If
        Catch ex As Exception
            GlobalFunctions.LogAndPrint(ex)
        End Try

    End Sub

    Public Function XdataForDralavikSupport(SupportGeneratedBy As String) As ResultBuffer
        SetXDataArray(SupportGeneratedBy)
        ' If SetXDataArray logged an error, this buffer holds only the pairs added before the
        ' failure.
        Return New ResultBuffer(xDataArray)
    End Function


    Public Sub ViewDRALAVIKSupportAttributes()
        Dim tv As Object = Nothing
        Dim resBuf As Object = Nothing
        Dim cc As Integer = 1001
        Dim regAPP As Object = appName_Support
        Dim i As Integer = 0
    End Sub


    Public Function GetSupportInfo() As String
        Dim result As String = ""

        Dim tv As Object = Nothing
        Dim resBuf As Object = Nothing
        Dim i As Integer = 0

        Return result
    End Function

#End Region

#Region "xData array builders"

    ' The array starts with the application name (code 1001). Each value follows its name, which
    ' is a string (code 1000), so readers look for the name and take the next item.

    Public Sub initXDataArray4Part()
        ' The name must be registered in the drawing before the XData can be set.
        AddRegAppTableRecord(appName_Part)
        xDataArray = New TypedValue() {New TypedValue(DxfCode.ExtendedDataRegAppName, appName_Part)}
    End Sub

    Public Sub initXDataArray4Support()
        AddRegAppTableRecord(appName_Support)
        xDataArray = New TypedValue() {New TypedValue(DxfCode.ExtendedDataRegAppName, appName_Support)}
    End Sub

    Public Sub AddString2XdataArray(name As String, value As String)
        ' Each call grows the array by two slots. For example, a one-item array (UBound 0) becomes
        ' UBound 2, with the name at index 1 and the value at index 2.
        ReDim Preserve xDataArray(UBound(xDataArray) + 2)
        xDataArray(UBound(xDataArray) - 1) = New TypedValue(DxfCode.ExtendedDataAsciiString, name)
        ' A string value uses the same code as the names, so names and values can be told apart
        ' only by their position.
        xDataArray(UBound(xDataArray)) = New TypedValue(DxfCode.ExtendedDataAsciiString, value)
    End Sub

    Public Sub AddDouble2XdataArray(name As String, value As Double)
        ReDim Preserve xDataArray(UBound(xDataArray) + 2)
        xDataArray(UBound(xDataArray) - 1) = New TypedValue(DxfCode.ExtendedDataAsciiString, name)
        ' Doubles are stored with the real-number code (1040).
        xDataArray(UBound(xDataArray)) = New TypedValue(DxfCode.ExtendedDataReal, value)
    End Sub

    Public Sub AddInt2XdataArray(name As String, value As Integer)
        ReDim Preserve xDataArray(UBound(xDataArray) + 2)
        xDataArray(UBound(xDataArray) - 1) = New TypedValue(DxfCode.ExtendedDataAsciiString, name)
        ' Integers are stored as 32-bit values (code 1071).
        xDataArray(UBound(xDataArray)) = New TypedValue(DxfCode.ExtendedDataInteger32, value)
    End Sub

    Public Sub AddPoint3D2XdataArray(name As String, value As Point3d)
        ReDim Preserve xDataArray(UBound(xDataArray) + 2)
        xDataArray(UBound(xDataArray) - 1) = New TypedValue(DxfCode.ExtendedDataAsciiString, name)
        ' The X-coordinate code (1010) holds all three coordinates of the point as one value.
        xDataArray(UBound(xDataArray)) = New TypedValue(DxfCode.ExtendedDataXCoordinate, value)
    End Sub

#End Region
End Module
