' Stand-in for the AutoCAD .NET API (not the real product), written for this project:
' Autodesk.AutoCAD.DatabaseServices - symbol tables and records, block table records, dictionary, group.
' Symbol names compare case-insensitively; Has, Item and enumeration see only records that are not erased
' (IncludingErased sees all).

Imports System.Collections
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Partial Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable(Of ObjectId)

        Friend ReadOnly m_records As New List(Of SymbolTableRecord)

        Private Function Find(name As String) As SymbolTableRecord
            Return m_records.FirstOrDefault(Function(r) Not r.IsErased AndAlso String.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function Has(name As String) As Boolean
            Return Find(name) IsNot Nothing
        End Function

        ''' <summary>Id of the record with this name; throws when there is none.</summary>
        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Dim r As SymbolTableRecord = Find(name)
                If r Is Nothing Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound, "eKeyNotFound: " & name)
                Return r.ObjectId
            End Get
        End Property

        ''' <summary>Adds the record (and, for a block, its entities) to the drawing; a live record with the same name throws.</summary>
        Public Function Add(value As SymbolTableRecord) As ObjectId
            If String.IsNullOrEmpty(value.Name) Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "Record without name")
            If m_records.Contains(value) Then Return value.ObjectId
            If Has(value.Name) Then Throw New Runtime.Exception(ErrorStatus.DuplicateRecordName, "eDuplicateRecordName: " & value.Name)
            m_records.Add(value)
            value.m_owner = Me
            If Database IsNot Nothing Then
                Database.RecordUndo(Sub() m_records.Remove(value))
                Database.AddObject(value, Me)
            End If
            Return value.ObjectId
        End Function

        Friend Overrides Sub OnAddedToDatabase()
            For Each r As SymbolTableRecord In m_records
                Database.AddObject(r, Me)
            Next
        End Sub

        ''' <summary>The ids of all records, erased ones included.</summary>
        Public ReadOnly Property IncludingErased As IEnumerable(Of ObjectId)
            Get
                Return m_records.Select(Function(r) r.ObjectId).ToList()
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return m_records.Where(Function(r) Not r.IsErased).Select(Function(r) r.ObjectId).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Partial Public MustInherit Class SymbolTableRecord
        Inherits DBObject
        Public Property Name As String
    End Class

    Partial Public Class BlockTable
        Inherits SymbolTable
    End Class
    Partial Public Class LayerTable
        Inherits SymbolTable
    End Class
    Partial Public Class UcsTable
        Inherits SymbolTable
    End Class
    Partial Public Class RegAppTable
        Inherits SymbolTable
    End Class
    Partial Public Class ViewportTable
        Inherits SymbolTable
    End Class

    Partial Public Class LayerTableRecord
        Inherits SymbolTableRecord
    End Class

    Partial Public Class RegAppTableRecord
        Inherits SymbolTableRecord
    End Class

    Partial Public Class UcsTableRecord
        Inherits SymbolTableRecord
        Public Property Origin As Point3d = Point3d.Origin
        Public Property XAxis As Vector3d = Vector3d.XAxis
        Public Property YAxis As Vector3d = Vector3d.YAxis
    End Class

    Partial Public Class ViewportTableRecord
        Inherits SymbolTableRecord
        Public Property IconAtOrigin As Boolean
        Public Property IconEnabled As Boolean
        ''' <summary>The UCS record set by SetUcs (Null = world).</summary>
        Public ReadOnly Property UcsName As ObjectId

        Public Sub SetUcs(ucsId As ObjectId)
            _UcsName = ucsId
        End Sub
    End Class

    ''' <summary>Block definition: owns its entities. Entities appended before the record is added to the
    ''' block table join the drawing together with the record.</summary>
    Partial Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable(Of ObjectId)

        Public Shared ReadOnly Property ModelSpace As String
            Get
                Return "*Model_Space"
            End Get
        End Property
        Public Shared ReadOnly Property PaperSpace As String
            Get
                Return "*Paper_Space"
            End Get
        End Property

        Friend ReadOnly m_entities As New List(Of Entity)

        ''' <summary>Base point of the block (maps onto a reference's position).</summary>
        Public Property Origin As Point3d = Point3d.Origin

        ''' <summary>Entities of the block that are not erased.</summary>
        Public ReadOnly Property Entities As IEnumerable(Of Entity)
            Get
                Return m_entities.Where(Function(e) Not e.IsErased).ToList()
            End Get
        End Property

        ''' <summary>Id of the appended entity (Null while the record itself is not in a drawing).</summary>
        Public Function AppendEntity(entity As Entity) As ObjectId
            If Not m_entities.Contains(entity) Then
                m_entities.Add(entity)
                If Database IsNot Nothing Then Database.RecordUndo(Sub() m_entities.Remove(entity))
            End If
            entity.m_owner = Me
            If Database IsNot Nothing Then Database.AddObject(entity, Me)
            Return entity.ObjectId
        End Function

        Friend Overrides Sub OnAddedToDatabase()
            For Each e As Entity In m_entities
                Database.AddObject(e, Me)
            Next
        End Sub

        ''' <summary>Live block references (in any block) that refer to this record, and live plant supports
        ''' whose symbol it is (the plug-in deletes a support block with its one reference, the support).</summary>
        Public Function GetBlockReferenceIds(directOnly As Boolean, forceValidity As Boolean) As ObjectIdCollection
            Dim ids As New ObjectIdCollection
            If Database Is Nothing Then Return ids
            Dim myId As ObjectId = ObjectId
            For Each o As DBObject In Database.AllObjects
                If TypeOf o Is BlockReference AndAlso Not o.IsErased AndAlso DirectCast(o, BlockReference).BlockTableRecord = myId Then ids.Add(o.ObjectId)
                If TypeOf o Is Autodesk.ProcessPower.PnP3dObjects.Support AndAlso Not o.IsErased AndAlso DirectCast(o, Autodesk.ProcessPower.PnP3dObjects.Support).SymbolId = myId Then ids.Add(o.ObjectId)
            Next
            Return ids
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return Entities.Select(Function(e) e.ObjectId).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>Named object dictionary (the group dictionary is one). Keys compare case-insensitively.</summary>
    Partial Public Class DBDictionary
        Inherits DBObject
        Implements IEnumerable(Of KeyValuePair(Of String, ObjectId))

        Private ReadOnly m_entries As New Dictionary(Of String, DBObject)(StringComparer.OrdinalIgnoreCase)

        Public Function Contains(key As String) As Boolean
            Return m_entries.ContainsKey(key)
        End Function

        ''' <summary>Id stored under key; throws when missing.</summary>
        Public Function GetAt(key As String) As ObjectId
            Dim o As DBObject = Nothing
            If Not m_entries.TryGetValue(key, o) Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound, "eKeyNotFound: " & key)
            Return o.ObjectId
        End Function

        ''' <summary>Stores obj under key (replacing an entry) and adds it to the drawing.</summary>
        Public Function SetAt(key As String, value As DBObject) As ObjectId
            Dim old As DBObject = Nothing
            Dim had As Boolean = m_entries.TryGetValue(key, old)
            m_entries(key) = value
            value.m_owner = Me
            If Database IsNot Nothing Then
                Database.RecordUndo(Sub()
                                        If had Then m_entries(key) = old Else m_entries.Remove(key)
                                    End Sub)
                Database.AddObject(value, Me)
            End If
            Return value.ObjectId
        End Function

        Friend Overrides Sub OnAddedToDatabase()
            For Each o As DBObject In m_entries.Values
                Database.AddObject(o, Me)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of KeyValuePair(Of String, ObjectId)) Implements IEnumerable(Of KeyValuePair(Of String, ObjectId)).GetEnumerator
            Return m_entries.Select(Function(kv) New KeyValuePair(Of String, ObjectId)(kv.Key, kv.Value.ObjectId)).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>Ordered set of entity ids.</summary>
    Partial Public Class Group
        Inherits DBObject

        Private ReadOnly m_ids As New List(Of ObjectId)

        Public Sub New()
        End Sub

        Public Sub Append(id As ObjectId)
            If m_ids.Contains(id) Then Return
            m_ids.Add(id)
            If Database IsNot Nothing Then Database.RecordUndo(Sub() m_ids.Remove(id))
        End Sub

        Public Sub Remove(id As ObjectId)
            Dim i As Integer = m_ids.IndexOf(id)
            If i < 0 Then Return
            m_ids.RemoveAt(i)
            If Database IsNot Nothing Then Database.RecordUndo(Sub() m_ids.Insert(i, id))
        End Sub

        Public Function GetAllEntityIds() As ObjectId()
            Return m_ids.ToArray()
        End Function
    End Class

End Namespace
