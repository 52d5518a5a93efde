' Stand-in for the external VELVAVEX program (not the real one), written for this project: the COM server
' "velvavex2010.Application" that the plug-in starts with CreateObject (Mono's VB runtime finds this class by
' its ProgId among the assemblies beside the host program, where the build copies it: Velvavex.vbproj). It
' holds only the members the plug-in calls. The VELVAVEX project directory keeps one plain file per support,
' <hanger mark>.l3d: the support as designed, in the L3D format the plug-in imports (key lines, then the part
' list; lengths in mm).
'
' Return codes: 0 done, 1 the support doesn't exist in the project, -1 the project directory doesn't exist,
' -2 the project directory is not specified, -99 the support file could not be deleted.

Imports System.Globalization
Imports System.Runtime.InteropServices

<ProgId("velvavex2010.Application")>
Public Class Application

    Private Const CLAMP As String = "431115"        ' pipe clamp, pipe centre e below its pin
    Private Const RISER_CLAMP As String = "441111"  ' clamp of a vertical pipe
    Private Const SHELL As String = "541119"        ' half shell under the pipe
    Private Const LUG As String = "352115"          ' lug at the building, e high
    Private Const ROD As String = "302115"          ' rod between two pins, E from Emin to Emax
    Private Const SPRING As String = "292115"       ' spring support, E high

    ''' <summary>
    ''' Designs a support of the configuration (VELVAVEX numbers 13, 30, 29, 2, 17 for a horizontal pipe, 32
    ''' and 35 for a vertical one) from the points (x, y, z in mm, world) and writes its file. An empty hanger
    ''' mark makes a new support with the next free mark, a given one designs that support again. Gives back
    ''' the mark and the file.
    ''' </summary>
    Public Function DesignSupport(ByRef HangerMarkNo As String, DrawingNo As String, ProjectDirectory As String, ConfigNo As Integer,
                                  PipeCenter As Double(), SupportOrientation As Double(), ConPoint As Double(), ConPointNormal As Double(),
                                  ConPoint2 As Double(), ConPoint2Normal As Double(), PipeDiameter As Double, Trapeze2Zoffset As Double,
                                  Width As Double, ByRef L3DFileName As String) As Integer
        Dim ret As Integer = CheckDirectory(ProjectDirectory)
        If ret <> 0 Then Return ret
        If HangerMarkNo = "" Then
            HangerMarkNo = NextMark(ProjectDirectory)
        ElseIf Not File.Exists(SupportFile(HangerMarkNo, ProjectDirectory)) Then
            Return 1
        End If

        ' Support frame: origin at the pipe centre, X the support orientation laid flat, Y across, Z up.
        Dim ox As Double = SupportOrientation(0), oy As Double = SupportOrientation(1)
        Dim len As Double = Math.Sqrt(ox * ox + oy * oy)
        If len < 0.000001 Then
            ox = 1 : oy = 0
        Else
            ox /= len : oy /= len
        End If
        Dim toLocal = Function(p As Double()) New Double() {
            (p(0) - PipeCenter(0)) * ox + (p(1) - PipeCenter(1)) * oy,
            -(p(0) - PipeCenter(0)) * oy + (p(1) - PipeCenter(1)) * ox,
            p(2) - PipeCenter(2)}
        Dim c1 As Double() = toLocal(ConPoint), c2 As Double() = toLocal(ConPoint2)
        Dim r As Double = PipeDiameter / 2
        Dim e43 As Double = Catalog.Value("TYP43", CLAMP, "e")
        Dim e35 As Double = Catalog.Value("TYP35", LUG, "e")

        Dim parts As New List(Of String())
        Dim w As Double = 0, wDB As Double = 0
        Dim conPts As New List(Of Double()) From {ConPoint}
        Select Case ConfigNo
            Case 13 ' rod hanger: clamp, rods up to the lug at the connection point
                AddPart(parts, CLAMP, 0, 0, 0, 0, e43, PipeDiameter, "Pipe clamp")
                AddRods(parts, e43, c1(2) - e35, 0, PipeDiameter)
                AddLug(parts, 0, c1(2), ConPointNormal, PipeDiameter)
            Case 30 ' clamp on a foot standing at the connection point
                Dim d As Double = -c1(2)
                AddPart(parts, CLAMP, 0, 0, 0, 0, e43, PipeDiameter, "Pipe clamp")
                Dim foot As String() = If(d <= Catalog.Value("TYP58_12", "581111", "Emax"), {"581111", "TYP58_12"}, {"581113", "TYP58_3456"})
                AddPart(parts, foot(0), d, 0, 0, 0, -d, PipeDiameter, "Pipe foot", 1)
            Case 29 ' half shell on a spring support standing at the connection point
                Dim d As Double = -c1(2)
                AddPart(parts, SHELL, 0, 0, 0, 0, 0, PipeDiameter, "Half shell")
                AddPart(parts, SPRING, d - r, 0, 0, 0, -d, PipeDiameter, "Spring support", 1)
            Case 2, 32 ' trapeze under the pipe (the clamp arms at a vertical pipe), a rod up to each connection point
                conPts.Add(ConPoint2)
                w = Math.Abs(c1(1) - c2(1))
                Dim top As Double = If(ConfigNo = 2, -r, 0)
                Dim beam As Dictionary(Of String, String) = ChooseBeam(w, wDB)
                Dim e79 As Double = Double.Parse(beam("E"), CultureInfo.InvariantCulture)
                Dim u79 As Double = Double.Parse(beam("U"), CultureInfo.InvariantCulture)
                AddPart(parts, If(ConfigNo = 2, SHELL, RISER_CLAMP), 0, 0, 0, 0, 0, PipeDiameter, If(ConfigNo = 2, "Half shell", "Riser clamp"))
                AddPart(parts, beam("TYPNR"), 0, w, 0, (c1(1) + c2(1)) / 2, top - e79, PipeDiameter, "Trapeze")
                For Each c As Double() In {c1, c2}
                    AddRods(parts, top - u79 / 2, c(2) - e35, c(1), PipeDiameter)
                Next
                AddLug(parts, c1(1), c1(2), ConPointNormal, PipeDiameter)
                AddLug(parts, c2(1), c2(2), ConPoint2Normal, PipeDiameter)
            Case 17, 35 ' lower trapeze, side rods to the upper trapeze at the trapeze point, one rod up to the connection point
                conPts.Add(ConPoint2)
                w = 2 * Math.Abs(c2(1))
                Dim low As Double = If(ConfigNo = 17, -r, 0)
                Dim beam As Dictionary(Of String, String) = ChooseBeam(w, wDB)
                Dim e79 As Double = Double.Parse(beam("E"), CultureInfo.InvariantCulture)
                Dim u79 As Double = Double.Parse(beam("U"), CultureInfo.InvariantCulture)
                AddPart(parts, If(ConfigNo = 17, SHELL, RISER_CLAMP), 0, 0, 0, 0, 0, PipeDiameter, If(ConfigNo = 17, "Half shell", "Riser clamp"))
                AddPart(parts, beam("TYPNR"), 0, w, 0, 0, low - e79, PipeDiameter, "Trapeze")
                AddPart(parts, beam("TYPNR"), 0, w, 0, 0, c2(2) - e79, PipeDiameter, "Trapeze")
                AddRods(parts, low - u79 / 2, c2(2) - u79 / 2, -w / 2, PipeDiameter)
                AddRods(parts, low - u79 / 2, c2(2) - u79 / 2, w / 2, PipeDiameter)
                AddRods(parts, c2(2), c1(2) - e35, 0, PipeDiameter)
                AddLug(parts, 0, c1(2), ConPointNormal, PipeDiameter)
            Case Else
                Throw New ArgumentException("VELVAVEX configuration " & ConfigNo & " unknown")
        End Select

        Dim lines As New List(Of String) From {
            "Hangermark " & HangerMarkNo,
            "height " & Num(c1(2)),
            "breiteEingabe " & Num(w),
            "breiteDB " & Num(wDB),
            "Xcoor " & Num(PipeCenter(0)),
            "Ycoor " & Num(PipeCenter(1)),
            "Zcoor " & Num(PipeCenter(2)),
            "Zangle " & Num(Math.Atan2(oy, ox) * 180 / Math.PI),
            "PipeCenter " & Num(PipeCenter(0)) & " " & Num(PipeCenter(1)) & " " & Num(PipeCenter(2))}
        For Each c As Double() In conPts
            lines.Add("ConPt " & Num(c(0)) & " " & Num(c(1)) & " " & Num(c(2)))
        Next
        lines.Add(Row(COLUMNS))
        For i As Integer = 0 To parts.Count - 1
            parts(i)(0) = (i + 1).ToString(CultureInfo.InvariantCulture)
            lines.Add(Row(parts(i)))
        Next
        L3DFileName = SupportFile(HangerMarkNo, ProjectDirectory)
        File.WriteAllLines(L3DFileName, lines)
        Return 0
    End Function

    ''' <summary>Deletes the support's file from the project directory.</summary>
    Public Function DeleteSupport(HangerMarkNo As String, DrawingNo As String, ProjectDirectory As String) As Integer
        Dim ret As Integer = CheckDirectory(ProjectDirectory)
        If ret <> 0 Then Return ret
        Dim f As String = SupportFile(HangerMarkNo, ProjectDirectory)
        If Not File.Exists(f) Then Return 1
        Try
            File.Delete(f)
        Catch ex As IOException
            Return -99
        End Try
        Return 0
    End Function

    Private Shared Function CheckDirectory(dir As String) As Integer
        If String.IsNullOrEmpty(dir) Then Return -2
        If Not Directory.Exists(dir) Then Return -1
        Return 0
    End Function

    Private Shared Function SupportFile(mark As String, dir As String) As String
        Return Path.Combine(dir, mark & ".l3d")
    End Function

    ' H0001, H0002, ...: one more than the highest mark in the project.
    Private Shared Function NextMark(dir As String) As String
        Dim n As Integer = 0
        For Each f As String In Directory.GetFiles(dir, "H*.l3d")
            Dim k As Integer
            If Integer.TryParse(Path.GetFileNameWithoutExtension(f).Substring(1), k) Then n = Math.Max(n, k)
        Next
        Return "H" & (n + 1).ToString("0000")
    End Function

    ' The crossbeam of the shortest length not below the width.
    Private Shared Function ChooseBeam(width As Double, ByRef length As Double) As Dictionary(Of String, String)
        Dim beam As Dictionary(Of String, String) = Catalog.Rows("TYP79_34_39").
            Where(Function(b) Double.Parse(b("L"), CultureInfo.InvariantCulture) >= width).
            OrderBy(Function(b) Double.Parse(b("L"), CultureInfo.InvariantCulture)).FirstOrDefault()
        If beam Is Nothing Then Throw New ArgumentException("VELVAVEX: no crossbeam for a width of " & Num(width) & " mm in the catalog")
        length = Double.Parse(beam("L"), CultureInfo.InvariantCulture)
        Return beam
    End Function

    ' Rods from the pin at bottom to the pin at top, as many in a row as the longest rod needs.
    Private Shared Sub AddRods(parts As List(Of String()), bottom As Double, top As Double, y As Double, pipe As Double)
        Dim length As Double = top - bottom
        Dim n As Integer = Math.Max(1, CInt(Math.Ceiling(length / Catalog.Value("TYP30", ROD, "Emax"))))
        For k As Integer = 0 To n - 1
            AddPart(parts, ROD, length / n, 0, 0, y, top - k * length / n, pipe, "Rod")
        Next
    End Sub

    ' The lug whose top is the connection point; turned when the connection runs along Y.
    Private Shared Sub AddLug(parts As List(Of String()), y As Double, z As Double, normal As Double(), pipe As Double)
        Dim e As Double = Catalog.Value("TYP35", LUG, "e")
        AddPart(parts, LUG, e, 0, 0, y, z - e, pipe, "Lug", 1, If(Math.Abs(normal(1)) > Math.Abs(normal(0)), 1, 0))
    End Sub

    Private Shared ReadOnly COLUMNS As String() = {"No", "Typ", "Qty", "Weight", "Material", "Description", "Dimension", "Type", "Ori", "Rot90",
                                                   "Ori_Bottom", "E_DIM", "Pipe", "Width", "X-Value", "Y-Value", "Z-Value", "Top-Con"}
    Private Shared ReadOnly WIDTHS As Integer() = {4, 4, 3, 6, 8, 16, 12, 8, 3, 5, 10, 6, 5, 6, 8, 8, 8, 7}

    Private Shared Sub AddPart(parts As List(Of String()), typ As String, e As Double, width As Double, x As Double, y As Double, z As Double,
                               pipe As Double, description As String, Optional topCon As Integer = 0, Optional rot90 As Integer = 0)
        parts.Add({"", typ.Substring(0, 2), "1", "0", "S235", description, If(e = 0, "", "E=" & Whole(e)), typ, "0", rot90.ToString(),
                   "0", Whole(e), Whole(pipe), Whole(width), Whole(x), Whole(y), Whole(z), topCon.ToString()})
    End Sub

    ' The part list columns at fixed places, one space between them.
    Private Shared Function Row(fields As String()) As String
        Return String.Join(" ", fields.Select(Function(f, i) f.PadRight(WIDTHS(i))))
    End Function

    Private Shared Function Whole(v As Double) As String
        Return CInt(Math.Round(v)).ToString(CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Num(v As Double) As String
        Return Math.Round(v, 3).ToString(CultureInfo.InvariantCulture)
    End Function

End Class
