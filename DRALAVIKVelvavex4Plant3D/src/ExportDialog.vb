' Dialog for picking a part type and part number from a database, entering the part's dimensions
' within the ranges the database gives, and then either inserting one solid into the active
' drawing or exporting DWG files for a range of types, parts and dimension variants. Load opens
' the database, builds the type-to-image table and binds the type list. Choosing a type loads that
' type's part rows into mydata_array and the part combobox, and choosing a part fills the
' dimension boxes from the same array. Edits to the blocking position or E dimension wait for
' Timer1, then are clamped to range and mirrored into each other. The DimChanging flag is shared
' by all these handlers and must be True whenever code itself writes the boxes, so that those
' writes are not treated as user edits. The batch export drives the same handlers by setting the
' comboboxes and boxes, then calls the database-taking insert routine once for each new document.
Imports System.Windows.Forms
Imports System.Drawing.Bitmap

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.ProcessPower.DataObjects

Imports DRALAVIK.Velvavex4Plant3D.TypeDefs
Imports Autodesk.ProcessPower.P3dProjectParts


''' <summary>
''' Each handler below reads the selected DataRowView of cbType together with the matching column of
''' mydata_array; both must come from the same type selection, and cbType_SelectedIndexChanged keeps
''' them in step.
''' </summary>
Public Class ExportDialog
    ''' <summary>
    ''' Reentrancy guard: while True, the TextChanged handlers and Timer1_Tick do nothing. Code that
    ''' fills the dimension boxes itself saves the old value, sets it True and restores it
    ''' afterwards, so its writes never start a range check or the E and blocking position
    ''' mirroring.
    ''' </summary>
    Dim DimChanging As Boolean
    ''' <summary>
    ''' True only while btnCreate_DWGs_Click runs; it makes the insert routine skip the interactive
    ''' drag and place the part at the origin.
    ''' </summary>
    Dim BatchMode As Boolean
    ''' <summary>
    ''' Remembers which box, tbBlockPos or tbEdim, was edited last, so Timer1_Tick runs only the
    ''' matching check; it is compared by reference.
    ''' </summary>
    Dim ChangedDimTextbox As TextBox

    ''' <summary>
    ''' Rows of the DralavikTypes query that cbType is bound to; they are kept until the form is
    ''' disposed.
    ''' </summary>
    Dim objDataTable As System.Data.DataTable
    ''' <summary>
    ''' Columns of three rows: row 0 is the type key compared with TypSchluessel, row 1 is the
    ''' Boolean that the checkbox state must equal, and row 2 is the image. Entries run along the
    ''' second dimension because ReDim Preserve can only resize the last dimension of an array.
    ''' </summary>
    Dim TypeImages(2, 0) As Object
    ''' <summary>
    ''' Part table of the currently selected type, as returned by LiDB_GetTypeNoList and indexed
    ''' (column, part). The code reads row 0 as the part number, 1 and 2 as the blocking position
    ''' range, 3 and 4 as the E range and 5 and 6 as the L range.
    ''' </summary>
    Dim mydata_array As Object

    Private Sub InsPartManDialog_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated

    End Sub


    ''' <summary>
    ''' Shows the image for the selected type. When the checkbox is hidden, the first entry with a
    ''' matching key wins whatever its flag. When it is shown, both key and flag must match. For
    ''' TYPE11 with the box visible and checked that gives Typ11a, and unchecked gives Typ11; with
    ''' the box hidden it gives Typ11 because that entry comes first. If nothing matches, for
    ''' example a key whose entries all carry True while the box is unchecked, the previous picture
    ''' stays.
    ''' </summary>
    Private Sub changeImage()
        Dim objRow As DataRowView
        objRow = cbType.SelectedItem

        Dim i As Integer

        For i = LBound(TypeImages, 2) To UBound(TypeImages, 2)
            ' Keys are compared by plain string equality, so an entry such as TYPE58...[12]
            ' matches only a TypSchluessel spelled exactly that way.
            If (TypeImages(0, i) = objRow.Row("TypSchluessel").ToString) Then
                If cbType71_72.Visible = False Then
                    PictureBox1.Image = TypeImages(2, i)
                    Exit For
                Else
                    If TypeImages(1, i) = cbType71_72.Checked Then
                        PictureBox1.Image = TypeImages(2, i)
                        Exit For
                    End If
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Rebuilds the dialog for the newly selected type. It shows or hides the blocking position, E
    ''' and L inputs from the row's Boolean columns, sets the checkbox caption and image, sizes the
    ''' form, reloads mydata_array and the part list, and finally selects the first part. Any error
    ''' jumps to the handler at the end.
    ''' </summary>
    Private Sub cbType_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cbType.SelectedIndexChanged
        On Error GoTo Err_cbType_SelectedIndexChanged

        lBlockPosInfo.Text = ""
        lEdimInfo.Text = ""
        lLdimInfo.Text = ""

        ' The caller's DimChanging value is kept and put back at the end and in the error handler.
        ' The batch export calls this with the flag already True and expects it unchanged.
        Dim SavedDimChanging As Boolean
        SavedDimChanging = DimChanging
        DimChanging = True ' to avoid that change in sizes will be recalculated

        Dim iCurrentSelectionIndex As Integer

        iCurrentSelectionIndex = cbType.SelectedIndex

        ' A negative index means nothing is selected, for example while the list is being emptied;
        ' nothing is rebuilt then.
        If iCurrentSelectionIndex < 0 Then
            DimChanging = SavedDimChanging
            Exit Sub
        End If

        ' The part list and its text are cleared before the new type is read, so the list never
        ' mixes parts of two types.
        cbArtNo.Items.Clear()
        cbArtNo.Text = ""

        If cbType.SelectedIndex < 0 Or cbType.SelectedIndex > cbType.Items.Count Then
            Exit Sub
        End If

        Dim objRow As DataRowView
        objRow = cbType.SelectedItem

        ' Writes the type row's columns to the log; the batch export logs the same block for each
        ' type it processes.
        LogAndPrint("id            " & objRow.Row("id").ToString() & vbCrLf & _
                    "TypSchluessel " & objRow.Row("TypSchluessel").ToString() & vbCrLf & _
                    "TabName       " & objRow.Row("TabName").ToString() & vbCrLf & _
                    "ManSelAllowed " & objRow.Row("ManSelAllowed").ToString() & vbCrLf & _
                    "BlockPos      " & objRow.Row("BlockPos").ToString() & vbCrLf & _
                    "Edim          " & objRow.Row("Edim").ToString() & vbCrLf & _
                    "Ldim          " & objRow.Row("Ldim").ToString() & vbCrLf & _
                    "T_71_72       " & objRow.Row("T_71_72").ToString())

        ' The BlockPos, Edim and Ldim columns are used as Booleans. Each one switches its label,
        ' box, units label and range label together, and the box is emptied so that no value from
        ' the previous type survives.
        lBlockPos.Visible = objRow.Row("BlockPos")
        tbBlockPos.Visible = lBlockPos.Visible
        tbBlockPos.Text = ""
        lBlockPosUnits.Visible = lBlockPos.Visible
        lBlockPosInfo.Visible = lBlockPos.Visible

        lEdim.Visible = objRow.Row("Edim")
        tbEdim.Visible = lEdim.Visible
        tbEdim.Text = ""
        lEdimUnits.Visible = lEdim.Visible
        lEdimInfo.Visible = lEdim.Visible

        lLdim.Visible = objRow.Row("Ldim")
        tbLdim.Visible = lLdim.Visible
        tbLdim.Text = ""
        lLDimUnits.Visible = lLdim.Visible
        lLdimInfo.Visible = lLdim.Visible

        ' The checkbox caption depends on the type: TYPE25 gets the with_type_72 text and every
        ' other type the with_type_71 text. The box is unchecked before changeImage so that the
        ' picture matches that state.
        cbType71_72.Visible = objRow.Row("T_71_72")
        cbType71_72.Checked = False
        If cbType.Text = "TYPE25" Then
            cbType71_72.Text = My.Resources.with_type_72
        Else
            cbType71_72.Text = My.Resources.with_type_71
        End If

        changeImage()

        ' With no dimension input visible the form shrinks to its minimum width; otherwise it
        ' takes its maximum width so the inputs fit.
        If lBlockPos.Visible = False And lEdim.Visible = False And lLdim.Visible = False Then
            Me.Width = Me.MinimumSize.Width
        Else
            Me.Width = Me.MaximumSize.Width
        End If

        ' -1 marks a missing L value for the lookup. Because tbLdim was emptied above, this
        ' handler passes -1 every time.
        Dim cLDim As Double
        If tbLdim.Text = "" Then
            cLDim = -1
        Else
            cLDim = CType(tbLdim.Text, Double)
        End If

        ' Passes the type name, the row's table name, its three Boolean columns and the L value to
        ' the lookup. The returned 2-D array replaces mydata_array, which the part handler, the
        ' range checks and the batch export all read.
        mydata_array = DimDataDb.LiDB_GetTypeNoList(cbType.Text, objRow.Row("TabName"), objRow.Row("BlockPos"), objRow.Row("Edim"), objRow.Row("Ldim"), cLDim)

        cbArtNo.Items.Clear()
        Dim iPart As Integer
        ' Part numbers are added in array order, so a part's combobox index equals its column in
        ' mydata_array; the batch export relies on this when it reads ranges by iPart.
        For iPart = LBound(mydata_array, 2) To UBound(mydata_array, 2)
            cbArtNo.Items.Add(mydata_array(0, iPart))
        Next

        ' Selecting the first part raises cbArtNo_SelectedIndexChanged, which fills the visible
        ' boxes with that part's minimum values while DimChanging is still True. If the array
        ' produced no parts, this assignment raises an error and control passes to the handler
        ' below.
        cbArtNo.SelectedIndex = 0

        DimChanging = SavedDimChanging

        Exit Sub
' Error exit: restores the caller's DimChanging value and shows a critical message, so the error
' does not leave the event handler.
Err_cbType_SelectedIndexChanged:
        DimChanging = SavedDimChanging
        MsgBox(My.Resources.Error_during_filling_the_combobox_for_part_numbers, vbCritical)

    End Sub

    ''' <summary>
    ''' Closing the form releases the bound DataTable and closes the database connection that Load
    ''' opened.
    ''' </summary>
    Private Sub ExportDialog_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        If objDataTable IsNot Nothing Then objDataTable.Dispose()
        Call DimDataDb.DBclose()
    End Sub

    ''' <summary>
    ''' Opens the database first because the type query below needs it. It then builds TypeImages,
    ''' binds cbType and restores the export directory. Any exception is shown to the user instead
    ''' of ending the load.
    ''' </summary>
    Private Sub InsPartManDialog_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Try
            Call DimDataDb.DBopen()

            ' i is the column of the next entry. Each block grows the array by one column, writes
            ' key, flag and image, and advances i. Some keys appear twice, once with False and
            ' once with True, giving one image for each checkbox state.
            Dim i As Integer = 0

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE11"
            TypeImages(1, i) = False
            TypeImages(2, i) = My.Resources.Typ11
            i += 1
            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE11"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ11a
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE12, 13 & 14"
            TypeImages(1, i) = False
            TypeImages(2, i) = My.Resources.Typ12
            i += 1
            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE12, 13 & 14"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ12a
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE16..15"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.typ161
            i += 1
            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE16..25"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.typ162
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE20.2.."
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ20
            i += 1
            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE20.9.."
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ20_9
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE21"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ21
            i += 1
            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE22"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ22
            i += 1

            ReDim Preserve TypeImages(2, i)
            ' TYPE25 has a single entry, flagged False; with its checkbox shown and checked, no
            ' entry matches and the picture is left as it was.
            TypeImages(0, i) = "TYPE25"
            TypeImages(1, i) = False
            TypeImages(2, i) = My.Resources.Typ25
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE26"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ26
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE27.2.."
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ27
            i += 1
            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE27.9.."
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ27_9
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE28"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ28
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE29"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ29
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE30"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ30
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE32"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ32
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE33"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ33
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE35"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ35
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE36"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ36
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE37"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ37
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE39"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ39
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE40"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ40
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE41"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ41
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE42"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ42
            i += 1
            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE42..17"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ42_17
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE43"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ43
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE44"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ44
            i += 1
            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE44..5."
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ44_5
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE45"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ45
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE46"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ46
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE48"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ48
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE49"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ49
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE51"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ51
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE52"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ52
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE53..19"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ53_19
            i += 1
            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE53..29"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ53_29
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE54..19"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ54_19
            i += 1
            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE54..29"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ54_29
            i += 1
            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE54..39"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ54_39
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE56"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ56
            i += 1

            ReDim Preserve TypeImages(2, i)
            ' TYPE57..11 and TYPE57..12 share one image, as do the two TYPE58 keys below. Each
            ' still needs its own entry because the lookup matches whole keys.
            TypeImages(0, i) = "TYPE57..11"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ57
            i += 1
            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE57..12"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ57
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE58...[12]"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ58
            i += 1
            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE58...[3456]"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ58
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE60"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ60
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE61"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ61
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE62"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ62
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE63"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ63
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE64"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ64
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE65, 66 & 67"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ65
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE73"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ73
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE74"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ74
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE75"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ75
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE76001[1234]"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.typ760
            i += 1
            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE76..1[67]"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.typ761
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE77"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ77
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE78"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ78
            i += 1

            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE79..11"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ791
            i += 1
            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE79..15"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ795
            i += 1
            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE79..19"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ799
            i += 1
            ReDim Preserve TypeImages(2, i)
            TypeImages(0, i) = "TYPE79..3[49]"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ794
            i += 1
            ReDim Preserve TypeImages(2, i)
            ' Last entry: i is not advanced after it, so UBound(TypeImages, 2) is this entry's
            ' index and changeImage scans every entry.
            TypeImages(0, i) = "TYPE79..37"
            TypeImages(1, i) = True
            TypeImages(2, i) = My.Resources.Typ797

            DimChanging = True 'to avoid that change in sizes will be recalculated
            ' ManSelAllowed is compared with the value DimDataDb.SqlTrue returns, so only rows
            ' marked that way reach cbType.
            Dim SelSta As String = "SELECT * FROM DralavikTypes where  ManSelAllowed = " & DimDataDb.SqlTrue()
            ' The command and the adapter are disposed after the fill. The filled DataTable stays
            ' in objDataTable as cbType's data source until the form is disposed.
            Using cmd As System.Data.Common.DbCommand = DimDataDb.CreateDbCommandObject(SelSta)
                Using da As System.Data.Common.DbDataAdapter = DimDataDb.CreateDataAdapter(cmd)
                    objDataTable = New System.Data.DataTable
                    da.Fill(objDataTable)
                    ' The displayed TypSchluessel is also the text the rest of the code compares
                    ' against: TYPE25, TYPE27.9.. and the sub-folder names in the export.
                    cbType.DataSource = objDataTable
                    cbType.DisplayMember = "TypSchluessel"
                    cbType.ValueMember = "ID"
                End Using
            End Using

            ' From here on, user edits in the dimension boxes start Timer1.
            DimChanging = False

            insertPartManual = True
            ' The dialog starts in interactive mode, with an empty status line and empty progress
            ' bars.
            BatchMode = False
            ToolStripStatusLabel1.Text = ""
            StatusStrip1.Text = ""
            pbParts.Value = 0
            pbTypes.Value = 0

            'Export directory
            If My.VelvavexAcadPlugInSettings.ExportPath = "" Or (Not IO.Directory.Exists(My.VelvavexAcadPlugInSettings.ExportPath)) Then
                ' An empty or no longer existing saved path falls back to the user's documents
                ' folder. The setting itself is written only by Button1_Click.
                tbExportDir.Text = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Else
                tbExportDir.Text = My.VelvavexAcadPlugInSettings.ExportPath
            End If
        Catch ex As Exception
            ShowExceptionMessage(ex)
        End Try

    End Sub

    Private Sub FillByToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    ''' <summary>
    ''' Toggling the checkbox switches the picture between the current type's entries for the two
    ''' flag values.
    ''' </summary>
    Private Sub cbType71_72_CheckedChanged(sender As Object, e As System.EventArgs) Handles cbType71_72.CheckedChanged
        changeImage()
    End Sub

    ''' <summary>
    ''' Fills the visible dimension boxes and their range labels with the selected part's minimum
    ''' values from mydata_array. The part is found by comparing the selected text with row 0, and
    ''' the first match is used. Hidden boxes keep their previous text.
    ''' </summary>
    Private Sub cbArtNo_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cbArtNo.SelectedIndexChanged
        Dim iPart As Integer
        For iPart = LBound(mydata_array, 2) To UBound(mydata_array, 2)

            If cbArtNo.SelectedItem.ToString = mydata_array(0, iPart) Then

                ' These texts are written only once a row has matched. The visible labels are
                ' overwritten right away, so the error text remains only on hidden labels.
                lBlockPosInfo.Text = "Error occured: No data set"
                lEdimInfo.Text = "Error occured: No data set"
                lLdimInfo.Text = "Error occured: No data set"

                If lBlockPosInfo.Visible = True Then
                    ' Range labels read "( min .. max)". For example, a blocking position range of
                    ' 0 and 40 gives "( 0 .. 40)", and the box gets 0.
                    lBlockPosInfo.Text = "( " & mydata_array(1, iPart) & " .. " & mydata_array(2, iPart) & ")"
                    tbBlockPos.Text = mydata_array(1, iPart)
                End If
                If lEdimInfo.Visible = True Then
                    lEdimInfo.Text = "( " & mydata_array(3, iPart) & " .. " & mydata_array(4, iPart) & ")"
                    tbEdim.Text = mydata_array(3, iPart)
                End If
                If lLdimInfo.Visible = True Then
                    lLdimInfo.Text = "( " & mydata_array(5, iPart) & " .. " & mydata_array(6, iPart) & ")"
                    tbLdim.Text = mydata_array(5, iPart)
                End If
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Opens the folder browser at the current export directory, or at the documents folder when
    ''' the box is empty or the folder is gone. A confirmed choice goes into the box and is saved to
    ''' the user settings at once, so Load offers it next time.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        If tbExportDir.Text = "" Or (Not IO.Directory.Exists(tbExportDir.Text)) Then
            FolderBrowserDialog1.SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Else
            FolderBrowserDialog1.SelectedPath = tbExportDir.Text
        End If
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            tbExportDir.Text = FolderBrowserDialog1.SelectedPath
            My.VelvavexAcadPlugInSettings.ExportPath = tbExportDir.Text
            My.VelvavexAcadPlugInSettings.saveUserSettings()
        End If
    End Sub


    ''' <summary>
    ''' Button handler: inserts into the database of the active AutoCAD document. It reaches the
    ''' same routine that the batch export calls with a new document's database.
    ''' </summary>
    Private Sub btnInsertPart_Click(sender As System.Object, e As System.EventArgs) Handles btnInsertPart.Click
        btnInsertPart_Click(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database)
    End Sub

    ''' <summary>
    ''' Builds the selected part with the current dimensions and adds it to model space in db, at
    ''' the point picked with DralavikPartJig, or at the origin in the batch export. Returns without
    ''' adding anything when a required input is missing or the part number is not in the list.
    ''' </summary>
    Private Sub btnInsertPart_Click(ByVal db As Database)
        ' artNo is taken from cbArtNo only after validation, so it always names an item of the
        ' list.
        Dim artNo As String
        Dim dm(3, 3) As Double

        ' Records whether this call hid the dialog, so each exit after hiding shows it again: a
        ' builder exception, a cancelled drag and the normal end.
        Dim wasVisible As Boolean
        ' Insertion point handed to AddEntityToModelSpace; it stays at the origin unless the drag
        ' below sets it.
        Dim t As Vector

        ' damit bei beliebigen Artikeln die Werte abgefragt werden
        LiEMass = 0
        LiKipp = 0
        LiDreh90 = 0
        LiRohrDM = 0
        LiBreiteEing = 0
        LiBreiteOrig = 0
        LiBreiteArtikel = 0
        LiUAnschl = 0
        WithType_71_72 = False
        LiHoehendiff = 0
        HaengerN = 0
        mZoffset = 0
        LiLoadGroup = ""
        typ77anz = 0
        typ77dis = 0

        ' Assigned after the reset above, so the checkbox state rather than the reset value
        ' reaches the part builder.
        WithType_71_72 = cbType71_72.Checked
        ' The checks run before the dialog is hidden, so an early exit leaves it on screen. Only
        ' visible inputs are required, checked in the order blocking position, E, then L, and then
        ' the part list.
        If tbBlockPos.Visible = True And tbBlockPos.Text = "" Then
            MsgBox(My.Resources.No_Blocking_Position_Entered, MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        If tbEdim.Visible = True And tbEdim.Text = "" Then
            MsgBox(My.Resources.No_E_dimension_entered, MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        If tbLdim.Visible = True And tbLdim.Text = "" Then
            MsgBox(My.Resources.No_L_dimension_entered, MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        If cbArtNo.Items.Count < 1 Then
            MsgBox(My.Resources.No_PartNo_in_list, MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        ' Together with the check above: the list must not be empty, some text must be present,
        ' and the text must equal a list item exactly, so a typed part number that is not listed
        ' is refused.
        If cbArtNo.Text = Nothing Then
            MsgBox(My.Resources.Select_Entry_From_List, MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        If cbArtNo.Items.IndexOf(cbArtNo.Text) < 0 Then
            MsgBox(My.Resources.Entered_PartNo_not_in_list, MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        artNo = cbArtNo.Text

        ' Hiding the dialog clears the drawing area for the drag.
        If Me.Visible Then
            Me.Hide()
            wasVisible = True
        End If

        ' The default insertion point is the origin, which is where every part lands in batch
        ' mode.
        Dim pInsPos(2) As Double
        pInsPos(0) = 0
        pInsPos(1) = 0
        pInsPos(2) = 0

        t.x = 0
        t.y = 0
        t.z = 0

        t.x = pInsPos(0)
        t.y = pInsPos(1)
        t.z = pInsPos(2)


        ' Empty or non-numeric text counts as 0. Hidden inputs are emptied on each type change, so
        ' a dimension the type does not use also arrives as 0.
        Dim eDIM1 As Double
        If IsNumeric(tbEdim.Text) Then eDIM1 = CType(tbEdim.Text, Double) Else eDIM1 = 0
        Dim lDIM1 As Double
        If IsNumeric(tbLdim.Text) Then lDIM1 = CType(tbLdim.Text, Double) Else lDIM1 = 0

        LiEMass = eDIM1
        LiBreiteArtikel = lDIM1
        LiBreiteEing = lDIM1
        ' Bei Typenblaetter 2.7 wird der E-Wert aus L abgeleitet
        ' Da L das Rohr am Boden umschliessen muss
        If cbType.Text = "TYPE27.9.." Then LiEMass = LiBreiteEing

        Dim partSolid As Autodesk.AutoCAD.DatabaseServices.Solid3d
        ' If building the solid throws, the dialog is shown again and the exception is passed on.
        ' In the batch export, the per-drawing Catch logs it and the run continues with the next
        ' combination.
        Try
            partSolid = LiPart.CreateLipart(artNo)
        Catch
            If wasVisible Then Me.Show()
            Throw
        End Try

        ' Outside the batch export the user drags a copy to the insertion point; the picked point
        ' (drawing units) becomes the position in millimetres. Cancelling inserts nothing.
        If Not BatchMode And partSolid IsNot Nothing Then
            Dim jig As New DralavikPartJig(partSolid.Clone, artNo, Autodesk.AutoCAD.Geometry.Point3d.Origin)
            If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.Drag(jig).Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                ' On cancel, the built solid is disposed because it never reaches the database,
                ' and nothing is inserted.
                partSolid.Dispose()
                If wasVisible Then Me.Show()
                Exit Sub
            End If
            t.x = jig.GetPosition.X * AcadUnits2MM(db)
            t.y = jig.GetPosition.Y * AcadUnits2MM(db)
            t.z = jig.GetPosition.Z * AcadUnits2MM(db)
        End If

        ' A Nothing result from the part builder is reported instead of inserted. Otherwise the
        ' solid goes into model space of db at t.
        If (partSolid Is Nothing) Then
            MsgBox(My.Resources.No_geometry_elements_return_from_part_function, MsgBoxStyle.OkOnly)
        Else
            AddEntityToModelSpace(db, partSolid, t.x, t.y, t.z)
        End If

        If wasVisible Then Me.Show()

    End Sub

    ''' <summary>
    ''' Exports DWG files. For each selected type, each selected part and each dimension and
    ''' checkbox variant, it opens a new document, inserts the part at the origin through
    ''' btnInsertPart_Click(db), sets an isometric view and saves the file. It loads data by driving
    ''' the dialog's own controls, so the type and part handlers run just as in manual use.
    ''' </summary>
    Private Sub btnCreate_DWGs_Click(sender As System.Object, e As System.EventArgs) Handles btnCreate_DWGs.Click
        Try
            ' The directory is checked once before the run; an empty box and a missing folder give
            ' different messages.
            If tbExportDir.Text = "" Then
                MsgBox(My.Resources.Please_select_a_directory_first, MsgBoxStyle.OkOnly)
                Exit Sub
            ElseIf (Not IO.Directory.Exists(tbExportDir.Text)) Then
                MsgBox(My.Resources.directory_does_not_exist, MsgBoxStyle.OkOnly)
                Exit Sub
            Else
                Dim expDir As String = tbExportDir.Text
                ' A trailing backslash is added when missing, so file names can be appended
                ' directly.
                If expDir.Substring(expDir.Length - 1, 1) <> "\" Then expDir += "\"

                ' BatchMode makes the insert routine skip the drag and place every part at the
                ' origin.
                BatchMode = True

                Dim strBuffer As String

                ' DimChanging is held True for the whole run, so the box values the loops write do
                ' not start Timer1 and its clamping. The caller's value is restored after the run,
                ' also after an error.
                Dim DimChangingStatus As Boolean
                DimChangingStatus = DimChanging
                DimChanging = True
                Try
                    Dim iType As Integer
                    Dim iTypeEnd As Integer
                    Dim iPart As Integer
                    Dim iPartEnd As Integer
                    Dim iVariant As Integer
                    Dim iLdimVariant As Integer
                    Dim iEdimVariant As Integer

                    Dim filename As String
                    Dim iTypeStart As Integer
                    Dim iPartStart As Integer
                    Dim iLdimVariantEnd As Integer
                    Dim iEdimVariantEnd As Integer
                    Dim iVariantEnd As Integer


                    Dim objRow As DataRowView

                    ' By default the run covers all types and all parts; the checkboxes below
                    ' narrow it.
                    iTypeStart = 0
                    iPartStart = 0

                    ' Start at the current type instead of the first. With cbOnlyCurrPrdGrp the
                    ' end equals the start, giving one type. The checkbox handlers keep these
                    ' options consistent: only-current-part forces start-at-current-part,
                    ' only-current-type and start-at-current-type.
                    If chkbTypeStartCurrent.Checked = True Then
                        iTypeStart = cbType.SelectedIndex
                    End If

                    If cbOnlyCurrPrdGrp.Checked = True Then
                        iTypeEnd = iTypeStart
                    Else
                        iTypeEnd = cbType.Items.Count - 1
                    End If

                    pbTypes.Value = 0
                    ' pbTypes counts types; for example, start 2 and end 5 give a maximum of 4.
                    pbTypes.Maximum = iTypeEnd - iTypeStart + 1

                    For iType = iTypeStart To iTypeEnd
                        pbTypes.PerformStep()
                        ' Selecting the type runs cbType_SelectedIndexChanged, which reloads
                        ' mydata_array and cbArtNo and selects the first part; everything below
                        ' reads that data. Setting the index that is already selected raises no
                        ' change event, so on the first pass the current list and part stay as
                        ' they were.
                        cbType.SelectedIndex = iType
                        objRow = cbType.SelectedItem

                        LogAndPrint("id            " & objRow.Row("id").ToString() & vbCrLf & _
                                    "TypSchluessel " & objRow.Row("TypSchluessel").ToString() & vbCrLf & _
                                    "TabName       " & objRow.Row("TabName").ToString() & vbCrLf & _
                                    "ManSelAllowed " & objRow.Row("ManSelAllowed").ToString() & vbCrLf & _
                                    "BlockPos      " & objRow.Row("BlockPos").ToString() & vbCrLf & _
                                    "Edim          " & objRow.Row("Edim").ToString() & vbCrLf & _
                                    "Ldim          " & objRow.Row("Ldim").ToString() & vbCrLf & _
                                    "T_71_72       " & objRow.Row("T_71_72").ToString())

                        ' Each dimension the type uses is exported at three values: minimum,
                        ' midpoint and maximum. A dimension the type does not use runs once with
                        ' whatever its box holds. A type with the checkbox option is exported both
                        ' without and with it.
                        If objRow.Row("Ldim") Then
                            iLdimVariantEnd = 3
                        Else
                            iLdimVariantEnd = 1
                        End If

                        If objRow.Row("Edim") Then
                            iEdimVariantEnd = 3
                        Else
                            iEdimVariantEnd = 1
                        End If

                        If objRow.Row("T_71_72") Then
                            iVariantEnd = 2
                        Else
                            iVariantEnd = 1
                        End If

                        ' With start-at-current-part, the index is read after the type selection
                        ' above, so it is the part selected in cbArtNo at that moment.
                        If chkbPartStartCurrent.Checked = True Then
                            iPartStart = cbArtNo.SelectedIndex
                        End If

                        If chkbOnlyCurrPart.Checked = True Then
                            iPartEnd = iPartStart
                        Else
                            iPartEnd = cbArtNo.Items.Count - 1
                        End If

                        pbParts.Value = 0
                        ' The maximum is the number of drawings for this type. For example, parts
                        ' 0 to 3 with L, E and the checkbox option give 4 × 3 × 3 × 2 = 72 files,
                        ' while a type with none of them gives 4.
                        pbParts.Maximum = (iPartEnd - iPartStart + 1) * iLdimVariantEnd * iEdimVariantEnd * iVariantEnd

                        For iPart = iPartStart To iPartEnd
                            Autodesk.AutoCAD.ApplicationServices.Core.Application.UpdateScreen()

                            ' Selecting the part runs cbArtNo_SelectedIndexChanged, which puts the
                            ' part's minimum values into the visible boxes; the loops below then
                            ' overwrite L and E where needed.
                            cbArtNo.SelectedIndex = iPart

                            For iLdimVariant = 1 To iLdimVariantEnd

                                If iLdimVariantEnd > 1 Then
                                    If iLdimVariant = 1 Then
                                        tbLdim.Text = mydata_array(5, iPart)
                                    ElseIf iLdimVariant = 2 Then
                                        ' Midpoint by integer division: a minimum of 100 and a
                                        ' maximum of 250 give 350 \ 2 = 175, and 100 with 251 also
                                        ' give 175, so the middle file name always holds a whole
                                        ' number.
                                        tbLdim.Text = (mydata_array(6, iPart) + mydata_array(5, iPart)) \ 2
                                    Else
                                        tbLdim.Text = mydata_array(6, iPart)
                                    End If
                                End If

                                For iEdimVariant = 1 To iEdimVariantEnd

                                    If iEdimVariantEnd > 1 Then
                                        If iEdimVariant = 1 Then
                                            tbEdim.Text = mydata_array(3, iPart)
                                        ElseIf iEdimVariant = 2 Then
                                            tbEdim.Text = (mydata_array(4, iPart) + mydata_array(3, iPart)) \ 2
                                        Else
                                            tbEdim.Text = mydata_array(4, iPart)
                                        End If
                                    End If

                                    ' Variant 1 exports with the checkbox cleared and variant 2
                                    ' with it set. The change event switches the picture, and
                                    ' btnInsertPart_Click reads Checked into WithType_71_72.
                                    For iVariant = 1 To iVariantEnd
                                        If iVariant = 1 Then
                                            cbType71_72.Checked = False
                                        Else
                                            cbType71_72.Checked = True
                                        End If

                                        pbParts.PerformStep()
                                        ' Shows progress such as "Type 2 of 4; Part 10 of 72" from
                                        ' the bars' values after the step. Refresh repaints at
                                        ' once because the loop keeps the UI thread busy until the
                                        ' run ends.
                                        ToolStripStatusLabel1.Text = String.Format("Type {0} of {1}; Part {2} of {3}", pbTypes.Value, pbTypes.Maximum, pbParts.Value, pbParts.Maximum)
                                        ToolStripStatusLabel1.Invalidate()
                                        Me.Refresh()

                                        ' Each drawing gets its own new document. The Using blocks
                                        ' dispose the document and its database after saving, even
                                        ' when a step inside fails.
                                        Using MyDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.Add("")
                                            Using MyDB As Database = MyDoc.Database

                                                filename = ""
                                                Try

                                                    ' Passing MyDB places the part in the new document,
                                                    ' not in the active one the button uses.
                                                    btnInsertPart_Click(MyDB)
                                                    ' The file name starts with the part number. The
                                                    ' checkbox variant adds _w72 when the part number
                                                    ' starts with 25 and _w71 otherwise, followed by _L
                                                    ' and _E with the values used. For example, part P1
                                                    ' of a type with all options, variant 2, L 175 and E
                                                    ' 300 gives P1_w71_L175_E300.dwg.
                                                    strBuffer = cbArtNo.Text
                                                    If iVariant > 1 Then
                                                        If cbArtNo.Text.Substring(0, 2) = "25" Then
                                                            strBuffer += "_w72"
                                                        Else
                                                            strBuffer += "_w71"
                                                        End If
                                                    End If
                                                    If iLdimVariantEnd > 1 Then
                                                        strBuffer = strBuffer & "_" & "L" & tbLdim.Text
                                                    End If
                                                    If iEdimVariantEnd > 1 Then
                                                        strBuffer = strBuffer & "_" & "E" & tbEdim.Text
                                                    End If

                                                    If My.VelvavexAcadPlugInSettings.HangermarkFontHeight = 0 Then My.VelvavexAcadPlugInSettings.HangermarkFontHeight = 25

                                                    ' With chkbCreateSubFolder checked, files go to a
                                                    ' folder named after the type text under the export
                                                    ' directory, created on first use.
                                                    If chkbCreateSubFolder.Checked = True Then
                                                        Dim sSubDir As String = expDir & cbType.Text & "\"
                                                        If Not IO.Directory.Exists(sSubDir) Then
                                                            IO.Directory.CreateDirectory(sSubDir)
                                                        End If
                                                        filename = sSubDir & strBuffer & ".dwg"
                                                    Else
                                                        filename = expDir & strBuffer & ".dwg"
                                                    End If

                                                    ' A failing view change is logged and does not
                                                    ' prevent the save below.
                                                    Try

                                                        Dim acAcadDoc As Autodesk.AutoCAD.Interop.AcadDocument

                                                        acAcadDoc = MyDoc.GetAcadDocument

                                                        ' Switches the new document to the south-west
                                                        ' isometric view before saving.
                                                        acAcadDoc.SendCommand("_-view _swiso ")
                                                    Catch ex As Exception
                                                        LogAndPrint(ex)
                                                        LogAndPrint(">>>>>>>>>>>>> Change view error : " & cbArtNo.Text & vbCr & Err.Number & " : " & Err.Description & " <<<<<<<<<<<<<<<<<<<<<<<<<")
                                                        LogAndPrint("Exception :" & ex.ToString)
                                                        LogAndPrint("Message:   " & ex.Message)
                                                        LogAndPrint("    iType = " & iType)
                                                        LogAndPrint("    iPart = " & iPart)
                                                    End Try

                                                    ' CloseAndSave writes the document under filename
                                                    ' and closes it. A failure is logged with the file
                                                    ' name, and the run continues.
                                                    Try
                                                        MyDoc.CloseAndSave(filename)
                                                    Catch ex As Exception
                                                        LogAndPrint(ex)
                                                        LogAndPrint(">>>>>>>>>>>>> Save Error for type : " & cbArtNo.Text & vbCr & Err.Number & " : " & Err.Description & " <<<<<<<<<<<<<<<<<<<<<<<<<")
                                                        LogAndPrint("Exception :" & ex.ToString)
                                                        LogAndPrint("Message:   " & ex.Message)
                                                        LogAndPrint("File name: """ & filename & """")
                                                        LogAndPrint("    iType = " & iType)
                                                        LogAndPrint("    iPart = " & iPart)
                                                    End Try

                                                    LogAndPrint(strBuffer & " done")

                                                Catch ex As Exception
                                                    LogAndPrint(ex)
                                                    LogAndPrint(">>>>>>>>>>>>> Error for type : " & cbArtNo.Text & vbCr & Err.Number & " : " & Err.Description & " <<<<<<<<<<<<<<<<<<<<<<<<<")
                                                    LogAndPrint("    iType = " & iType)
                                                    LogAndPrint("    iPart = " & iPart)
                                                End Try
                                            End Using ' MyDB
                                        End Using ' Mydoc
                                    Next 'iVariant
                                Next 'iEdimVariant
                            Next 'iLdimVariant
                        Next 'iPart
                    Next 'iType

                    ' Reached when the loops finish. The message appears even if single drawings
                    ' failed, because those failures were only logged.
                    MsgBox(My.Resources.All_parts_exported, MsgBoxStyle.OkOnly)
                    ToolStripStatusLabel1.Text = ""
                    StatusStrip1.Text = ""
                    pbParts.Value = 0
                    pbTypes.Value = 0
                Catch ex As Exception
                    LogAndPrint(ex)
                    MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.OkOnly)
                    ToolStripStatusLabel1.Text = ""
                    StatusStrip1.Text = ""
                    pbParts.Value = 0
                    pbTypes.Value = 0
                End Try
                ' Both flags are restored after either outcome, so the dialog returns to
                ' interactive use.
                BatchMode = False

                DimChanging = DimChangingStatus
            End If
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Waits for a pause in blocking position edits: disabling and re-enabling Timer1 restarts its
    ''' interval, so the check runs only once the user stops typing. The handler is ignored while
    ''' DimChanging is True, which covers every write made by code.
    ''' </summary>
    Private Sub tbBlockPos_TextChanged(sender As System.Object, e As System.EventArgs) Handles tbBlockPos.TextChanged
        If DimChanging = True Then Exit Sub

        Timer1.Enabled = False
        ChangedDimTextbox = tbBlockPos
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' The same wait applies to the E box; if both boxes change before the tick, the one edited
    ''' last is checked.
    ''' </summary>
    Private Sub tbEdim_TextChanged(sender As Object, e As System.EventArgs) Handles tbEdim.TextChanged
        If DimChanging = True Then Exit Sub

        Timer1.Enabled = False
        ChangedDimTextbox = tbEdim
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs the range check for the box edited last. DimChanging is set True first so the checks
    ''' can rewrite tbBlockPos and tbEdim without restarting the timer, which would otherwise bounce
    ''' the value back and forth between the two boxes.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As System.EventArgs) Handles Timer1.Tick
        If DimChanging Then Exit Sub
        DimChanging = True

        Timer1.Enabled = False

        If (ChangedDimTextbox Is tbBlockPos) Then Check_BlockPos()
        If (ChangedDimTextbox Is tbEdim) Then Check_Edim()

        DimChanging = False
    End Sub

    ''' <summary>
    ''' Returns the column in mydata_array whose part number equals PartNo, the first one when there
    ''' are duplicates, or -1 when none matches.
    ''' </summary>
    Function GetMyDataArrayIndex(ByVal PartNo As String) As Integer
        GetMyDataArrayIndex = -1

        Dim iPart As Integer
        For iPart = LBound(mydata_array, 2) To UBound(mydata_array, 2)
            If PartNo = mydata_array(0, iPart) Then
                GetMyDataArrayIndex = iPart
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Clamps the blocking position to the part's range in rows 1 and 2, then sets E to the
    ''' blocking position plus the E minimum from row 3. For example, with a range of 0..40 and an E
    ''' minimum of 150, an input of 55 is clamped to 40 and E becomes 190. Non-numeric text is left
    ''' alone. An unlisted part number gives index -1, the array access fails, and the Catch shows
    ''' the message.
    ''' </summary>
    Private Sub Check_BlockPos()
        Try

            Dim i As Integer = GetMyDataArrayIndex(cbArtNo.Text)
            Dim zValue As Double

            If IsNumeric(tbBlockPos.Text) Then


                zValue = tbBlockPos.Text
                If CType(tbBlockPos.Text, Double) < CType(mydata_array(1, i), Double) Then

                    tbBlockPos.Text = mydata_array(1, i)
                    Beep()
                    MsgBox(My.Resources.Input_value_less_than_allowed_minimum, MsgBoxStyle.Critical)
                End If
                If CType(tbBlockPos.Text, Double) > CType(mydata_array(2, i), Double) Then

                    tbBlockPos.Text = CType(mydata_array(2, i), Double)
                    MsgBox(My.Resources.Input_value_greater_than_allowed_maximum, MsgBoxStyle.Critical)
                    Beep()
                End If


                zValue = CType(tbBlockPos.Text, Double) + CType(mydata_array(3, i), Double)
                ' A negative sum is not written, so E keeps its value.
                If zValue >= 0 Then tbEdim.Text = zValue

            End If

            DimChanging = False

        Catch
            MsgBox(My.Resources.An_Error_occured_during_check_of_blocking_position_value, MsgBoxStyle.Critical)
        End Try


    End Sub

    ''' <summary>
    ''' Inverse of Check_BlockPos: clamps E to rows 3 and 4, then sets the blocking position to E
    ''' minus the E minimum. For example, with an E range of 150..400, an input of 190 stays and the
    ''' blocking position becomes 40, while an input of 120 is raised to 150, giving 0.
    ''' </summary>
    Private Sub Check_Edim()

        Try


            Dim i As Integer = GetMyDataArrayIndex(cbArtNo.Text)
            Dim zValue As Double

            If IsNumeric(tbEdim.Text) Then

                zValue = tbEdim.Text

                If CType(tbEdim.Text, Double) < CType(mydata_array(3, i), Double) Then

                    tbEdim.Text = CType(mydata_array(3, i), Double)
                    Beep()
                    MsgBox(My.Resources.Input_value_less_than_allowed_minimum, MsgBoxStyle.Critical)
                End If
                If CType(tbEdim.Text, Double) > CType(mydata_array(4, i), Double) Then

                    tbEdim.Text = CType(mydata_array(4, i), Double)
                    Beep()
                    MsgBox(My.Resources.Input_value_greater_than_allowed_maximum, MsgBoxStyle.Critical)
                End If


                zValue = CType(tbEdim.Text, Double) - CType(mydata_array(3, i), Double)
                ' A negative difference is not written, so the blocking position keeps its value.
                If zValue >= 0 Then tbBlockPos.Text = zValue

            End If

            DimChanging = False

        Catch
            MsgBox(My.Resources.An_Error_occured_during_check_of_E_dim_value, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Checking this box sets and locks start-at-current-type and only-current-type, because
    ''' iPartStart is an index into the current type's part list. Unchecking unlocks them but leaves
    ''' them checked. The handler is ignored while the box itself is disabled.
    ''' </summary>
    Private Sub chkbPartStartCurrent_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkbPartStartCurrent.CheckedChanged
        If chkbPartStartCurrent.Enabled = False Then Exit Sub

        If chkbPartStartCurrent.Checked Then
            chkbTypeStartCurrent.Checked = True
            chkbTypeStartCurrent.Enabled = False
            cbOnlyCurrPrdGrp.Checked = True
            cbOnlyCurrPrdGrp.Enabled = False
        Else
            chkbTypeStartCurrent.Enabled = True
            cbOnlyCurrPrdGrp.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Checking this box sets and locks the other three range options, so the run covers exactly
    ''' the current type and part. Unchecking unlocks them and keeps their values.
    ''' </summary>
    Private Sub chkbOnlyCurrPart_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkbOnlyCurrPart.CheckedChanged
        If chkbOnlyCurrPart.Enabled = False Then Exit Sub

        If chkbOnlyCurrPart.Checked Then
            chkbTypeStartCurrent.Checked = True
            chkbTypeStartCurrent.Enabled = False
            cbOnlyCurrPrdGrp.Checked = True
            cbOnlyCurrPrdGrp.Enabled = False
            chkbPartStartCurrent.Checked = True
            chkbPartStartCurrent.Enabled = False
        Else
            chkbTypeStartCurrent.Enabled = True
            cbOnlyCurrPrdGrp.Enabled = True
            chkbPartStartCurrent.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Limiting the run to the current type also means starting at it, so checking this box sets
    ''' and locks start-at-current-type, and unchecking unlocks it. The handler is ignored while one
    ''' of the part options holds this box locked.
    ''' </summary>
    Private Sub cbOnlyCurrPrdGrp_CheckedChanged(sender As Object, e As System.EventArgs) Handles cbOnlyCurrPrdGrp.CheckedChanged
        If cbOnlyCurrPrdGrp.Enabled = False Then Exit Sub

        If cbOnlyCurrPrdGrp.Checked Then
            chkbTypeStartCurrent.Checked = True
            chkbTypeStartCurrent.Enabled = False
        Else
            chkbTypeStartCurrent.Enabled = True
        End If
    End Sub
End Class
