' Lets the user pick L3D files, or takes one given path, and hands each file to ProcessL3D while
' GlobalDbVar.DimDataDb is held open. It also parses fixed-width part-list lines. PartlistColumns
' first learns each column's start and end from a headline through IsHeadline. ColValueS,
' ColValueI and ColValueD then cut those spans out of each data line. AddPartListData2020 appends
' one PartListData record per line. The column offsets are shared state, so a headline must be
' accepted before any data line is read.
Imports System.IO
Imports System.Math
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.VisualBasic.Strings
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.ProcessPower.ProjectManager
Imports Autodesk.ProcessPower.DataObjects
Imports Autodesk.ProcessPower.P3dProjectParts
Imports Autodesk.ProcessPower.PnP3dObjects
Partial Module L3DfileFuncs
    ''' <summary>
    ''' Picks the resource text for a group or a block from the UseGroup user setting.
    ''' </summary>
    Public Function NameOfCombination() As String
        If My.VelvavexAcadPlugInSettings.UseGroup Then Return My.Resources.Resources.Group Else Return My.Resources.Resources.Block
    End Function

    ''' <summary>
    ''' The database is opened before the dialog and closed in the Finally. It is therefore closed
    ''' on cancel, after import and on an exception. An exception is shown to the user and leaves
    ''' the function's default return of False.
    ''' </summary>
    Public Function SelectL3DFiles() As Boolean
        Try
            GlobalDbVar.DimDataDb.DBopen()
            Try
                Dim dlgOpenFileDialog As OpenFileDialog = New OpenFileDialog()
                dlgOpenFileDialog.FileName = ""
                dlgOpenFileDialog.Filter = My.Resources.Resources.FileOpenDialog_L3D_FilterText
                dlgOpenFileDialog.Multiselect = True
                dlgOpenFileDialog.InitialDirectory = My.VelvavexAcadPlugInSettings.CurrL3Dpath

                If dlgOpenFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    ' With Multiselect on, FileName holds the first selected file. Its folder is
                    ' saved as the start folder for the next dialog.
                    My.VelvavexAcadPlugInSettings.CurrL3Dpath = Path.GetDirectoryName(dlgOpenFileDialog.FileName)
                    My.VelvavexAcadPlugInSettings.saveUserSettings()
                    OpenL3Ds(dlgOpenFileDialog.FileNames)
                    Return True
                Else
                    Return False
                End If
            Finally
                GlobalDbVar.DimDataDb.DBclose()
            End Try
        Catch ex As System.Exception
            GlobalFunctions.ShowExceptionMessage(ex)
        End Try
    End Function
    ''' <summary>
    ''' Same flow as SelectL3DFiles for a single known path. A missing file returns False without
    ''' touching the settings.
    ''' </summary>
    Public Function ImportL3DFile(ByVal fname As String) As Boolean
        Try
            GlobalDbVar.DimDataDb.DBopen()
            Try
                If File.Exists(fname) Then
                    My.VelvavexAcadPlugInSettings.CurrL3Dpath = Path.GetDirectoryName(fname)
                    My.VelvavexAcadPlugInSettings.saveUserSettings()
                    ' The array has two slots, 0 and 1, and only slot 1 is filled. OpenL3Ds skips
                    ' the empty slot 0. Because UBound is 1, it passes False as the zoom flag.
                    Dim strFiles(1) As String
                    strFiles(1) = fname
                    OpenL3Ds(strFiles)
                    Return True
                Else
                    Return False
                End If
            Finally
                GlobalDbVar.DimDataDb.DBclose()
            End Try
        Catch ex As System.Exception
            GlobalFunctions.ShowExceptionMessage(ex)
        End Try
    End Function
    ''' <summary>
    ''' Processes each non-empty name in order. UseZoomToSupport is True only when the array has
    ''' exactly one element, as with a single file chosen in the dialog.
    ''' </summary>
    Public Function OpenL3Ds(ByRef FileNames() As String) As Boolean
        Dim iRow As Integer
        Dim UBIndex As Integer = UBound(FileNames)
        For iRow = 0 To UBIndex
            If FileNames(iRow) <> Nothing Then
                ProcessL3D(FileNames(iRow), UBIndex = 0)
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Takes the first space-separated token off s and converts it with the local decimal
    ''' separator. For example, s = "12.5 7 A" gives value 12.5 and leaves s = "7 A". With no space
    ''' left, s becomes empty. A non-numeric token throws.
    ''' </summary>
    Public Sub GetFirstDoubleInStr(ByRef s As String, ByRef value As Double)
        s = Trim(s)
        Dim pos As Integer = InStr(1, s, " ", CompareMethod.Text)
        Dim s2 As String
        If pos > 0 Then
            s2 = Left(s, pos - 1)
            s = Trim(Right(s, Len(s) - pos))
        Else
            s2 = s
            s = ""
        End If
        s2 = Replace(s2, ".", Localization.DecimalSeparator)
        value = CType(s2, Double)
    End Sub
    ''' <summary>
    ''' Unlike GetFirstDoubleInStr, s is left unchanged when it holds no space, so a repeated call
    ''' reads the same last token again.
    ''' </summary>
    Public Sub GetFirstIntInStr(ByRef s As String, ByRef value As Integer)
        s = Trim(s)
        Dim pos As Integer = InStr(1, s, " ", CompareMethod.Text)
        If pos > 0 Then
            value = CType((Left(s, pos - 1)), Integer)
            s = Trim(Right(s, Len(s) - pos))
        Else
            value = CType(s, Integer)
        End If
    End Sub
    ''' <summary>
    ''' Returns the first token, or the whole trimmed string when it has no space.
    ''' </summary>
    Public Sub GetFirstStrInStr(ByRef s As String, ByRef value As String)
        s = Trim(s)
        Dim pos As Integer = InStr(1, s, " ", CompareMethod.Text)
        If pos > 0 Then
            value = Trim(Left(s, pos - 1))
            s = Trim(Right(s, Len(s) - pos))
        Else
            value = s
        End If
    End Sub
    ''' <summary>
    ''' get value
    ''' </summary>
    ''' <param name="s">string to parsed</param>
    ''' <param name="ColName">Col. name</param>
    ''' <returns>value</returns>
    Public Function ColValueD(ByRef s As String, ByRef ColName As String) As Double
        ' File values use "." as the decimal point; swapping it for the local separator lets CType
        ' parse them under the current culture.
        Return CType((Replace((ColValueS(s, ColName)), ".", Localization.DecimalSeparator)), Double)
    End Function
    ''' <summary>
    ''' An empty or non-numeric cell makes CType throw.
    ''' </summary>
    Public Function ColValueI(ByRef s As String, ByRef ColName As String) As Integer
        Return CType((ColValueS(s, ColName)), Integer)
    End Function
    ''' <summary>
    ''' Cuts the 1-based, inclusive span [ColStart, ColEnd] that IsHeadline stored for the column,
    ''' then trims it. Before any headline is accepted, the start is 0, and Mid throws for a start
    ''' below 1. A name not in the list gives index -1 and an index error.
    ''' </summary>
    Public Function ColValueS(ByRef s As String, ByRef ColName As String) As String
        Dim pos1, pos2 As Integer
        pos1 = PartlistColumns.ColStart(ColName)
        pos2 = PartlistColumns.ColEnd(ColName)
        Return Trim(Mid(s, pos1, pos2 - pos1 + 1))
    End Function

    'neue Spaltenstruktur
    'Hier alle alle Feld abfüllen die beiden 2D und 3D vorkommen
    Public Sub AddPartListData(ByVal DataLine As String)
        AddPartListData2020(DataLine)
    End Sub
    Public Sub AddPartListData2010(ByVal DataLine As String)
        ' Each call appends one element at a new upper bound; earlier records are kept.
        ReDim Preserve PartListData(UBound(PartListData) + 1)
        With PartListData(UBound(PartListData))
            GetFirstStrInStr(DataLine, .typ)
            GetFirstIntInStr(DataLine, .Ori)
            GetFirstIntInStr(DataLine, .Rot90)
            GetFirstIntInStr(DataLine, .Ori_Bottom)
            GetFirstIntInStr(DataLine, .E_DIM)
            GetFirstIntInStr(DataLine, .pipe)
            GetFirstIntInStr(DataLine, .width)
            GetFirstIntInStr(DataLine, .Xoff)
            GetFirstIntInStr(DataLine, .Yoff)
            GetFirstIntInStr(DataLine, .zoff)
            GetFirstIntInStr(DataLine, .topCon)
        End With
    End Sub
    ''' <summary>
    ''' Every field is read by column name, so the order of the columns in the file does not matter,
    ''' only the headline positions.
    ''' </summary>
    Public Sub AddPartListData2020(ByVal DataLine As String)
        ReDim Preserve PartListData(UBound(PartListData) + 1)
        With PartListData(UBound(PartListData))
            .typ = ColValueS(DataLine, "Type")
            .Ori = ColValueI(DataLine, "Ori")
            .Rot90 = ColValueI(DataLine, "Rot90")
            .Ori_Bottom = ColValueI(DataLine, "Ori_Bottom")
            .E_DIM = ColValueI(DataLine, "E_DIM")
            .pipe = ColValueI(DataLine, "Pipe")
            .width = ColValueI(DataLine, "Width")
            .Xoff = ColValueI(DataLine, "X-Value")
            .Yoff = ColValueI(DataLine, "Y-Value")
            .zoff = ColValueI(DataLine, "Z-Value")
            .topCon = ColValueI(DataLine, "Top-Con")
            'Neue Daten die voun 3D kommen!
            .No = ColValueI(DataLine, "No")
            .Typ_NEW = ColValueS(DataLine, "Typ")
            .Qty = ColValueI(DataLine, "Qty")
            .Weight = ColValueD(DataLine, "Weight")
            .Material = ColValueS(DataLine, "Material")
            .Description = ColValueS(DataLine, "Description")
            .Dimension = ColValueS(DataLine, "Dimension")
        End With
    End Sub
    Public Sub ProcessL3D(ByVal filename As String, ByVal UseZoomToSupport As Boolean)
        ProcessL3D2020(filename, UseZoomToSupport)
    End Sub


    ''' <summary>
    ''' Holds, in shared arrays, where each known column sits in the current part-list headline. The
    ''' arrays are indexed in the order of strNames.
    ''' </summary>
    Public Class PartlistColumns
        Private Const strNames As String = "Type|Ori|Rot90|Ori_Bottom|E_DIM|Pipe|Width|X-Value|Y-Value|Z-Value|Top-Con|No|Typ|Qty|Weight|Material|Description|Dimension"
        Private Shared ReadOnly Names As String() = strNames.Split("|"c)
        Private Shared iColStartOffset() As Integer
        Private Shared iColEndOffset() As Integer

        ''' <summary>
        ''' Resize the arrays holding the column positions to the correct number of elements
        ''' </summary>
        Private Shared Sub RedimPositions()
            ' Creates or enlarges both arrays so that every index of Names is valid. Existing
            ' arrays that are large enough are kept with their values.
            If iColStartOffset Is Nothing Then
                ReDim iColStartOffset(Names.Length - 1)
                ReDim iColEndOffset(Names.Length - 1)
            End If
            If Not iColStartOffset.Length >= Names.Length Then
                ReDim iColStartOffset(Names.Length - 1)
                ReDim iColEndOffset(Names.Length - 1)
            End If
        End Sub

        Private Shared Sub InitPositions()
            RedimPositions()
            For Each iVal As Integer In iColStartOffset
                iVal = 0
            Next
        End Sub
        ''' <summary>
        ''' Get the index of the given column name
        ''' </summary>
        ''' <param name="Name"></param>
        ''' <returns></returns>
        Public Shared ReadOnly Property ColIndex(ByVal Name As String) As Integer
            Get
                ' Exact, case-sensitive match against the fixed list; an unknown name returns -1.
                For i As Integer = 0 To Names.Length - 1
                    If Name = Names(i) Then Return i
                Next
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' Start position of the given column in Partlist headline
        ''' </summary>
        ''' <param name="Index"></param>
        ''' <returns></returns>
        Public Shared ReadOnly Property ColStart(ByVal Index As Integer) As Integer
            Get
                ' Ensures the arrays exist, so a read before any headline returns 0 instead of
                ' failing on Nothing.
                PartlistColumns.RedimPositions()
                Return iColStartOffset(Index)
            End Get
        End Property

        Public Shared ReadOnly Property ColStart(ByVal Name As String) As Integer
            Get
                Return PartlistColumns.ColStart(PartlistColumns.ColIndex(Name))
            End Get
        End Property

        Public Shared ReadOnly Property ColEnd(ByVal Index As Integer) As Integer
            Get
                PartlistColumns.RedimPositions()
                Return iColEndOffset(Index)
            End Get
        End Property

        Public Shared ReadOnly Property ColEnd(ByVal Name As String) As Integer
            Get
                Return PartlistColumns.ColEnd(PartlistColumns.ColIndex(Name))
            End Get
        End Property

        ''' <summary>
        ''' Check if the current line is a headline startin Partlist
        ''' </summary>
        ''' <param name="currentLine"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function IsHeadline(ByVal currentLine As String) As Boolean
            PartlistColumns.InitPositions()
            For i As Integer = 0 To Names.Length - 1
                ' Each name is searched for on its own with a case-sensitive InStr, so columns may
                ' stand in any order. Only a whole word between spaces counts, so "Typ" is not
                ' found inside "Type". The stored position is 1-based.
                iColStartOffset(i) = InStr(" " & currentLine & " ", " " & Names(i) & " ", CompareMethod.Binary)
                ' Any missing column rejects the line at once; offsets of the columns after it are
                ' not set in this call.
                If iColStartOffset(i) < 1 Then
                    Return False
                End If
                ' Regex.Match's start index is 0-based, so starting at the 1-based name start
                ' skips the name's first character. The search finds the last space before the
                ' next header word. For "Type  Ori", Type starts at 1, the match is the space at
                ' 0-based 5, and Type ends at 5. Ori starts at 7.
                Dim m As Match = New Regex(" [^ ]").Match(currentLine, iColStartOffset(i))
                ' A failed match reports Index 0. A real match cannot start at 0 because the
                ' search starts at 1 or later, so this case means the last column, which runs to
                ' the end of the headline.
                If m.Index = 0 Then
                    iColEndOffset(i) = currentLine.Length
                Else
                    iColEndOffset(i) = m.Index
                End If
            Next
            Return True
        End Function
    End Class

    Public Structure PartStructure
        Dim PartNo As String
        Dim Obj As Entity
        Dim Pos As Point3d
        Dim Dreh90 As Boolean
        Dim Kipp As Boolean
    End Structure
End Module
