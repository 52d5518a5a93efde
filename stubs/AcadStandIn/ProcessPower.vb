' Stand-in for the Plant 3D .NET API (not the real product), written for this project:
' Autodesk.ProcessPower.* - the current project (a folder given to the host), its categories (read from
' <project>/ProjectCategories.txt), the data links (properties and relations per drawing) and the plant
' objects Pipe and Support with their ports.
'
' ProjectCategories.txt: one line per entry, "Category|Key|Value" ('#' starts a comment line). A value that is a
' relative path (starts with "." or contains "/" or "\") is resolved against the project folder.

Imports System.Collections.Specialized
Imports System.Globalization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.ProcessPower.ProjectManager
Imports Autodesk.ProcessPower.PnP3dObjects

Namespace Autodesk.ProcessPower.PlantInstance

    Public Class PlantApplication
        Private Shared s_project As PlantProject

        ''' <summary>The project of the folder the host was started with; Nothing when none.</summary>
        Public Shared ReadOnly Property CurrentProject As PlantProject
            Get
                ' This stub builds the project from the folder the host was started with, and
                ' builds it again whenever that folder changes. In Plant 3D, the current project
                ' is the one open in the application.
                Dim folder As String = AcadStandIn.Host.ProjectFolder
                If folder Is Nothing Then Return Nothing
                If s_project Is Nothing OrElse s_project.ProjectFolderPath <> folder Then s_project = New PlantProject(folder)
                Return s_project
            End Get
        End Property
    End Class

End Namespace

Namespace Autodesk.ProcessPower.ProjectManager

    Public Enum CategoryType
        User = 0
    End Enum

    ''' <summary>How the active drawing relates to the current project.</summary>
    Public Enum DwgProject
        NotAssociatedAtAll = 0
        Current = 1
        Internal = 2
    End Enum

    Public Class PlantProject
        Private ReadOnly m_parts As ProjectPartCollection

        Friend Sub New(folder As String)
            ProjectFolderPath = folder
            m_parts = New ProjectPartCollection(Me)
        End Sub

        Public ReadOnly Property ProjectFolderPath As String

        Public ReadOnly Property ProjectParts As ProjectPartCollection
            Get
                Return m_parts
            End Get
        End Property
    End Class

    ''' <summary>The project parts by name: "PnId" and "Piping" (Nothing for any other name).</summary>
    Public Class ProjectPartCollection
        Private ReadOnly m_pnid As Project
        Private ReadOnly m_piping As Project

        Friend Sub New(owner As PlantProject)
            m_pnid = New Project(owner)
            m_piping = New P3dProjectParts.PipingProject(owner)
        End Sub

        Default Public ReadOnly Property Item(name As String) As Project
            Get
                If String.Equals(name, "PnId", StringComparison.OrdinalIgnoreCase) Then Return m_pnid
                If String.Equals(name, "Piping", StringComparison.OrdinalIgnoreCase) Then Return m_piping
                Return Nothing
            End Get
        End Property
    End Class

    Public Class Project
        Private ReadOnly m_owner As PlantProject
        Private ReadOnly m_dlm As New DataLinks.DataLinksManager

        Friend Sub New(owner As PlantProject)
            m_owner = owner
        End Sub

        Public ReadOnly Property DataLinksManager As DataLinks.DataLinksManager
            Get
                Return m_dlm
            End Get
        End Property

        ' The lines of ProjectCategories.txt as (category, key, value).
        Private Function Entries() As List(Of String())
            Dim list As New List(Of String())
            Dim file As String = IO.Path.Combine(m_owner.ProjectFolderPath, "ProjectCategories.txt")
            If Not IO.File.Exists(file) Then Return list
            For Each line As String In IO.File.ReadAllLines(file)
                If line.Trim() = "" OrElse line.TrimStart().StartsWith("#") Then Continue For
                Dim f As String() = line.Split("|"c)
                If f.Length < 3 Then Continue For
                Dim v As String = String.Join("|", f.Skip(2)).Trim()
                If Not IO.Path.IsPathRooted(v) AndAlso (v.StartsWith(".") OrElse v.Contains("/") OrElse v.Contains("\")) Then
                    v = IO.Path.GetFullPath(IO.Path.Combine(m_owner.ProjectFolderPath, v.Replace("\"c, IO.Path.DirectorySeparatorChar)))
                End If
                list.Add(New String() {f(0).Trim(), f(1).Trim(), v})
            Next
            Return list
        End Function

        ''' <summary>
        ''' The type argument is ignored here, so every distinct category name in
        ''' ProjectCategories.txt is returned. The Plant 3D method lists only the categories of the
        ''' type it is given.
        ''' </summary>
        Public Function GetCategoryNames(type As CategoryType) As List(Of String)
            Return Entries().Select(Function(e) e(0)).Distinct(StringComparer.OrdinalIgnoreCase).ToList()
        End Function

        ''' <summary>
        ''' The type argument is ignored here as well. Details come from every line whose category
        ''' matches the name, with no case distinction, whatever type is asked for.
        ''' </summary>
        Public Function GetCategoryDetails(type As CategoryType, categoryName As String) As List(Of KeyValuePair(Of String, String))
            Return Entries().Where(Function(e) e(0).Equals(categoryName, StringComparison.OrdinalIgnoreCase)).
                Select(Function(e) New KeyValuePair(Of String, String)(e(1), e(2))).ToList()
        End Function
    End Class

    Public Class PnPProjectUtils
        ''' <summary>Current when the active drawing's file lies inside the project folder, else NotAssociatedAtAll.
        ''' Returns the project folder and the drawing's full name.</summary>
        Public Shared Function DoesCurrentDwgBelongtoCurrentProject(ByRef projectFolder As String, ByRef dwgName As String) As DwgProject
            Dim prj As PlantProject = PlantInstance.PlantApplication.CurrentProject
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            projectFolder = If(prj Is Nothing, "", prj.ProjectFolderPath)
            dwgName = If(doc Is Nothing, "", doc.Name)
            If prj Is Nothing OrElse doc Is Nothing Then Return DwgProject.NotAssociatedAtAll
            Dim root As String = IO.Path.GetFullPath(prj.ProjectFolderPath).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
            If IO.Path.GetFullPath(doc.Name).StartsWith(root, StringComparison.Ordinal) Then Return DwgProject.Current
            Return DwgProject.NotAssociatedAtAll
        End Function
    End Class

End Namespace

Namespace Autodesk.ProcessPower.P3dProjectParts

    Public Class PipingProject
        Inherits ProjectManager.Project

        Private ReadOnly m_dlm3d As New PnP3dDataLinks.DataLinksManager3d

        Friend Sub New(owner As ProjectManager.PlantProject)
            MyBase.New(owner)
        End Sub

        Public ReadOnly Property DataLinksManager3d As PnP3dDataLinks.DataLinksManager3d
            Get
                Return m_dlm3d
            End Get
        End Property
    End Class

End Namespace

Namespace Autodesk.ProcessPower.PnP3dDataLinks

    ''' <summary>Only held by the code; no member is used.</summary>
    Public Class DataLinksManager3d
        Friend Sub New()
        End Sub
    End Class

End Namespace

Namespace Autodesk.ProcessPower.DataObjects

    Public Class PnPRowIdArray
        Implements IEnumerable(Of Integer)

        Private ReadOnly m_rows As List(Of Integer)

        Friend Sub New(rows As IEnumerable(Of Integer))
            m_rows = rows.ToList()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_rows.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Integer
            Get
                Return m_rows(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Integer) Implements IEnumerable(Of Integer).GetEnumerator
            Return m_rows.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace

Namespace Autodesk.ProcessPower.DataLinks

    ''' <summary>Rows, properties and relations of the plant objects; works on the drawing of the object
    ''' (or the working drawing for row-only calls).</summary>
    Public Class DataLinksManager
        Friend Sub New()
        End Sub

        Private Shared Function Data(db As Database) As PlantLinkData
            If db Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.NotInDatabase, "No drawing")
            Return db.PlantData
        End Function

        ''' <summary>Stores the properties (names(i) = values(i)) of the object under class className; returns its row id.</summary>
        Public Function CreateLinkSetProperties(objectId As ObjectId, className As String, names As StringCollection, values As StringCollection) As Integer
            If names.Count <> values.Count Then Throw New ArgumentException("names and values differ in length")
            Dim d As PlantLinkData = Data(objectId.Database)
            Dim row As Integer = d.RowOf(objectId.Handle.Value, True)
            d.ClassOf(row) = className
            Dim props As List(Of KeyValuePair(Of String, String)) = d.PropsOf(row)
            For i As Integer = 0 To names.Count - 1
                props.RemoveAll(Function(p) p.Key.Equals(names(i), StringComparison.OrdinalIgnoreCase))
                props.Add(New KeyValuePair(Of String, String)(names(i), values(i)))
            Next
            Return row
        End Function

        ''' <summary>Row id of the object (plant objects get one on first use); -1 for other objects.</summary>
        Public Function FindAcPpRowId(objectId As ObjectId) As Integer
            Dim d As PlantLinkData = Data(objectId.Database)
            Return d.RowOf(objectId.Handle.Value, TypeOf objectId.Target Is Part)
        End Function

        ''' <summary>Rows in role2 related to row rowId in role1 by relationship relType.</summary>
        Public Function GetRelatedRowIds(relType As String, role1 As String, rowId As Integer, role2 As String) As DataObjects.PnPRowIdArray
            Return New DataObjects.PnPRowIdArray(Data(HostApplicationServices.WorkingDatabase).Related(relType, role1, rowId, role2))
        End Function

        Public Sub Relate(relType As String, role1 As String, rowId1 As Integer, role2 As String, rowId2 As Integer)
            Dim d As PlantLinkData = Data(HostApplicationServices.WorkingDatabase)
            If Not d.Related(relType, role1, rowId1, role2).Contains(rowId2) Then d.Relations.Add(New String() {relType, role1, rowId1.ToString(), role2, rowId2.ToString()})
        End Sub
    End Class

    ''' <summary>Plant data of one drawing (saved with it, see DrawingFile.vb).</summary>
    Friend Class PlantLinkData
        Friend ReadOnly Rows As New Dictionary(Of Long, Integer)              ' handle -> row
        Friend ReadOnly Classes As New Dictionary(Of Integer, String)         ' row -> class
        Friend ReadOnly Props As New Dictionary(Of Integer, List(Of KeyValuePair(Of String, String)))
        Friend ReadOnly Relations As New List(Of String())                     ' type, role1, row1, role2, row2
        Friend ReadOnly Connections As New List(Of String())                   ' handle1, port1, handle2, port2 (hex handles)
        Friend NextRow As Integer = 1

        Friend Function RowOf(handle As Long, create As Boolean) As Integer
            Dim r As Integer
            If Rows.TryGetValue(handle, r) Then Return r
            If Not create Then Return -1
            r = NextFreeRow()
            Rows(handle) = r
            Return r
        End Function

        Friend Function NextFreeRow() As Integer
            Dim used As New HashSet(Of Integer)(Rows.Values)
            For Each rel As String() In Relations
                used.Add(CInt(rel(2)))
                used.Add(CInt(rel(4)))
            Next
            While used.Contains(NextRow)
                NextRow += 1
            End While
            NextRow += 1
            Return NextRow - 1
        End Function

        Friend Property ClassOf(row As Integer) As String
            Get
                Dim c As String = Nothing
                Classes.TryGetValue(row, c)
                Return c
            End Get
            Set(value As String)
                Classes(row) = value
            End Set
        End Property

        Friend Function PropsOf(row As Integer) As List(Of KeyValuePair(Of String, String))
            Dim p As List(Of KeyValuePair(Of String, String)) = Nothing
            If Not Props.TryGetValue(row, p) Then
                p = New List(Of KeyValuePair(Of String, String))
                Props(row) = p
            End If
            Return p
        End Function

        Friend Function Related(relType As String, role1 As String, row As Integer, role2 As String) As List(Of Integer)
            Dim result As New List(Of Integer)
            Dim s As String = row.ToString()
            For Each r As String() In Relations
                If Not r(0).Equals(relType, StringComparison.OrdinalIgnoreCase) Then Continue For
                If r(1).Equals(role1, StringComparison.OrdinalIgnoreCase) AndAlso r(2) = s AndAlso r(3).Equals(role2, StringComparison.OrdinalIgnoreCase) Then result.Add(CInt(r(4)))
                If r(3).Equals(role1, StringComparison.OrdinalIgnoreCase) AndAlso r(4) = s AndAlso r(1).Equals(role2, StringComparison.OrdinalIgnoreCase) Then result.Add(CInt(r(2)))
            Next
            Return result
        End Function

        ''' <summary>"row N Class name=value; ..." for LIST ("" when the object has no row).</summary>
        Friend Shared Function Describe(obj As DBObject) As String
            If obj.Database Is Nothing Then Return ""
            Dim d As PlantLinkData = obj.Database.PlantData
            Dim row As Integer = d.RowOf(obj.Handle.Value, False)
            If row < 0 Then Return ""
            Dim s As String = "row " & row & " " & If(d.ClassOf(row), "")
            Dim props As List(Of KeyValuePair(Of String, String)) = Nothing
            If d.Props.TryGetValue(row, props) Then s &= " " & String.Join("; ", props.Select(Function(p) p.Key & "=" & p.Value))
            Dim rels As IEnumerable(Of String) = d.Relations.Where(Function(r) r(2) = row.ToString() OrElse r(4) = row.ToString()).
                Select(Function(r) r(0) & ":" & r(1) & "=" & r(2) & "," & r(3) & "=" & r(4))
            If rels.Any() Then s &= " | relations " & String.Join(" ", rels)
            Return s.TrimEnd()
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices

    Partial Public Class Database
        Private m_plantData As Autodesk.ProcessPower.DataLinks.PlantLinkData

        Friend ReadOnly Property PlantData As Autodesk.ProcessPower.DataLinks.PlantLinkData
            Get
                If m_plantData Is Nothing Then m_plantData = New Autodesk.ProcessPower.DataLinks.PlantLinkData
                Return m_plantData
            End Get
        End Property
    End Class

End Namespace

Namespace Autodesk.ProcessPower.PnP3dObjects

    <Flags>
    Public Enum PortType
        [Static] = 1
        Dynamic = 2
        AllFlags = 3
    End Enum

    Public Class Port
        Public Sub New()
        End Sub
        Public Property Name As String
        Public Property Position As Point3d
        Public Property Direction As Vector3d
        Public Property IsDynamic As Boolean
        Public Property IsSymbolic As Boolean

        Friend Sub TransformBy(m As Matrix3d)
            Position = Position.TransformBy(m)
            Direction = Direction.TransformBy(m)
        End Sub
    End Class

    Public Class PortCollection
        Implements IEnumerable(Of Port)

        Private ReadOnly m_ports As List(Of Port)

        Friend Sub New(ports As IEnumerable(Of Port))
            m_ports = ports.ToList()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_ports.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Port
            Get
                Return m_ports(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Port) Implements IEnumerable(Of Port).GetEnumerator
            Return m_ports.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>Base of the plant objects: an entity with ports.</summary>
    Public MustInherit Class Part
        Inherits Entity

        Friend m_ports As New List(Of Port)

        Public Overridable Property Position As Point3d

        Public Sub AddPort(port As Port)
            m_ports.Add(port)
        End Sub

        ''' <summary>The ports of the kinds asked for (Static = not dynamic).</summary>
        Public Function GetPorts(type As PortType) As PortCollection
            Return New PortCollection(m_ports.Where(Function(p) ((type And PortType.Dynamic) <> 0 AndAlso p.IsDynamic) OrElse ((type And PortType.Static) <> 0 AndAlso Not p.IsDynamic)))
        End Function

        Public Overrides Sub TransformBy(transform As Matrix3d)
            For Each p As Port In m_ports
                p.TransformBy(transform)
            Next
        End Sub

        Public Overrides Function Clone() As Object
            Dim c As Part = DirectCast(MyBase.Clone(), Part)
            c.m_ports = m_ports.Select(Function(p) New Port With {.Name = p.Name, .Position = p.Position, .Direction = p.Direction, .IsDynamic = p.IsDynamic, .IsSymbolic = p.IsSymbolic}).ToList()
            Return c
        End Function
    End Class

    ''' <summary>Straight pipe from StartPoint to EndPoint; its extents are the cylinder of OuterDiameter.</summary>
    Public Class Pipe
        Inherits Part

        Public Sub New()
        End Sub
        Friend Sub New(startPoint As Point3d, endPoint As Point3d, outerDiameter As Double)
            Me.StartPoint = startPoint
            Me.EndPoint = endPoint
            Me.OuterDiameter = outerDiameter
        End Sub

        Public Property StartPoint As Point3d
        Public Property EndPoint As Point3d
        Public Property OuterDiameter As Double

        Protected Friend Overrides Function SamplePoints() As IEnumerable(Of Point3d)
            Dim axis As Vector3d = EndPoint - StartPoint
            Dim pts As New List(Of Point3d) From {StartPoint, EndPoint}
            If axis.IsZeroLength() OrElse OuterDiameter <= 0 Then Return pts
            For i As Integer = 0 To 31
                Dim a As Double = 2 * System.Math.PI * i / 32
                pts.Add(Arc.PointOnCircle(StartPoint, axis, OuterDiameter / 2, a))
                pts.Add(Arc.PointOnCircle(EndPoint, axis, OuterDiameter / 2, a))
            Next
            Return pts
        End Function

        Public Overrides Sub TransformBy(transform As Matrix3d)
            StartPoint = StartPoint.TransformBy(transform)
            EndPoint = EndPoint.TransformBy(transform)
            MyBase.TransformBy(transform)
        End Sub
    End Class

    ''' <summary>Support placed from its symbol block (SymbolId) at Position, turned by Rotation (radians) about Z.</summary>
    Public Class Support
        Inherits Part

        Public Sub New()
        End Sub

        Public Property SymbolId As ObjectId
        Public Property Rotation As Double

        ''' <summary>Symbol (block) coordinates to world.</summary>
        Friend ReadOnly Property SymbolTransform As Matrix3d
            Get
                Dim btr As BlockTableRecord = TryCast(SymbolId.Target, BlockTableRecord)
                Dim o As Point3d = If(btr Is Nothing, Point3d.Origin, btr.Origin)
                Return Matrix3d.Displacement(Position.GetAsVector()) * Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Point3d.Origin) * Matrix3d.Displacement(-o.GetAsVector())
            End Get
        End Property

        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Return ExtentsUnder(Matrix3d.Identity)
            End Get
        End Property

        ''' <summary>The symbol's entities placed by SymbolTransform (just Position without a symbol).</summary>
        Protected Friend Overrides Function ExtentsUnder(m As Matrix3d) As Extents3d
            Dim e As New Extents3d()
            Dim btr As BlockTableRecord = TryCast(SymbolId.Target, BlockTableRecord)
            If btr IsNot Nothing Then
                Dim toWorld As Matrix3d = m * SymbolTransform
                For Each ent As Entity In btr.Entities
                    e.AddExtents(ent.ExtentsUnder(toWorld))
                Next
            End If
            If e.IsEmpty Then e.AddPoint(Position.TransformBy(m))
            Return e
        End Function

        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim x As Vector3d = New Vector3d(System.Math.Cos(Rotation), System.Math.Sin(Rotation), 0).TransformBy(transform)
            Position = Position.TransformBy(transform)
            Rotation = System.Math.Atan2(x.Y, x.X)
            MyBase.TransformBy(transform)
        End Sub
    End Class

    ''' <summary>A port of an object, as given to ConnectionManager.Connect.</summary>
    Public Class Pair
        Public Sub New()
        End Sub
        Public Property ObjectId As ObjectId
        Public Property Port As Port
    End Class

    Public Class ConnectionManager
        Public Sub New()
        End Sub

        ''' <summary>Records the connection of the two ports in the drawing of the first object.</summary>
        Public Sub Connect(pair1 As Pair, pair2 As Pair)
            Dim db As Database = pair1.ObjectId.Database
            If db Is Nothing OrElse pair2.ObjectId.Database IsNot db Then Throw New Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput, "Connect needs two objects of one drawing")
            db.PlantData.Connections.Add(New String() {pair1.ObjectId.Handle.ToString(), pair1.Port.Name, pair2.ObjectId.Handle.ToString(), pair2.Port.Name})
        End Sub
    End Class

End Namespace
