' Places support geometry in an AutoCAD Plant 3D drawing, either as a named group of entities in
' model space or as one block definition inserted as a support object with a port, catalogue
' properties and, when a pipe is selected, a link to that pipe. AddEntitiesAsSupport chooses
' between the two by the UseGroup setting. Both paths pass each part through MakePartBlock, which
' can swap a part entity for a reference to a shared block definition named from the part's XData
' and then applies the part's own turns and offset. The placing and deleting methods each start
' their own transaction and commit only at the end, while internal_MakePartBlock and MakePartBlock
' work inside the caller's transaction, so whatever they add is committed or rolled back with it.
' The remaining functions look up blocks and groups by name and test their XData for the support
' or part application names.
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports DRALAVIK.Velvavex4Plant3D.GlobalVars
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.ProcessPower.ProjectManager
Imports Autodesk.ProcessPower.PnP3dObjects
Imports Autodesk.ProcessPower.PnP3dDataLinks

Module BlockGroup_Utils

    ''' <summary>
    ''' Splits the offset vector into its three components for the overload below, which does all
    ''' the work.
    ''' </summary>
    Friend Sub AddEntityToModelSpace(ByVal db As Database, ByVal CurEntity As Entity, ByVal InsertPoint As Vector3d)
        AddEntityToModelSpace(db, CurEntity, InsertPoint.X, InsertPoint.Y, InsertPoint.Z)
    End Sub

    ''' <summary>
    ''' Turns the part into what internal_MakePartBlock returns, moves it by x, y, z scaled by the
    ''' UnitConverter.MM2AcadUnits factor for this drawing, and appends it to model space in a
    ''' single transaction. CurEntity is disposed on both the success and the failure path, so
    ''' callers must not touch it after this call.
    ''' </summary>
    Friend Sub AddEntityToModelSpace(ByVal db As Database, ByVal CurEntity As Entity, ByVal x As Double, ByVal y As Double, ByVal z As Double)
        Dim tr As Transaction
        Dim blkTbl As BlockTable
        Dim btr As BlockTableRecord
        tr = db.TransactionManager.StartTransaction
        blkTbl = Nothing
        btr = Nothing
        Try
            'lock the document
            ' Access the block table
            blkTbl = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            ' Writing to model space from outside a command context needs the active document
            ' locked; the lock is released at End Using, after Commit has run.
            Using Application.DocumentManager.MdiActiveDocument.LockDocument
                ' Access the Block table record for model space
                btr = tr.GetObject(blkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim EntityToAdd As Entity
                ' Gives back either CurEntity itself or a new block reference at the origin whose
                ' definition holds CurEntity, depending on PartAsBlock and on whether the part has
                ' XData.
                EntityToAdd = internal_MakePartBlock(CurEntity, db, tr)
                Dim inverseUnits As Double
                inverseUnits = UnitConverter.MM2AcadUnits(db)
                x *= inverseUnits
                y *= inverseUnits
                z *= inverseUnits
                ' The move comes after the block conversion, so a new block definition keeps the
                ' part at its origin and only the reference carries the position.
                TransformObjFuncs.MoveObject(EntityToAdd, x, y, z)
                ' Append entity to the database
                btr.AppendEntity(EntityToAdd)
                tr.AddNewlyCreatedDBObject(EntityToAdd, True)
                tr.Commit()
                CurEntity.Dispose()
                EntityToAdd.Dispose()
            End Using
        Catch ex As System.Exception
            ' Abort discards the model space change together with any block definition
            ' internal_MakePartBlock added in this transaction.
            tr.Abort()
            GlobalFunctions.ShowExceptionMessage(ex)
            CurEntity.Dispose()
            Return
        Finally
            tr.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Logs the call and passes everything on unchanged, to the group writer when UseGroup is set.
    ''' </summary>
    Friend Sub AddEntitiesAsSupport(ByVal db As Database, ByVal SupportName As String, ByVal SupportParts() As DralavikSupportClasses_V19.L3DfileFuncs.PartStructure, _
    ByVal InsertPosition As Point3d, ByVal RotZangle As Double, ByVal SupportGeneratedBy As String)
        LogAndPrint(" Sub AddEntitiesAsSupport ")
        ' The name passed in becomes the group name in the group branch and the block definition
        ' name in the block branch.
        If My.VelvavexAcadPlugInSettings.UseGroup Then
            AddEntitiesAsSupportGroup(db, SupportName, SupportParts, InsertPosition, RotZangle, SupportGeneratedBy)
        Else
            AddEntitiesAsSupportBlock(db, SupportName, SupportParts, InsertPosition, RotZangle, SupportGeneratedBy)
        End If
    End Sub

    ''' <summary>
    ''' Places every part in model space, turned by Zangle (degrees) about Z and moved to
    ''' InsertPosition, and joins them in a group of this name carrying the DRALAVIK_SUPPORT XData.
    ''' Errors abort it all and only show a message.
    ''' </summary>
    Private Sub AddEntitiesAsSupportGroup(ByVal db As Database, ByVal GroupName As String, ByVal Parts() As DralavikSupportClasses_V19.L3DfileFuncs.PartStructure, ByVal _
    InsertPosition As Point3d, ByVal Zangle As Double, ByVal SupportGeneratedBy As String)
        Dim myT As Transaction = db.TransactionManager.StartTransaction()
        Try
            Dim blkTbl As BlockTable = myT.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim CurrentSpace As BlockTableRecord = myT.GetObject(blkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim group_dict As DBDictionary = myT.GetObject(db.GroupDictionaryId, OpenMode.ForWrite)
            Dim grp As New Group
            ' The group is registered under GroupName before any entity exists; it stays only if
            ' the transaction reaches Commit.
            group_dict.SetAt(GroupName, grp)
            myT.AddNewlyCreatedDBObject(grp, True)
            ' In the matrix product the right factor acts first: each part is turned about the
            ' world Z axis through the origin, then shifted to InsertPosition. With Zangle 90 and
            ' InsertPosition (1000,0,0), a part point at (100,0,0) ends at (1000,100,0).
            Dim ToSupport As Matrix3d = Matrix3d.Displacement(InsertPosition.GetAsVector) * Matrix3d.Rotation(Zangle * Piover180, Vector3d.ZAxis, Point3d.Origin)
            For Each part As DralavikSupportClasses_V19.L3DfileFuncs.PartStructure In Parts
                ' MakePartBlock has already applied the part's own flips, turns and offset, so
                ' ToSupport moves the assembled support as a whole.
                Dim curEntity As Entity = MakePartBlock(part, db, myT)
                curEntity.TransformBy(ToSupport)
                ' AppendEntity returns the new ObjectId, which is what the group stores.
                grp.Append(CurrentSpace.AppendEntity(curEntity))
                myT.AddNewlyCreatedDBObject(curEntity, True)
            Next
            ' The marker XData goes on the group, and that is where IsDralavikSupport looks
            ' whenever a group of this name exists.
            grp.XData = xDataFuncs.XdataForDralavikSupport(SupportGeneratedBy)
            myT.Commit()
        Catch ex As System.Exception
            myT.Abort()
            ShowExceptionMessage(ex)
        Finally
            myT.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Builds one block definition from all parts and places it as an DRALAVIK_Support with one
    ''' port. It writes the catalogue properties and, if a pipe is selected, connects the support to
    ''' that pipe and its line groups. Everything runs in a single transaction. Errors outside the
    ''' pipe step abort it all and only show a message.
    ''' </summary>
    Private Sub AddEntitiesAsSupportBlock(ByVal db As Database, ByVal BlockName As String, ByVal Parts() As DralavikSupportClasses_V19.L3DfileFuncs.PartStructure, ByVal _
    InsertPosition As Point3d, ByVal Zangle As Double, ByVal SupportGeneratedBy As String)
        LogAndPrint(" Sub AddEntitiesAsSupportBlock (1)")
        Dim myId As ObjectId
        Dim tm As TransactionManager = db.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()
        Dim pipePortName As String, Pipename As String, supportPortName As String
        Pipename = BlockName
        ' The block name doubles as the pipe name: a block named S12 gives the support port
        ' Route_S12 and the pipe port S12.
        supportPortName = "Route_" & Pipename
        pipePortName = "" & Pipename

        Try
            ' Add the AcPp3d AppName to the table
            Using regTable As RegAppTable = myT.GetObject(db.RegAppTableId, _
                                                     OpenMode.ForWrite)

                ' XData under an application name can only be stored once that name is in the
                ' RegApp table; the Has check keeps the record from being added twice.
                If Not regTable.Has("AcPp3d") Then
                    Using myRegAppTableRecord As New RegAppTableRecord
                        myRegAppTableRecord.Name = "AcPp3d"
                        regTable.Add(myRegAppTableRecord)
                        myT.AddNewlyCreatedDBObject(myRegAppTableRecord, True)
                    End Using
                End If
            End Using

            'Creating a new block to be inserted. 
            Using myBlock As New BlockTableRecord

                ' The definition's origin is the world origin, so sup.Position alone decides where
                ' the support lands.
                myBlock.Name = BlockName
                myBlock.Origin = Point3d.Origin
                Dim curEntity As Entity
                For Each part As DralavikSupportClasses_V19.L3DfileFuncs.PartStructure In Parts
                    ' Here the parts go into the new block definition rather than model space, so
                    ' their MakePartBlock offsets are relative to the block origin.
                    curEntity = MakePartBlock(part, db, myT)
                    myBlock.AppendEntity(curEntity)
                Next
                ' IsBlockDralavikSupport later checks this block's XData for the application name
                ' DRALAVIK_SUPPORT.
                myBlock.XData = xDataFuncs.XdataForDralavikSupport(SupportGeneratedBy)
                ' Open teh blocktable
                Using blkTbl As BlockTable = myT.GetObject(db.BlockTableId, OpenMode.ForWrite)
                    Dim btrId As ObjectId
                    ' The open flags admit erased records; a match of either kind only shows an
                    ' alert and does not stop the Add below.
                    For Each btrId In blkTbl
                        Using btr As BlockTableRecord = myT.GetObject(btrId, OpenMode.ForRead, True, True)
                            If btr.Name = BlockName Then
                                If btr.IsErased Then
                                    Application.ShowAlertDialog(String.Format("Erased Block with Name '{0}' found !", BlockName))
                                Else
                                    Application.ShowAlertDialog(String.Format("Block with Name '{0}' found !", BlockName))
                                End If
                            End If
                        End Using
                    Next

                    'Add the new block To the block table
                    myId = blkTbl.Add(myBlock)
                    myT.AddNewlyCreatedDBObject(myBlock, True)
                    ' After this loop the caller's Parts array holds disposed entities and cannot
                    ' be placed a second time.
                    For Each part As DralavikSupportClasses_V19.L3DfileFuncs.PartStructure In Parts
                        part.Obj.Dispose()
                    Next
                    ' sup refers to the new definition through SymbolId; Rotation takes Zangle
                    ' scaled by Piover180, the same factor the group path uses.
                    Dim sup As New SupportClasses.DRALAVIK_Support
                    sup.SymbolId = myId
                    sup.Position = InsertPosition
                    sup.Rotation = Zangle * Piover180

                    Dim dirVec As Vector3d
                    ' Without a selected pipe the port points along Z; with one it follows the
                    ' pipe's unit direction from start to end, so a pipe from (0,0,0) to
                    ' (2000,0,0) gives (1,0,0).
                    If SelectedPipeOid = Nothing Then
                        dirVec = Vector3d.ZAxis
                        ' In this case it could be Vector3d.XAxis one pipie will be selected by user on the CircuitUnderPressure-pencil-button
                        Dim KaPoint As Point3d = New Point3d(1, 0, 0)
                    Else
                        Using pipe As Pipe = myT.GetObject(SelectedPipeOid, OpenMode.ForRead)
                            dirVec = (pipe.EndPoint - pipe.StartPoint).GetNormal
                        End Using
                    End If

                    'add the port to blockreference
                    Dim newPort As Port = New Port
                    ' The port sits exactly at InsertPosition; the later connection test compares
                    ' this position and direction with the pipe port built from it.
                    With newPort
                        .Name = supportPortName
                        .IsDynamic = False
                        .IsSymbolic = False
                        .Position = InsertPosition
                        .Direction = dirVec
                    End With

                    sup.AddPort(newPort)
                    ' From here myId is the support entity rather than the block definition, and
                    ' both the data link row and the connection pair below use that id.
                    Using CurrentSpace As BlockTableRecord = myT.GetObject(blkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                        myId = CurrentSpace.AppendEntity(sup)
                    End Using
                    myT.AddNewlyCreatedDBObject(sup, True)

                    'CHECK IF THE PIPINGCLASS EXISTS OR CREATE ONE:
                    Dim pPlant As Autodesk.ProcessPower.ProjectManager.PlantProject = Autodesk.ProcessPower.PlantInstance.PlantApplication.CurrentProject
                    ' Writing properties needs a current plant project with a Piping data links
                    ' manager; a missing one throws, which aborts the transaction and so also
                    ' removes the new block and support.
                    If Not (pPlant Is Nothing) Then
                        Dim pDLMSupport As Autodesk.ProcessPower.DataLinks.DataLinksManager = pPlant.ProjectParts("Piping").DataLinksManager
                        If Not (pDLMSupport Is Nothing) Then
                            Dim projectName As String = String.Empty
                            Dim acadProjectName As String = String.Empty
                            Dim DwgStatus As DwgProject = PnPProjectUtils.DoesCurrentDwgBelongtoCurrentProject(projectName, acadProjectName)

                            ' Properties can only be linked when the drawing belongs to the
                            ' current project; any other status throws and rolls back everything.
                            If Not (DwgStatus = DwgProject.Current) Then
                                Throw New System.Exception(My.Resources.TheCurrentDwgFilesIsnTPartOfTheCurrentPlan)
                            Else
                                'already sure, that the DwgFile is a Part of the current Plant3d-Project
                            End If

                            Dim CreateRowIdStatus As Integer

                            ' Names and Values are filled pairwise, each name next to its value,
                            ' so both lists must keep the same order and length.
                            Dim Names As New System.Collections.Specialized.StringCollection
                            Dim Values As New System.Collections.Specialized.StringCollection

                            Names.Add("ShortDescription")
                            Values.Add("DRALAVIK Support")
                            Names.Add("PartFamilyLongDesc")
                            Values.Add("DRALAVIK Support Chain: " & Supportdata.Hangermark)
                            ' The value for this name, the joined type list, is added only after
                            ' the loop below; no other Values.Add may come in between.
                            Names.Add("PartSizeLongDesc")

                            Dim typeList As String = ""
                            Dim maxPipeOD As Double = 0
                            Dim i As Integer
                            Dim SKey As String = "SUPP"

                            ' With an empty PartListData, typeList stays empty, maxPipeOD stays 0
                            ' and SKey stays SUPP.
                            If PartListData.Length > 0 Then

                                typeList = PartListData(PartListData.GetLowerBound(0)).typ

                                ' Every type is joined into typeList with "; ". SKey starts as
                                ' SUPP, a type starting with "49" turns it into CLMP, and one
                                ' starting with 1 or 2 turns it into SPRG even after CLMP. For
                                ' types 4901, 4902 and 2100 this gives "4901; 4902; 2100" and
                                ' SPRG.
                                For i = PartListData.GetLowerBound(0) To PartListData.GetUpperBound(0)
                                    If i > PartListData.GetLowerBound(0) Then typeList = typeList & "; " & PartListData(i).typ
                                    'save the max PipeOD for component
                                    If (PartListData(i).pipe > maxPipeOD) Then maxPipeOD = PartListData(i).pipe
                                    'SKey for ISODef
                                    'check if there is any clamp ("49...")
                                    Dim typ As String = PartListData(i).typ.Substring(0, 2)
                                    ' Each typ needs at least two characters, since Substring(0,
                                    ' 2) throws otherwise and that aborts the whole placement.
                                    Dim second As String = typ.Substring(0, 1)
                                    If typ = "49" And SKey = "SUPP" Then SKey = "CLMP"
                                    If second = "1" Or second = "2" Then SKey = "SPRG"
                                Next

                            End If

                            Values.Add(typeList)
                            Names.Add("PartSubType")
                            Values.Add("CUSTOM")
                            Names.Add("PortName")
                            Values.Add("S1")
                            Names.Add("NominalDiameter")
                            ' NominalDiameter and MatchingPipeOD both carry the largest pipe value
                            ' in the part list, for example 60.3 for parts with 48.3 and 60.3.
                            Values.Add(maxPipeOD.ToString)
                            Names.Add("NominalUnit")
                            Values.Add("mm")
                            Names.Add("LengthUnit")
                            Values.Add("mm")
                            Names.Add("EndType")
                            Values.Add("SUPPORT")
                            Names.Add("MatchingPipeOD")
                            Values.Add(maxPipeOD.ToString)
                            Names.Add("PartFamilyId")
                            ' Fresh GUIDs give each placed support its own part family and size
                            ' record ids.
                            Values.Add(System.Guid.NewGuid().ToString)
                            Names.Add("SizeRecordId")
                            Values.Add(System.Guid.NewGuid().ToString)
                            Names.Add("ContentGeometryTemplate")
                            Values.Add("CUSTOM")
                            ' GeometryTemplate: K Kabel, P Pipe, V Variable Length, I Instruments
                            ' Catalog, CatalogPart, ContentDescriptionBase, ContentParamList, ContentServicesBlock not used.
                            ' could be defined and filled in "CreateSupport" and the adapted in "VelvavexAutoPipeClass"

                            Dim holdSymbolDef As String = String.Format("TYPE=SUPPORT,SKEY={0}", SKey)
                            ' here we could define a symbol, but have to use "SetPrefValue"
                            'http://usa.autodesk.com/adsk/servlet/item?siteID=123112&id=11537639&linkID=9240618#text801
                            Names.Add("ContentIsoSymbolDefinition")
                            ' The value reads TYPE=SUPPORT,SKEY= followed by the key found above,
                            ' e.g. TYPE=SUPPORT,SKEY=SPRG when a spring part is present.
                            Values.Add(holdSymbolDef)

                            ' The properties are attached to the support entity under the Support
                            ' class name.
                            CreateRowIdStatus = pDLMSupport.CreateLinkSetProperties(myId, "Support", Names, Values)

                        Else
                            Throw New System.Exception(My.Resources.CanTAccessDataLinkManagerForPipingDataNotS)
                        End If

                    Else
                        Throw New System.Exception(My.Resources.CanTAccessPlantManagerPlantProjectDataNotS)
                    End If

                    ' This step has its own Catch, which only shows the message, so Commit below
                    ' still runs and the support stays even if the pipe connection or line group
                    ' relation was not made.
                    If SelectedPipeOid <> Nothing Then ' In this case it could be a script-generated support "Cable Chains" or "MampleEdge"
                        ' One pipie will be selected by user on the CircuitUnderPressure-pencil-button
                        Try

                            Dim supportPort As Port = Nothing
                            Dim supportPorts As PortCollection = Nothing
                            supportPorts = sup.GetPorts(PortType.AllFlags)
                            ' Takes the port whose name starts with Route_, ignoring case; if
                            ' several match, the last one wins.
                            For Each ThePort As Port In supportPorts
                                If Left(ThePort.Name, "Route_".Length).ToUpper = "Route_".ToUpper Then
                                    supportPort = ThePort
                                End If
                            Next
                            ' Without a Route_ port the support is neither connected to the pipe
                            ' nor related to its line groups.
                            If supportPort IsNot Nothing Then
                                'Rohr abrufen
                                Dim myPipe As Pipe = myT.GetObject(SelectedPipeOid, OpenMode.ForWrite)

                                ' The pipe port mirrors the support port: same position, opposite
                                ' direction, so the two face each other.
                                Dim newPortnPipe As Port = New Port
                                With newPortnPipe
                                    .Name = pipePortName
                                    .IsDynamic = True
                                    .Position = New Point3d(supportPort.Position.X, supportPort.Position.Y, supportPort.Position.Z)     'startpoint
                                    .Direction = -1 * supportPort.Direction 'MoveVector
                                End With

                                'add the port to pipe
                                myPipe.AddPort(newPortnPipe)
                                ' The pipe goes back to read mode once its port is added; the
                                ' change itself is still held by the open transaction.
                                myPipe.DowngradeOpen()

                                Dim newPair As New Pair
                                newPair.Port = newPortnPipe
                                newPair.ObjectId = myPipe.ObjectId

                                'noch einen id für das Element selbst beschaffen:

                                Dim secondPair As New Pair
                                secondPair.Port = supportPort
                                secondPair.ObjectId = myId


                                ' Connect runs only when both ports share a point and face
                                ' opposite ways, which the pipe port built from the support port
                                ' meets by construction.
                                If secondPair.Port.Position.Equals(newPair.Port.Position) And secondPair.Port.Direction = -1 * newPair.Port.Direction Then


                                    Dim myConnectionManager As New ConnectionManager


                                    myConnectionManager.Connect(newPair, secondPair)
                                End If

                                Dim curPlant As Autodesk.ProcessPower.ProjectManager.PlantProject = Autodesk.ProcessPower.PlantInstance.PlantApplication.CurrentProject
                                Dim PipingProject As Autodesk.ProcessPower.P3dProjectParts.PipingProject = curPlant.ProjectParts("Piping")
                                Dim dlm As Autodesk.ProcessPower.DataLinks.DataLinksManager = PipingProject.DataLinksManager
                                Dim myed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                                ' The Piping data links manager maps drawing objects to row ids,
                                ' and line group membership is stored as relations between those
                                ' rows.
                                Dim SupDLM As Autodesk.ProcessPower.PnP3dDataLinks.DataLinksManager3d = PipingProject.DataLinksManager3d
                                'Hier steht beschrieben wie man die Beziehung zwischen 2 Objekten über die rowId's und dem DataLinksManager herstellt:
                                'http://knowledge.autodesk.com/support/autocad-plant-3d/learn-explore/caas/CloudHelp/cloudhelp/2014/ENU/Plant3D/files/GUID-8D88B968-4977-4NDF12S1-F-F14674C3974A-htm.html
                                'http://download.autodesk.com/us/aces/Acetutor_files/Plant3DWhatsNewDataModel.pdf
                                ' retrieve row Id of the pipe
                                Dim selectedPipeRowId As Integer = dlm.FindAcPpRowId(myPipe.ObjectId)

                                'retrieve all related rows from pipe to Loop.
                                Dim row As Autodesk.ProcessPower.DataObjects.PnPRowIdArray = dlm.GetRelatedRowIds(
                                                        "P3dLineGroupPartRelationship", "Part", selectedPipeRowId, "LineGroup")
                                'row could be one or many LinegroupIds
                                If row Is Nothing OrElse row.Count = 0 Then
                                    ' A pipe without a line group leaves the support unrelated;
                                    ' only this message is written.
                                    myed.WriteMessage(vbCrLf & "No LineGroup relation to pipe defined!")
                                Else

                                    For Each item As Integer In row
                                        ' The support's row is the one CreateLinkSetProperties
                                        ' made for the same object; it is related to every line
                                        ' group of the pipe, so a pipe in two line groups gives
                                        ' two relations.
                                        Dim MgPartRowId As Integer = dlm.FindAcPpRowId(sup.ObjectId)

                                        'Relate the Support to the PartGroup.
                                        dlm.Relate("P3dLineGroupPartRelationship", "LineGroup", item, "Part", MgPartRowId)
                                    Next
                                End If

                                myPipe.Dispose()

                            End If


                        Catch ex As System.Exception
                            ShowExceptionMessage(ex)
                        End Try
                    End If
                End Using

                LogAndPrint(" Sub AddEntitiesAsSupportBlock (2)")

                ' Reached only when every step outside the pipe Try succeeded; block, support,
                ' port, properties and any pipe link become permanent together.
                myT.Commit()

            End Using

        Catch ex As System.Exception
            ' Abort undoes this transaction's database changes, including any part block
            ' definitions MakePartBlock added.
            myT.Abort()
            LogAndPrint(" Sub AddEntitiesAsSupportBlock (3)")
            ShowExceptionMessage(ex)
        Finally
            myT.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns Part unchanged when PartAsBlock is off or Part has no XData. Otherwise it puts Part
    ''' into a block definition named from its XData, or reuses an existing part block of that name,
    ''' and returns a new block reference to it at the origin. Everything added joins the caller's
    ''' transaction tr. On any error it shows a message and returns Nothing instead of throwing.
    ''' </summary>
    Friend Function internal_MakePartBlock(ByVal Part As Entity, ByVal db As Database, ByVal tr As Transaction) As Entity
        LogAndPrint("Function MakePartBlock (b) (1)")
        ' Without XData there is nothing to name a block by, so the part is used as it is.
        If My.VelvavexAcadPlugInSettings.PartAsBlock = False Or Part.XData Is Nothing Then
            internal_MakePartBlock = Part
        Else

            Dim PartNo As String = Nothing
            Dim TypeName As String = Nothing
            Dim E As Double = 0
            Dim L As Double = 0
            Dim BP As Double = 0
            Try
                Dim rbb As ResultBufferEnumerator = Part.XData.GetEnumerator
                PartNo = ""
                E = 0
                L = 0
                BP = 0
                TypeName = ""
                ' XData is read as key/value pairs: a string PartNo, Edim, Ldim or BlockPos is
                ' followed by its value, which the inner MoveNext steps to. Other strings are
                ' ignored. Dimensions are stored as absolute values, so an Edim of -12.5 still
                ' gives E12.5.
                While rbb.MoveNext
                    If rbb.Current.TypeCode = DxfCode.ExtendedDataAsciiString Then
                        If rbb.Current.Value = "PartNo" Then
                            rbb.MoveNext()
                            PartNo = rbb.Current.Value
                        ElseIf rbb.Current.Value = "Edim" Then
                            rbb.MoveNext()
                            E = Math.Abs(rbb.Current.Value)
                        ElseIf rbb.Current.Value = "Ldim" Then
                            rbb.MoveNext()
                            L = Math.Abs(rbb.Current.Value)
                        ElseIf rbb.Current.Value = "BlockPos" Then
                            rbb.MoveNext()
                            BP = Math.Abs(rbb.Current.Value)
                        End If
                    End If

                End While

                ' A dimension of 0 is left out of the name. PartNo 4901 with E 12.5, L 300 and BP
                ' 0 gives "DRALAVIK_4901_E12.5_L300", which MakeBlockNameValid turns into
                ' "DRALAVIK_4901_E12_5_L300".
                TypeName = "DRALAVIK_" & PartNo

                If (E <> 0D) Then
                    TypeName &= "_E" & E.ToString
                End If

                If (L <> 0D) Then
                    TypeName &= "_L" & L.ToString
                End If

                If (BP <> 0D) Then
                    TypeName &= "_BP" & BP.ToString
                End If

                ' The 32-character cut means two parts whose names differ only after the 32nd
                ' character share one block definition.
                MakeBlockNameValid(TypeName)
                Dim Id As ObjectId
                Using myblktbl As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForWrite)
                    ' A new name gets a new definition holding Part itself; Part is moved to layer
                    ' 0 so inside the block it takes on the reference's layer.
                    If myblktbl.Has(TypeName) = False Then
                        Using blkTableRecord As BlockTableRecord = New BlockTableRecord
                            blkTableRecord.Name = TypeName
                            blkTableRecord.Origin = Point3d.Origin
                            Try

                                ' A failing layer change is only logged and does not stop the
                                ' block from being built.
                                Part.Layer = "0"
                            Catch ex As System.Exception
                                LogAndPrint("Layer of part can't be set !" & ControlChars.Lf & ex.Message & ControlChars.Lf & ex.ToString)
                            End Try
                            ' The definition takes the part's XData, so a later call with the same
                            ' name can test it with IsBlockDralavikPart.
                            blkTableRecord.XData = Part.XData
                            blkTableRecord.AppendEntity(Part)
                            Id = myblktbl.Add(blkTableRecord)
                        End Using
                    Else
                        Id = Nothing
                        ' The search also covers erased records: the first record of this name is
                        ' taken, and a later live one replaces it and ends the search. If only
                        ' erased records match, Id stays erased and the branch below builds a
                        ' fresh definition.
                        For Each ObjId As ObjectId In myblktbl.IncludingErased
                            Dim blkTableRecord As BlockTableRecord = tr.GetObject(ObjId, OpenMode.ForRead, True)
                            If blkTableRecord.Name = TypeName Then
                                If Id = Nothing Then
                                    Id = ObjId
                                ElseIf ObjId.IsErased = False Then
                                    Id = blkTableRecord.ObjectId
                                    Exit For
                                End If
                            End If
                        Next

                        ' An erased definition cannot be reused, so a new one with the same name
                        ' is added.
                        If (Id.IsErased) Then
                            Using blkTableRecord As BlockTableRecord = New BlockTableRecord
                                blkTableRecord.Name = TypeName
                                blkTableRecord.Origin = Point3d.Origin
                                Try
                                    Part.Layer = "0"
                                Catch ex As System.Exception
                                    LogAndPrint("Layer of part can't be set !" & ControlChars.Lf & ex.Message & ControlChars.Lf & ex.ToString)
                                End Try
                                blkTableRecord.XData = Part.XData
                                blkTableRecord.AppendEntity(Part)
                                Id = myblktbl.Add(blkTableRecord)
                            End Using
                        Else
                            ' An existing live block with this name is reused only if its XData
                            ' carries DRALAVIK_PART. Any other block makes this throw, so the
                            ' function returns Nothing.
                            If Not IsBlockDralavikPart(tr.GetObject(Id, OpenMode.ForWrite)) Then
                                Throw New ApplicationException(My.Resources.BlockWithTheSameNameAlreadyInTheDatabaseAn)
                            End If
                        End If

                    End If

                    myblktbl.Dispose()
                    ' The reference sits at the origin with no rotation; callers move or transform
                    ' it afterwards.
                    internal_MakePartBlock = New BlockReference(Point3d.Origin, Id)
                    Try
                        ' UseGroup is the same setting AddEntitiesAsSupport reads; in the group
                        ' path the reference lands in model space and gets the support layer,
                        ' otherwise layer 0 lets the enclosing support block reference decide.
                        If My.VelvavexAcadPlugInSettings.UseGroup Then
                            internal_MakePartBlock.Layer = My.VelvavexAcadPlugInSettings.Layer_Support
                        Else
                            internal_MakePartBlock.Layer = "0"
                        End If
                    Catch ex As System.Exception
                        LogAndPrint("Layer of block reference can't be set !" & ControlChars.Lf & ex.Message & ControlChars.Lf & ex.ToString)
                    End Try

                End Using

                LogAndPrint("Function MakePartBlock (b) (2)")
            Catch ex As System.Exception
                LogAndPrint("Function MakePartBlock (b) (3)")
                ShowExceptionMessage(ex)
                ' Every failure, including a name clash with a block that is not a part block,
                ' ends here: the message is shown and Nothing is returned.
                internal_MakePartBlock = Nothing
            End Try
        End If
        LogAndPrint("Function MakePartBlock (b) (4)")
        Return internal_MakePartBlock
    End Function

    ''' <summary>
    ''' Builds the entity through internal_MakePartBlock, then applies the part's placement in fixed
    ''' order: a quarter turn about Z if Dreh90, a half turn about X if Kipp, and last the shift by
    ''' Pos. Because the shift comes last, Pos itself is never rotated.
    ''' </summary>
    Friend Function MakePartBlock(ByVal PartDef As DralavikSupportClasses_V19.L3DfileFuncs.PartStructure, ByVal db As Database, ByVal tr As Transaction) As Entity
        LogAndPrint("Function MakePartBlock (a) (1)")
        Dim x As Entity = internal_MakePartBlock(PartDef.Obj, db, tr)

        If (PartDef.Dreh90) Then
            TransformObjFuncs.RotateObjectAboutZ(x, PI / 2)
        End If
        If (PartDef.Kipp) Then
            TransformObjFuncs.RotateObjectAboutX(x, PI)
        End If
        x.TransformBy(Matrix3d.Displacement(PartDef.Pos.GetAsVector))
        LogAndPrint("Function MakePartBlock (a) (2)")
        Return x

    End Function

    ''' <summary>
    ''' Returns the live block table record named BlockName from the working database, or Nothing;
    ''' erased records of that name are only logged. The transaction that opened the record is
    ''' already committed on return, so callers use the result only as a presence test, as
    ''' BlockExist does.
    ''' </summary>
    Friend Function GetBlock(ByVal BlockName As String) As DBObject
        Dim retval As DBObject = Nothing

        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            Try
                Using myblktbl As BlockTable = CType(tr.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForWrite), BlockTable)
                    If myblktbl.Has(BlockName) Then
                        For Each id As ObjectId In myblktbl
                            ' The open flags admit erased records, so the loop meets them too and
                            ' leaves them out of retval.
                            Dim btr As BlockTableRecord = tr.GetObject(id, OpenMode.ForRead, True, True)
                            If btr.Name = BlockName Then
                                If id.IsErased = True Then
                                    LogAndPrint(">>>>>>>>>>>>> Gelöschten Block " & BlockName & " gefunden ! <<<<<<<<<<<<<")
                                Else
                                    LogAndPrint(">>>>>>>>>>>>> Nicht gelöschten Block " & BlockName & " gefunden ! <<<<<<<<<<<<<<<<<<")
                                    retval = btr
                                End If
                            End If
                        Next
                    End If

                    tr.Commit()
                    myblktbl.Dispose()
                End Using
            Catch ex As System.Exception
                tr.Abort()
                ShowExceptionMessage(ex)
            End Try
        End Using
        Return retval
    End Function

    ''' <summary>
    ''' Erases the group named GroupName and every entity in it from the working database. There is
    ''' no Catch: any error reaches the caller, and Finally disposes the uncommitted transaction, so
    ''' nothing is erased.
    ''' </summary>
    Friend Sub DeleteGroup(ByVal GroupName As String)
        ' Access the Block table
        Dim blkTbl As BlockTable
        Dim myT As Transaction
        Dim tm As TransactionManager = HostApplicationServices.WorkingDatabase.TransactionManager
        myT = tm.StartTransaction()
        blkTbl = myT.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForRead)
        Try

            'Opening the groupdictionary
            Dim group_dict As DBDictionary = tm.GetObject(HostApplicationServices.WorkingDatabase.GroupDictionaryId, OpenMode.ForWrite, True)
            Dim GroupId As ObjectId = group_dict.GetAt(GroupName)

            'Opening the group
            Dim grp As Group = tm.GetObject(GroupId, OpenMode.ForWrite, False)

            'Getting the object id of associated entities
            Dim idArray As ObjectId() = grp.GetAllEntityIds()

            For Each myId As ObjectId In idArray
                Dim eObj As DBObject = tm.GetObject(myId, OpenMode.ForWrite, True)
                ' Each entity is taken out of the group before it is erased, and the emptied group
                ' is erased last.
                grp.Remove(myId)
                Dim groupEntity As Entity = myT.GetObject(myId, OpenMode.ForWrite)

                groupEntity.Erase()
            Next

            grp.Erase()

            myT.Commit()

        Finally
            myT.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' True only for a live block of this name, since GetBlock leaves erased ones out.
    ''' </summary>
    Friend Function BlockExist(ByVal BlockName As String) As Boolean

        Return GetBlock(BlockName) IsNot Nothing
    End Function

    ''' <summary>
    ''' Erases every live definition named BlockName together with its references, then purges the
    ''' collected ids. A definition with more than one reference throws, which aborts the whole
    ''' deletion with a message and leaves the block for manual checking.
    ''' </summary>
    Friend Sub DeleteBlock(ByVal BlockName As String)

        ' Access the Block table
        Using tm As TransactionManager = HostApplicationServices.WorkingDatabase.TransactionManager
            Using myT As Transaction = tm.StartTransaction()
                Try
                    Dim blkTbl As BlockTable = myT.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForRead)
                    If blkTbl.Has(BlockName) Then
                        Dim nr1 As Integer
                        Dim nr2 As Integer
                        Dim deleteList As ObjectIdCollection = New ObjectIdCollection
                        ' Ids of every record with this name go into deleteList, erased or not, so
                        ' Purge sees them all.
                        For Each btrId As ObjectId In blkTbl
                            Dim btr As BlockTableRecord = myT.GetObject(btrId, OpenMode.ForRead)
                            If btr.Name = BlockName Then
                                deleteList.Add(btrId)
                                If btr.IsErased = False Then
                                    Using idc As ObjectIdCollection = btr.GetBlockReferenceIds(True, True)
                                        ' Zero or one reference passes; two or more raise the
                                        ' exception before anything is erased.
                                        If (idc.Count) > 1 Then
                                            Throw New System.Exception(String.Format(My.Resources.MoreThanOneBlockReferenceForSupportBlockX0, BlockName) & vbCrLf & My.Resources.PleaseCheckManually)
                                        End If
                                        'Aufräumen: alle braucht man nicht mehr, 26.8.2014
                                        For Each id As ObjectId In idc
                                            Using ent As Entity = myT.GetObject(id, OpenMode.ForWrite)
                                                ent.Erase(True)
                                            End Using
                                        Next
                                    End Using
                                    ' The record was opened for read, so it is upgraded for Erase
                                    ' and downgraded again afterwards.
                                    btr.UpgradeOpen()
                                    btr.Erase(True)
                                    btr.DowngradeOpen()
                                End If
                            End If
                        Next
                        blkTbl.Dispose()
                        nr1 = deleteList.Count
                        ' Purge removes from deleteList each id that is still referenced and so
                        ' cannot be purged. With two records collected and one still in use, nr1
                        ' is 2 and nr2 is 1, and the alert appears.
                        HostApplicationServices.WorkingDatabase.Purge(deleteList)
                        nr2 = deleteList.Count
                        If nr1 <> nr2 Then
                            Application.ShowAlertDialog(String.Format(My.Resources.SomeBlocksWithNameX0WillNotBeDeleted, BlockName))
                        End If
                    End If
                    myT.Commit()

                Catch ex As System.Exception
                    myT.Abort()
                    ShowExceptionMessage(ex)
                    Return
                End Try
            End Using
        End Using

    End Sub

    Friend Function BlockOrGroupExists(ByVal Name As String) As Boolean
        ' A live block is checked first; a group of the same name also counts.
        Return BlockExist(Name) OrElse GetGroup(Name) IsNot Nothing
    End Function

    ''' <summary>
    ''' A group of this name is checked for the application name DRALAVIK_SUPPORT in its XData,
    ''' otherwise the block of this name.
    ''' </summary>
    Friend Function IsDralavikSupport(ByVal SupportName As String) As Boolean
        Dim grp As DBObject = GetGroup(SupportName)
        If grp Is Nothing Then Return IsBlockDralavikSupport(SupportName)
        ' Once a group of this name exists, only its XData decides; a group without XData gives
        ' False and the block is not consulted.
        If grp.XData IsNot Nothing Then
            For Each x As TypedValue In grp.XData
                If x.TypeCode = DxfCode.ExtendedDataRegAppName AndAlso x.Value.ToString = xDataFuncs.appName_Support Then Return True
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' The group of this name in the group dictionary, or Nothing.
    ''' </summary>
    Friend Function GetGroup(ByVal GroupName As String) As DBObject
        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            Dim group_dict As DBDictionary = tr.GetObject(HostApplicationServices.WorkingDatabase.GroupDictionaryId, OpenMode.ForRead)
            GetGroup = Nothing
            ' The group is opened in this transaction, which is committed before return; callers
            ' in this module only read its XData or test it for Nothing.
            If group_dict.Contains(GroupName) Then GetGroup = tr.GetObject(group_dict.GetAt(GroupName), OpenMode.ForRead)
            tr.Commit()
        End Using
    End Function


    ''' <summary>
    ''' True when the named block's XData has the application name DRALAVIK_SUPPORT under code 1001.
    ''' A missing block or an error gives False.
    ''' </summary>
    Friend Function IsBlockDralavikSupport(ByVal BlockName As String) As Boolean
        LogAndPrint("Checking if block is a DRALAVIK support")

        Dim retval As Boolean = False


        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()

            Try

                Using myblktbl As BlockTable = CType(tr.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForWrite), BlockTable)
                    If myblktbl.Has(BlockName) Then
                        Dim btr As BlockTableRecord = tr.GetObject(myblktbl(BlockName), OpenMode.ForRead, True, True)
                        Dim rb As ResultBuffer = btr.XData
                        If Not rb Is Nothing Then
                            Dim rbb As ResultBufferEnumerator = rb.GetEnumerator
                            Dim x As TypedValue
                            ' Every item is logged and the loop does not stop at a match, so
                            ' retval stays True once set.
                            While rbb.MoveNext
                                x = rbb.Current
                                Dim a As Short = x.TypeCode
                                Dim b As Object = x.Value
                                LogAndPrint("TypedVale [" & a.ToString & ", " & b.ToString & "]")
                                If a = DxfCode.ExtendedDataRegAppName Then
                                    'code 1001 and string value: application name
                                    If b.ToString = xDataFuncs.appName_Support Then
                                        LogAndPrint(">>>>>>>>>> APPLICATION NAME 'DRALAVIK_SUPPORT' FOUND !!! <<<<<<<<<<<<")
                                        retval = True
                                    End If
                                End If
                            End While
                        End If
                    End If
                    tr.Commit()
                    myblktbl.Dispose()
                End Using
            Catch ex As System.Exception
                tr.Abort()
                ShowExceptionMessage(ex)
            End Try

        End Using

        Return retval

    End Function

    ''' <summary>
    ''' An erased block always gives False. Otherwise True only if its XData has the application
    ''' name DRALAVIK_PART under code 1001.
    ''' </summary>
    Friend Function IsBlockDralavikPart(ByVal myBlock As BlockTableRecord) As Boolean
        Dim retval As Boolean = False

        If Not (myBlock.IsErased) Then
            Dim rb As ResultBuffer = myBlock.XData
            If Not rb Is Nothing Then
                Dim rbb As ResultBufferEnumerator = rb.GetEnumerator
                ' As in IsBlockDralavikSupport, every item is logged and a match only sets retval
                ' without leaving the loop.
                While rbb.MoveNext
                    Dim x As TypedValue = rbb.Current
                    Dim a As Short = x.TypeCode
                    Dim b As Object = x.Value
                    LogAndPrint("TypedVale [" & a.ToString & ", " & b.ToString & "]")
                    If a = DxfCode.ExtendedDataRegAppName Then
                        'code 1001 and string value: application name
                        If b.ToString = xDataFuncs.appName_Part Then
                            LogAndPrint(">>>>>>>>>> APPLICATION NAME 'DRALAVIK_PART' FOUND !!! <<<<<<<<<<<<")
                            retval = True
                        End If
                    End If
                End While
            End If
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Works in place through ByRef: trims, cuts to 32 characters, trims again, then replaces each
    ''' character that is not an ASCII letter, digit or underscore with an underscore. An empty
    ''' result throws. For example, " Part 4901-A.1 " becomes "Part_4901_A_1".
    ''' </summary>
    Friend Sub MakeBlockNameValid(ByRef BlockName As String)
        Dim i As Integer
        BlockName = Trim(Left(Trim(BlockName), 32))
        If BlockName.Equals(System.String.Empty) Then
            Throw New System.Exception(My.Resources.EmptyBlockNameFound)
        Else
            Dim c As Char
            ' Each replacement keeps the length, so Len and the 1-based Mid positions stay valid
            ' for the whole loop.
            For i = 1 To Len(BlockName)
                c = Mid(BlockName, i, 1)
                ' The ranges compare character codes, so letters outside plain ASCII, such as ö,
                ' fall outside and become underscores.
                If (c >= "a" And c <= "z") Or (c >= "A" And c <= "Z") Or (c >= "0" And c <= "9") Or c = "_" Then
                Else
                    BlockName = Left(BlockName, i - 1) & "_" & Mid(BlockName, i + 1)
                End If
            Next i
        End If


    End Sub
End Module
