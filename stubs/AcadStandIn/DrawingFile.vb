' Stand-in drawing file (not the real DWG format), written for this project: saves and loads a Database as
' plain text, one record per line, fields separated by "|" ("\|", "\\" and "\n" inside a field). Blank lines
' and lines starting with "#" are skipped. <h> is a hex handle, or "*" for a new one (hand-written files:
' use handles from 20 up; the default objects - tables, *Model_Space, layer "0", ... - have smaller ones).
' Points and vectors are "x,y,z", numbers use "." as decimal separator, angles are radians.
'
'   ACADSTANDIN DRAWING 1                       first line (written; optional when reading)
'   UNITS|Millimeters                           drawing units
'   VIEW|swiso                                  view set by "-VIEW name"
'   LAYER|<h>|<name>
'   REGAPP|<h>|<name>
'   BLOCK|<h>|<name>|<origin>                   block definition; entity lines up to ENDBLOCK belong to it
'   ENDBLOCK
'   Entity lines (model space outside BLOCK ... ENDBLOCK):
'   LINE|<h>|<layer>|<start>|<end>
'   CIRCLE|<h>|<layer>|<center>|<normal>|<radius>
'   ARC|<h>|<layer>|<center>|<normal>|<radius>|<start angle>|<end angle>
'   POLYLINE3D|<h>|<layer>|<closed 0/1>|<point>|<point>|...
'   SOLID|<h>|<layer>|<point>|<point>|...      a solid as the point cloud that bounds it
'   INSERT|<h>|<layer>|<block name>|<position>, or 16 numbers "m00,m01,...,m33" (block transform, row by row)
'   PIPE|<h>|<layer>|<start>|<end>|<outer diameter>
'   SUPPORT|<h>|<layer>|<symbol block name>|<position>|<rotation>[|<.NET class deriving from Support>]
'   Lines that refer to objects by handle:
'   PORT|<h>|<name>|<position>|<direction>|<dynamic 0/1>|<symbolic 0/1>     a port of part <h>
'   XDATA|<h>|<code>:<value>|<code>:<value>|...  extended data (1010-1013 points, 1040-1042 reals, 1070/1071 integers, else text)
'   GROUP|<h>|<name>|<h1>,<h2>,...              a group of the group dictionary
'   ROW|<h>|<row id>|<class>                    plant data row of object <h> ("-" instead of <h>: a row without object, e.g. a line group)
'   PROP|<row id>|<name>|<value>                plant property
'   REL|<relationship>|<role1>|<row1>|<role2>|<row2>
'   CONN|<h1>|<port1>|<h2>|<port2>              connection of two ports
'
' Example, a drawing with one pipe in line group row 1:
'   PIPE|20|0|0,0,0|5000,0,0|114.3
'   ROW|20|2|Pipe
'   REL|P3dLineGroupPartRelationship|LineGroup|1|Part|2

Imports System.Globalization
Imports System.Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.ProcessPower.PnP3dObjects
Imports Autodesk.ProcessPower.DataLinks

Namespace Autodesk.AutoCAD.DatabaseServices

    Partial Public Class Database
        ''' <summary>Name of the view (e.g. "swiso"); saved with the drawing.</summary>
        Friend Property ViewName As String
    End Class

End Namespace

Namespace AcadStandIn

    Public NotInheritable Class DrawingFile

        Private Sub New()
        End Sub

        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

#Region "Save"

        Public Shared Sub Save(db As Database, path As String)
            Dim out As New List(Of String) From {"ACADSTANDIN DRAWING 1", Rec("UNITS", db.Insunits.ToString())}
            If db.ViewName IsNot Nothing Then out.Add(Rec("VIEW", db.ViewName))
            Dim live As List(Of DBObject) = db.AllObjects.Where(Function(o) Not o.IsErased).ToList()
            Dim fresh As New HashSet(Of Long)(New Database().AllObjects.Select(Function(o) o.Handle.Value))
            For Each o As DBObject In live
                If TypeOf o Is LayerTableRecord AndAlso Not fresh.Contains(o.Handle.Value) Then out.Add(Rec("LAYER", H(o), DirectCast(o, LayerTableRecord).Name))
                If TypeOf o Is RegAppTableRecord AndAlso Not fresh.Contains(o.Handle.Value) Then out.Add(Rec("REGAPP", H(o), DirectCast(o, RegAppTableRecord).Name))
            Next
            Dim ms As BlockTableRecord = DirectCast(db.ModelSpaceId.Target, BlockTableRecord)
            For Each btr As BlockTableRecord In live.OfType(Of BlockTableRecord)()
                If fresh.Contains(btr.Handle.Value) Then Continue For
                out.Add(Rec("BLOCK", H(btr), btr.Name, P(btr.Origin)))
                For Each e As Entity In btr.Entities
                    WriteEntity(out, e)
                Next
                out.Add("ENDBLOCK")
            Next
            For Each e As Entity In ms.Entities
                WriteEntity(out, e)
            Next
            For Each o As DBObject In live
                Dim xd As ResultBuffer = o.XData
                If xd IsNot Nothing Then out.Add(Rec({"XDATA", H(o)}.Concat(xd.AsArray().Select(Function(tv) tv.TypeCode.ToString(Inv) & ":" & V(tv.Value))).ToArray()))
            Next
            Dim gd As DBDictionary = DirectCast(db.GroupDictionaryId.Target, DBDictionary)
            For Each kv As KeyValuePair(Of String, ObjectId) In gd
                Dim g As Group = TryCast(kv.Value.Target, Group)
                If g Is Nothing OrElse g.IsErased Then Continue For
                out.Add(Rec("GROUP", H(g), kv.Key, String.Join(",", g.GetAllEntityIds().Where(Function(id) Not id.IsErased).Select(Function(id) id.Handle.ToString()))))
            Next
            WritePlantData(out, db, live)
            IO.File.WriteAllLines(path, out, New UTF8Encoding(False))
        End Sub

        ''' <summary>
        ''' Only the entity's geometry, layer and ports are written, so its colour, linetype,
        ''' lineweight and any other entity properties are lost on a round trip, whereas a real DWG
        ''' file keeps them.
        ''' </summary>
        Private Shared Sub WriteEntity(out As List(Of String), e As Entity)
            If TypeOf e Is Pipe Then
                Dim pp As Pipe = DirectCast(e, Pipe)
                out.Add(Rec("PIPE", H(e), e.Layer, P(pp.StartPoint), P(pp.EndPoint), D(pp.OuterDiameter)))
            ElseIf TypeOf e Is Support Then
                Dim s As Support = DirectCast(e, Support)
                Dim btr As BlockTableRecord = TryCast(s.SymbolId.Target, BlockTableRecord)
                out.Add(Rec("SUPPORT", H(e), e.Layer, If(btr Is Nothing, "", btr.Name), P(s.Position), D(s.Rotation), s.GetType().FullName))
            ElseIf TypeOf e Is Line Then
                Dim l As Line = DirectCast(e, Line)
                out.Add(Rec("LINE", H(e), e.Layer, P(l.StartPoint), P(l.EndPoint)))
            ElseIf TypeOf e Is Circle Then
                Dim c As Circle = DirectCast(e, Circle)
                out.Add(Rec("CIRCLE", H(e), e.Layer, P(c.Center), P(c.Normal), D(c.Radius)))
            ElseIf TypeOf e Is Arc Then
                Dim a As Arc = DirectCast(e, Arc)
                out.Add(Rec("ARC", H(e), e.Layer, P(a.Center), P(a.Normal), D(a.Radius), D(a.StartAngle), D(a.EndAngle)))
            ElseIf TypeOf e Is Polyline3d Then
                Dim pl As Polyline3d = DirectCast(e, Polyline3d)
                out.Add(Rec({"POLYLINE3D", H(e), e.Layer, If(pl.Closed, "1", "0")}.Concat(pl.Vertices.Select(AddressOf P)).ToArray()))
            ElseIf TypeOf e Is Solid3d Then
                ' Only the bounding points are written, so a reloaded Solid3d holds that point
                ' cloud and nothing more, whereas a real DWG file stores the solid's full body.
                out.Add(Rec({"SOLID", H(e), e.Layer}.Concat(DirectCast(e, Solid3d).BoundingPoints.Select(AddressOf P)).ToArray()))
            ElseIf TypeOf e Is BlockReference Then
                Dim br As BlockReference = DirectCast(e, BlockReference)
                ' The block reference is written as its name and 16-number transform only, so
                ' attribute references are not saved, whereas a real DWG file keeps them with the
                ' insert.
                out.Add(Rec("INSERT", H(e), e.Layer, br.Name, String.Join(",", br.BlockTransform.ToArray().Select(AddressOf D))))
            Else
                ' Any other entity type becomes a "#" line, and Load skips such lines, so the
                ' entity is gone after a save and reload, whereas a real DWG save keeps every
                ' entity type.
                out.Add("# not saved: " & e.GetType().Name & " " & H(e))
                Return
            End If
            If TypeOf e Is Part Then
                For Each pt As Port In DirectCast(e, Part).m_ports
                    out.Add(Rec("PORT", H(e), pt.Name, P(pt.Position), P(pt.Direction), If(pt.IsDynamic, "1", "0"), If(pt.IsSymbolic, "1", "0")))
                Next
            End If
        End Sub

        Private Shared Sub WritePlantData(out As List(Of String), db As Database, live As List(Of DBObject))
            Dim d As PlantLinkData = db.PlantData
            Dim liveHandles As New HashSet(Of Long)(live.Select(Function(o) o.Handle.Value))
            Dim deadRows As New HashSet(Of Integer)
            For Each kv As KeyValuePair(Of Long, Integer) In d.Rows
                If liveHandles.Contains(kv.Key) Then out.Add(Rec("ROW", New Handle(kv.Key).ToString(), kv.Value.ToString(Inv), If(d.ClassOf(kv.Value), ""))) Else deadRows.Add(kv.Value)
            Next
            For Each kv As KeyValuePair(Of Integer, String) In d.Classes
                If Not d.Rows.ContainsValue(kv.Key) Then out.Add(Rec("ROW", "-", kv.Key.ToString(Inv), kv.Value))
            Next
            For Each kv As KeyValuePair(Of Integer, List(Of KeyValuePair(Of String, String))) In d.Props
                If deadRows.Contains(kv.Key) Then Continue For
                For Each p As KeyValuePair(Of String, String) In kv.Value
                    out.Add(Rec("PROP", kv.Key.ToString(Inv), p.Key, p.Value))
                Next
            Next
            For Each r As String() In d.Relations
                out.Add(Rec({"REL"}.Concat(r).ToArray()))
            Next
            For Each c As String() In d.Connections
                If liveHandles.Contains(Long.Parse(c(0), NumberStyles.HexNumber)) AndAlso liveHandles.Contains(Long.Parse(c(2), NumberStyles.HexNumber)) Then out.Add(Rec({"CONN"}.Concat(c).ToArray()))
            Next
        End Sub

        Private Shared Function H(o As DBObject) As String
            Return o.Handle.ToString()
        End Function
        Private Shared Function D(x As Double) As String
            Return x.ToString("R", Inv)
        End Function
        Private Shared Function P(pt As Point3d) As String
            Return D(pt.X) & "," & D(pt.Y) & "," & D(pt.Z)
        End Function
        Private Shared Function P(v As Vector3d) As String
            Return D(v.X) & "," & D(v.Y) & "," & D(v.Z)
        End Function
        Private Shared Function V(value As Object) As String
            If TypeOf value Is Point3d Then Return P(DirectCast(value, Point3d))
            If TypeOf value Is Double Then Return D(CDbl(value))
            Return Convert.ToString(value, Inv)
        End Function

        Private Shared Function Rec(ParamArray fields As String()) As String
            Return String.Join("|", fields.Select(Function(f) If(f, "").Replace("\", "\\").Replace("|", "\|").Replace(vbLf, "\n")))
        End Function

#End Region

#Region "Load"

        ''' <summary>Reads a drawing file into a new Database (errors name the line).</summary>
        Public Shared Function Load(path As String) As Database
            Dim db As New Database()
            Dim recs As New List(Of KeyValuePair(Of Integer, String()))
            Dim n As Integer = 0
            For Each line As String In IO.File.ReadAllLines(path)
                n += 1
                ' Load reads only this text format, so a real binary DWG file fails here with an
                ' "unknown record" error instead of loading the way Database.ReadDwgFile would.
                If line.Trim() = "" OrElse line.TrimStart().StartsWith("#") OrElse line.StartsWith("ACADSTANDIN DRAWING") Then Continue For
                recs.Add(New KeyValuePair(Of Integer, String())(n, SplitRec(line)))
            Next
            Dim nextHandle As Long = db.AllObjects.Max(Function(o) o.Handle.Value)
            For Each r As KeyValuePair(Of Integer, String()) In recs
                Dim hv As Long
                If r.Value.Length > 1 AndAlso IsObjectRecord(r.Value(0)) AndAlso Long.TryParse(r.Value(1), NumberStyles.HexNumber, Inv, hv) Then nextHandle = Math.Max(nextHandle, hv)
            Next
            Dim ld As New Loader With {.Db = db, .NextHandle = nextHandle + 1}
            For pass As Integer = 1 To 3
                For Each r As KeyValuePair(Of Integer, String()) In recs
                    Try
                        ld.Apply(r.Value, pass)
                    Catch ex As Exception
                        Throw New IO.InvalidDataException(path & " line " & r.Key & ": " & ex.Message, ex)
                    End Try
                Next
            Next
            Return db
        End Function

        Private Shared Function IsObjectRecord(kind As String) As Boolean
            Return {"LAYER", "REGAPP", "BLOCK", "LINE", "CIRCLE", "ARC", "POLYLINE3D", "SOLID", "INSERT", "PIPE", "SUPPORT", "GROUP"}.Contains(kind.ToUpperInvariant())
        End Function

        Private Shared Function SplitRec(line As String) As String()
            Dim fields As New List(Of String)
            Dim sb As New StringBuilder
            Dim i As Integer = 0
            While i < line.Length
                Dim c As Char = line(i)
                If c = "\"c AndAlso i + 1 < line.Length Then
                    i += 1
                    sb.Append(If(line(i) = "n"c, ChrW(10), line(i)))
                ElseIf c = "|"c Then
                    fields.Add(sb.ToString())
                    sb.Clear()
                Else
                    sb.Append(c)
                End If
                i += 1
            End While
            fields.Add(sb.ToString())
            Return fields.ToArray()
        End Function

        ''' <summary>Builds the drawing in three passes: 1 tables, blocks, units, view; 2 entities; 3 what refers to them.</summary>
        Private Class Loader
            Friend Db As Database
            Friend NextHandle As Long
            Private m_block As BlockTableRecord

            Private Function Table(Of T As DBObject)(id As ObjectId) As T
                Return DirectCast(id.Target, T)
            End Function

            Private Function Register(obj As DBObject, h As String) As ObjectId
                Dim value As Long
                If h = "*" Then
                    value = NextHandle
                    NextHandle += 1
                Else
                    value = Long.Parse(h, NumberStyles.HexNumber, Inv)
                End If
                Return Db.AddObjectWithHandle(obj, New Handle(value))
            End Function

            Private Function Obj(h As String) As DBObject
                Dim o As DBObject = Db.GetObjectId(False, New Handle(Long.Parse(h, NumberStyles.HexNumber, Inv)), 0).Target
                If o Is Nothing Then Throw New Exception("no object with handle " & h)
                Return o
            End Function

            Private Function Block(name As String) As ObjectId
                Return Table(Of BlockTable)(Db.BlockTableId)(name)
            End Function

            Friend Sub Apply(f As String(), pass As Integer)
                Dim kind As String = f(0).Trim().ToUpperInvariant()
                Select Case pass
                    Case 1
                        Select Case kind
                            Case "UNITS" : Db.Insunits = CType([Enum].Parse(GetType(UnitsValue), f(1), True), UnitsValue)
                            Case "VIEW" : Db.ViewName = f(1)
                            Case "LAYER"
                                Dim r As New LayerTableRecord With {.Name = f(2)}
                                Register(r, f(1))
                                Table(Of LayerTable)(Db.LayerTableId).Add(r)
                            Case "REGAPP"
                                Dim r As New RegAppTableRecord With {.Name = f(2)}
                                Register(r, f(1))
                                Table(Of RegAppTable)(Db.RegAppTableId).Add(r)
                            Case "BLOCK"
                                Dim r As New BlockTableRecord With {.Name = f(2), .Origin = Pt(f(3))}
                                Register(r, f(1))
                                Table(Of BlockTable)(Db.BlockTableId).Add(r)
                            Case "ENDBLOCK", "LINE", "CIRCLE", "ARC", "POLYLINE3D", "SOLID", "INSERT", "PIPE", "SUPPORT",
                                 "PORT", "XDATA", "GROUP", "ROW", "PROP", "REL", "CONN"
                            Case Else
                                Throw New Exception("unknown record " & f(0))
                        End Select
                    Case 2
                        Select Case kind
                            Case "BLOCK" : m_block = Table(Of BlockTableRecord)(Block(f(2)))
                            Case "ENDBLOCK" : m_block = Nothing
                            Case "LINE", "CIRCLE", "ARC", "POLYLINE3D", "SOLID", "INSERT", "PIPE", "SUPPORT"
                                Dim e As Entity = MakeEntity(kind, f)
                                e.Layer = f(2)
                                Register(e, f(1))
                                If m_block IsNot Nothing Then m_block.AppendEntity(e) Else Table(Of BlockTableRecord)(Db.ModelSpaceId).AppendEntity(e)
                        End Select
                    Case 3
                        Dim pd As PlantLinkData = Db.PlantData
                        Select Case kind
                            Case "PORT"
                                DirectCast(Obj(f(1)), Part).AddPort(New Port With {.Name = f(2), .Position = Pt(f(3)), .Direction = Pt(f(4)).GetAsVector(), .IsDynamic = f(5) = "1", .IsSymbolic = f.Length > 6 AndAlso f(6) = "1"})
                            Case "XDATA"
                                Obj(f(1)).XData = New ResultBuffer(f.Skip(2).Select(AddressOf ParseTypedValue).ToArray())
                            Case "GROUP"
                                Dim g As New Group
                                Register(g, f(1))
                                Table(Of DBDictionary)(Db.GroupDictionaryId).SetAt(f(2), g)
                                For Each hx As String In f(3).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                                    g.Append(Obj(hx.Trim()).ObjectId)
                                Next
                            Case "ROW"
                                Dim row As Integer = Integer.Parse(f(2), Inv)
                                If f(1) <> "-" Then pd.Rows(Obj(f(1)).Handle.Value) = row
                                pd.ClassOf(row) = If(f.Length > 3, f(3), "")
                            Case "PROP"
                                pd.PropsOf(Integer.Parse(f(1), Inv)).Add(New KeyValuePair(Of String, String)(f(2), f(3)))
                            Case "REL"
                                pd.Relations.Add(New String() {f(1), f(2), Integer.Parse(f(3), Inv).ToString(), f(4), Integer.Parse(f(5), Inv).ToString()})
                            Case "CONN"
                                pd.Connections.Add(New String() {Obj(f(1)).Handle.ToString(), f(2), Obj(f(3)).Handle.ToString(), f(4)})
                        End Select
                End Select
            End Sub

            Private Function MakeEntity(kind As String, f As String()) As Entity
                Select Case kind
                    Case "LINE" : Return New Line(Pt(f(3)), Pt(f(4)))
                    Case "CIRCLE" : Return New Circle(Pt(f(3)), Pt(f(4)).GetAsVector(), Num(f(5)))
                    Case "ARC" : Return New Arc(Pt(f(3)), Pt(f(4)).GetAsVector(), Num(f(5)), Num(f(6)), Num(f(7)))
                    Case "POLYLINE3D"
                        Dim pts As New Point3dCollection
                        For Each s As String In f.Skip(4)
                            pts.Add(Pt(s))
                        Next
                        Return New Polyline3d(Poly3dType.SimplePoly, pts, f(3) = "1")
                    Case "SOLID"
                        Dim s3 As New Solid3d
                        s3.BoundingPoints.AddRange(f.Skip(3).Select(AddressOf Pt))
                        Return s3
                    Case "INSERT"
                        Dim br As New BlockReference(Point3d.Origin, Block(f(3)))
                        Dim m As Double() = f(4).Split(","c).Select(AddressOf Num).ToArray()
                        br.BlockTransform = If(m.Length = 16, New Matrix3d(m), Matrix3d.Displacement(Pt(f(4)).GetAsVector()))
                        Return br
                    Case "PIPE" : Return New Pipe(Pt(f(3)), Pt(f(4)), Num(f(5)))
                    Case Else ' SUPPORT
                        Dim t As Type = If(f.Length > 6, AppDomain.CurrentDomain.GetAssemblies().Select(Function(a) a.GetType(f(6), False)).FirstOrDefault(Function(x) x IsNot Nothing), Nothing)
                        Dim s As Support = If(t IsNot Nothing AndAlso GetType(Support).IsAssignableFrom(t), DirectCast(Activator.CreateInstance(t), Support), New Support)
                        If f(3) <> "" Then s.SymbolId = Block(f(3))
                        s.Position = Pt(f(4))
                        s.Rotation = Num(f(5))
                        Return s
                End Select
            End Function

            Private Shared Function ParseTypedValue(field As String) As TypedValue
                Dim i As Integer = field.IndexOf(":"c)
                Dim code As Integer = Integer.Parse(field.Substring(0, i), Inv)
                Dim s As String = field.Substring(i + 1)
                Select Case code
                    Case 1010 To 1013 : Return New TypedValue(code, Pt(s))
                    Case 1040 To 1042 : Return New TypedValue(code, Num(s))
                    Case 1070 : Return New TypedValue(code, Short.Parse(s, Inv))
                    Case 1071 : Return New TypedValue(code, Integer.Parse(s, Inv))
                    Case Else : Return New TypedValue(code, s)
                End Select
            End Function
        End Class

        Private Shared Function Num(s As String) As Double
            Return Double.Parse(s.Trim(), NumberStyles.Float, Inv)
        End Function

        Private Shared Function Pt(s As String) As Point3d
            Dim v As Double() = s.Split(","c).Select(AddressOf Num).ToArray()
            If v.Length = 2 Then Return New Point3d(v(0), v(1), 0)
            If v.Length <> 3 Then Throw New FormatException("not a point: " & s)
            Return New Point3d(v(0), v(1), v(2))
        End Function

#End Region

    End Class

End Namespace
