' Stand-in for the AutoCAD .NET API (not the real product), written for this project:
' Autodesk.AutoCAD.DatabaseServices - the in-memory drawing: Database, ObjectId, Handle, DBObject, transactions,
' collections and XData. Tables/dictionaries are in DatabaseServicesTables.vb, entities in DatabaseServicesEntities.vb.
'
' Hooks for the host and for the drawing-file save/load:
'   New Database()                 empty drawing; always creates the same default objects with the same handles
'                                  (block table, *Model_Space, *Paper_Space, layer table + "0", UCS table,
'                                  regapp table + "ACAD", viewport table + "*Active", group dictionary).
'   Database.Insunits              UnitsValue, default Millimeters.
'   Database.AllObjects            every object added to the drawing (including erased ones), in handle order.
'   Database.GetObjectId(False, New Handle(value), 0)  id by handle, ObjectId.Null when missing.
'   Database.AddObjectWithHandle(obj, handle)  registers a loaded object under its saved handle; afterwards
'                                  BlockTable.Add / BlockTableRecord.AppendEntity / DBDictionary.SetAt / Group.Append
'                                  only link it to its owner (they keep the handle of an object already in this drawing).
'   DBObject.Handle / OwnerId / XData, ObjectId.Handle, Handle.Value, Handle.ToString (upper-case hex).
'   Database.ModelSpaceId, Database.ViewportTableId (record "*Active" = the active viewport).
'   DBObject.ReferencedIds (Protected Friend Overridable): ids an object keeps in use, for Purge.
' Transactions keep an undo list: additions, erasures, Group/Dictionary changes and XData sets done while a
' transaction is open are undone by Abort or by Dispose without Commit (a nested Commit hands them to the outer one).
' Geometry changes (TransformBy, Layer, ...) are not undone. Dispose of a database object never invalidates it.

Imports System.Collections
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum

    Public Enum DxfCode
        ExtendedDataAsciiString = 1000
        ExtendedDataRegAppName = 1001
        ExtendedDataControlString = 1002
        ExtendedDataLayerName = 1003
        ExtendedDataHandle = 1005
        ExtendedDataXCoordinate = 1010
        ExtendedDataWorldXCoordinate = 1011
        ExtendedDataReal = 1040
        ExtendedDataDist = 1041
        ExtendedDataScale = 1042
        ExtendedDataInteger16 = 1070
        ExtendedDataInteger32 = 1071
    End Enum

    ''' <summary>Drawing units (INSUNITS numbering).</summary>
    Public Enum UnitsValue
        Undefined = 0
        Inches = 1
        Feet = 2
        Millimeters = 4
        Centimeters = 5
        Meters = 6
    End Enum

    Partial Public Class UnitsConverter
        ''' <summary>Factor that turns a length in "from" units into "to" units (Undefined counts as 1:1).</summary>
        Public Shared Function GetConversionFactor(fromUnits As UnitsValue, toUnits As UnitsValue) As Double
            Return MillimetresPer(fromUnits) / MillimetresPer(toUnits)
        End Function
        Private Shared Function MillimetresPer(u As UnitsValue) As Double
            Select Case u
                Case UnitsValue.Inches : Return 25.4
                Case UnitsValue.Feet : Return 304.8
                Case UnitsValue.Centimeters : Return 10
                Case UnitsValue.Meters : Return 1000
                Case Else : Return 1
            End Select
        End Function
    End Class

    ''' <summary>Database handle: a number, written as upper-case hex.</summary>
    Partial Public Structure Handle
        Private ReadOnly m_value As Long
        Public Sub New(value As Long)
            m_value = value
        End Sub
        Public ReadOnly Property Value As Long
            Get
                Return m_value
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return m_value.ToString("X")
        End Function
    End Structure

    ''' <summary>Refers to one database object; the default (Nothing) is the null id. = / <> compare the object.</summary>
    Partial Public Structure ObjectId
        Private ReadOnly m_obj As DBObject

        Friend Sub New(obj As DBObject)
            m_obj = obj
        End Sub

        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId()
            End Get
        End Property

        ''' <summary>The object this id refers to (Nothing for the null id).</summary>
        Friend ReadOnly Property Target As DBObject
            Get
                Return m_obj
            End Get
        End Property

        Public ReadOnly Property IsNull As Boolean
            Get
                Return m_obj Is Nothing
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return m_obj IsNot Nothing AndAlso m_obj.Database IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return m_obj IsNot Nothing AndAlso m_obj.IsErased
            End Get
        End Property
        Public ReadOnly Property ObjectClass As RXClass
            Get
                If m_obj Is Nothing Then Return Nothing
                Return m_obj.GetRXClass()
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                If m_obj Is Nothing Then Return New Handle(0)
                Return m_obj.Handle
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                If m_obj Is Nothing Then Return Nothing
                Return m_obj.Database
            End Get
        End Property

        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.m_obj Is b.m_obj
        End Operator
        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return a.m_obj IsNot b.m_obj
        End Operator
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is ObjectId AndAlso DirectCast(obj, ObjectId).m_obj Is m_obj
        End Function
        Public Overrides Function GetHashCode() As Integer
            If m_obj Is Nothing Then Return 0
            Return System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(m_obj)
        End Function
        Public Overrides Function ToString() As String
            Return "(" & Handle.ToString() & ")"
        End Function
    End Structure

    Public Delegate Sub ObjectErasedEventHandler(sender As Object, e As ObjectErasedEventArgs)

    Partial Public Class ObjectErasedEventArgs
        Inherits EventArgs
        Public Sub New(obj As DBObject, erased As Boolean)
            Me.DBObject = obj
            Me.Erased = erased
        End Sub
        Public ReadOnly Property DBObject As DBObject
        Public ReadOnly Property Erased As Boolean
    End Class

    ''' <summary>The working drawing (the host sets it to the active document's database).</summary>
    Partial Public Class HostApplicationServices
        Public Shared Property WorkingDatabase As Database
    End Class

    ''' <summary>An in-memory drawing.</summary>
    Partial Public Class Database
        Inherits DisposableWrapper

        Private ReadOnly m_objects As New SortedDictionary(Of Long, DBObject)
        Private m_nextHandle As Long = 1
        Private ReadOnly m_tm As TransactionManager

        Public Event ObjectErased As ObjectErasedEventHandler

        Public Property Insunits As UnitsValue = UnitsValue.Millimeters
        Public ReadOnly Property BlockTableId As ObjectId
        Public ReadOnly Property LayerTableId As ObjectId
        Public ReadOnly Property UcsTableId As ObjectId
        Public ReadOnly Property RegAppTableId As ObjectId
        Public ReadOnly Property ViewportTableId As ObjectId
        Public ReadOnly Property GroupDictionaryId As ObjectId
        Public ReadOnly Property ModelSpaceId As ObjectId

        ''' <summary>Empty drawing with the default tables and records.</summary>
        Public Sub New()
            m_tm = New TransactionManager(Me)
            Dim bt As New BlockTable
            BlockTableId = AddObject(bt, Nothing)
            Dim ms As New BlockTableRecord With {.Name = BlockTableRecord.ModelSpace}
            ModelSpaceId = bt.Add(ms)
            bt.Add(New BlockTableRecord With {.Name = BlockTableRecord.PaperSpace})
            Dim lt As New LayerTable
            LayerTableId = AddObject(lt, Nothing)
            lt.Add(New LayerTableRecord With {.Name = "0"})
            UcsTableId = AddObject(New UcsTable, Nothing)
            Dim rt As New RegAppTable
            RegAppTableId = AddObject(rt, Nothing)
            rt.Add(New RegAppTableRecord With {.Name = "ACAD"})
            Dim vt As New ViewportTable
            ViewportTableId = AddObject(vt, Nothing)
            vt.Add(New ViewportTableRecord With {.Name = "*Active"})
            GroupDictionaryId = AddObject(New DBDictionary, Nothing)
        End Sub

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return m_tm
            End Get
        End Property

        ''' <summary>A drawing stays usable after Dispose (the code disposes the document's database in Using blocks).</summary>
        Public Overrides Sub Dispose()
        End Sub

        ''' <summary>Every object of the drawing, erased ones included, in handle order.</summary>
        Public ReadOnly Property AllObjects As IEnumerable(Of DBObject)
            Get
                Return m_objects.Values.ToList()
            End Get
        End Property

        ''' <summary>Id of the object with this handle; ObjectId.Null when there is none.</summary>
        Public Function GetObjectId(createIfNotFound As Boolean, objHandle As Handle, identifier As Integer) As ObjectId
            Dim o As DBObject = Nothing
            If m_objects.TryGetValue(objHandle.Value, o) Then Return New ObjectId(o)
            Return ObjectId.Null
        End Function

        ''' <summary>Registers a loaded object under its saved handle (no owner yet, not undoable).</summary>
        Public Function AddObjectWithHandle(obj As DBObject, objHandle As Handle) As ObjectId
            If m_objects.ContainsKey(objHandle.Value) Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "Handle " & objHandle.ToString() & " is in use")
            obj.Attach(Me, objHandle.Value)
            m_objects(objHandle.Value) = obj
            If objHandle.Value >= m_nextHandle Then m_nextHandle = objHandle.Value + 1
            Return obj.ObjectId
        End Function

        ''' <summary>Adds obj (owned by owner) to the drawing with a new handle; no-op when it is already in it.</summary>
        Friend Function AddObject(obj As DBObject, owner As DBObject) As ObjectId
            If obj.Database Is Me Then
                obj.m_owner = owner
                Return obj.ObjectId
            End If
            If obj.Database IsNot Nothing Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "Object belongs to another drawing")
            Dim h As Long = m_nextHandle
            m_nextHandle += 1
            obj.Attach(Me, h)
            obj.m_owner = owner
            m_objects(h) = obj
            RecordUndo(Sub() RemoveObject(obj))
            obj.OnAddedToDatabase()
            Return obj.ObjectId
        End Function

        ' Undo of an addition: the object leaves the drawing (ids to it no longer open).
        Private Sub RemoveObject(obj As DBObject)
            m_objects.Remove(obj.Handle.Value)
            obj.Attach(Nothing, 0)
        End Sub

        ''' <summary>Adds an undo step to the innermost open transaction (nothing when none is open).</summary>
        Friend Sub RecordUndo(undo As Action)
            Dim t As Transaction = m_tm.TopTransaction
            If t IsNot Nothing Then t.m_undo.Add(undo)
        End Sub

        Friend Sub RaiseObjectErased(obj As DBObject, erased As Boolean)
            RaiseEvent ObjectErased(Me, New ObjectErasedEventArgs(obj, erased))
        End Sub

        ''' <summary>Removes from ids every object that is still in use: a block with live references, a layer
        ''' with live entities, model/paper space, layer "0", tables and dictionaries. Nothing is erased.</summary>
        Public Sub Purge(ids As ObjectIdCollection)
            Dim live As List(Of DBObject) = m_objects.Values.Where(Function(o) Not o.IsErased).ToList()
            For Each id As ObjectId In ids.ToList()
                Dim o As DBObject = id.Target
                Dim used As Boolean = False
                If TypeOf o Is BlockTableRecord Then
                    Dim n As String = DirectCast(o, BlockTableRecord).Name
                    used = String.Equals(n, BlockTableRecord.ModelSpace, StringComparison.OrdinalIgnoreCase) OrElse
                           String.Equals(n, BlockTableRecord.PaperSpace, StringComparison.OrdinalIgnoreCase)
                ElseIf TypeOf o Is LayerTableRecord Then
                    Dim n As String = DirectCast(o, LayerTableRecord).Name
                    used = n = "0" OrElse live.OfType(Of Entity)().Any(Function(e) String.Equals(e.Layer, n, StringComparison.OrdinalIgnoreCase))
                ElseIf TypeOf o Is SymbolTable OrElse TypeOf o Is DBDictionary Then
                    used = True
                End If
                If Not used Then used = live.Any(Function(x) x IsNot o AndAlso x.ReferencedIds().Contains(id))
                If used Then ids.Remove(id)
            Next
        End Sub
    End Class

    Partial Public Class TransactionManager
        Inherits DisposableWrapper

        Private ReadOnly m_db As Database
        Friend ReadOnly m_stack As New List(Of Transaction)

        Friend Sub New(db As Database)
            m_db = db
        End Sub

        Public Function StartTransaction() As Transaction
            Dim t As New Transaction(Me)
            m_stack.Add(t)
            Return t
        End Function

        Public ReadOnly Property TopTransaction As Transaction
            Get
                If m_stack.Count = 0 Then Return Nothing
                Return m_stack(m_stack.Count - 1)
            End Get
        End Property

        Public ReadOnly Property NumberOfActiveTransactions As Integer
            Get
                Return m_stack.Count
            End Get
        End Property

        ''' <summary>Opens the object through the innermost transaction.</summary>
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            If TopTransaction Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NoActiveTransactions)
            Return TopTransaction.GetObject(id, mode, openErased)
        End Function

        ''' <summary>The manager belongs to the drawing and stays usable.</summary>
        Public Overrides Sub Dispose()
        End Sub
    End Class

    Partial Public Class Transaction
        Inherits DisposableWrapper

        Private ReadOnly m_tm As TransactionManager
        Friend ReadOnly m_undo As New List(Of Action)
        Private m_ended As Boolean

        Friend Sub New(tm As TransactionManager)
            m_tm = tm
        End Sub

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return GetObject(id, mode, False, False)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return GetObject(id, mode, openErased, False)
        End Function
        ''' <summary>Throws for a null id, an object no longer in a drawing, or an erased one unless openErased.</summary>
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            Dim o As DBObject = id.Target
            If o Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NullObjectId)
            If o.Database Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NotInDatabase)
            If o.IsErased AndAlso Not openErased Then Throw New Runtime.Exception(ErrorStatus.WasErased)
            o.m_writeEnabled = (mode = OpenMode.ForWrite)
            Return o
        End Function

        ''' <summary>The object was already added by Add/AppendEntity/SetAt; nothing more to do.</summary>
        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
        End Sub

        ''' <summary>Keeps the changes (a nested transaction hands its undo steps to the outer one).</summary>
        Public Sub Commit()
            If m_ended Then Return
            m_ended = True
            Dim i As Integer = m_tm.m_stack.IndexOf(Me)
            m_tm.m_stack.Remove(Me)
            If i > 0 Then m_tm.m_stack(i - 1).m_undo.AddRange(m_undo)
            m_undo.Clear()
        End Sub

        ''' <summary>Undoes the changes made while this transaction was open.</summary>
        Public Sub Abort()
            If m_ended Then Return
            m_ended = True
            m_tm.m_stack.Remove(Me)
            For i As Integer = m_undo.Count - 1 To 0 Step -1
                m_undo(i)()
            Next
            m_undo.Clear()
        End Sub

        Public Overrides Sub Dispose()
            If Not m_ended Then Abort()
            MyBase.Dispose()
        End Sub
    End Class

    ''' <summary>Base of every database object.</summary>
    Partial Public MustInherit Class DBObject
        Inherits GraphicsInterface.Drawable

        Private m_db As Database
        Private m_handle As Long
        Friend m_owner As DBObject
        Friend m_writeEnabled As Boolean = True
        Private m_erased As Boolean
        Private m_xdata As TypedValue()

        Friend Sub Attach(db As Database, h As Long)
            m_db = db
            m_handle = h
        End Sub

        ''' <summary>Called after the object was added to a drawing (records add their children).</summary>
        Friend Overridable Sub OnAddedToDatabase()
        End Sub

        ''' <summary>Ids this object refers to (used by Purge); BlockReference returns its block.</summary>
        Protected Friend Overridable Function ReferencedIds() As IEnumerable(Of ObjectId)
            Return New ObjectId() {}
        End Function

        Public ReadOnly Property Database As Database
            Get
                Return m_db
            End Get
        End Property
        Public ReadOnly Property ObjectId As ObjectId
            Get
                If m_db Is Nothing Then Return ObjectId.Null
                Return New ObjectId(Me)
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(m_handle)
            End Get
        End Property
        Public ReadOnly Property OwnerId As ObjectId
            Get
                If m_owner Is Nothing Then Return ObjectId.Null
                Return m_owner.ObjectId
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return m_erased
            End Get
        End Property
        Public ReadOnly Property IsWriteEnabled As Boolean
            Get
                Return m_writeEnabled
            End Get
        End Property

        Public Sub UpgradeOpen()
            m_writeEnabled = True
        End Sub
        Public Sub DowngradeOpen()
            m_writeEnabled = False
        End Sub

        Public Sub [Erase]()
            [Erase](True)
        End Sub

        ''' <summary>Erases (True) or unerases (False); raises Database.ObjectErased for a drawing object.</summary>
        Public Sub [Erase](erasing As Boolean)
            If m_erased = erasing Then Return
            SetErased(erasing)
            If m_db IsNot Nothing Then m_db.RecordUndo(Sub() SetErased(Not erasing))
        End Sub

        Private Sub SetErased(erasing As Boolean)
            m_erased = erasing
            If m_db IsNot Nothing Then m_db.RaiseObjectErased(Me, erasing)
        End Sub

        ''' <summary>Extended data: Nothing when none; get returns a copy, set stores a copy (Nothing clears).</summary>
        Public Property XData As ResultBuffer
            Get
                If m_xdata Is Nothing OrElse m_xdata.Length = 0 Then Return Nothing
                Return New ResultBuffer(m_xdata)
            End Get
            Set(value As ResultBuffer)
                Dim old As TypedValue() = m_xdata
                m_xdata = If(value Is Nothing, Nothing, value.AsArray())
                If m_db IsNot Nothing Then m_db.RecordUndo(Sub() m_xdata = old)
            End Set
        End Property

        ''' <summary>Deep copy that is not in any drawing.</summary>
        Public Overrides Function Clone() As Object
            Dim c As DBObject = DirectCast(MyBase.Clone(), DBObject)
            c.m_db = Nothing
            c.m_handle = 0
            c.m_owner = Nothing
            c.m_erased = False
            c.m_writeEnabled = True
            If m_xdata IsNot Nothing Then c.m_xdata = CType(m_xdata.Clone(), TypedValue())
            Return c
        End Function
    End Class

    ''' <summary>XData item: DXF group code and value.</summary>
    Partial Public Structure TypedValue
        Private ReadOnly m_code As Short
        Private ReadOnly m_value As Object

        Public Sub New(typeCode As Short, value As Object)
            m_code = typeCode
            m_value = value
        End Sub
        Public Sub New(typeCode As Integer, value As Object)
            Me.New(CShort(typeCode), value)
        End Sub

        Public ReadOnly Property TypeCode As Short
            Get
                Return m_code
            End Get
        End Property
        Public ReadOnly Property Value As Object
            Get
                Return m_value
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return "(" & m_code.ToString() & "," & Convert.ToString(m_value, Globalization.CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

    Partial Public Class ResultBuffer
        Inherits DisposableWrapper
        Implements IEnumerable

        Private ReadOnly m_items As New List(Of TypedValue)

        Public Sub New()
        End Sub
        Public Sub New(ParamArray values As TypedValue())
            If values IsNot Nothing Then m_items.AddRange(values)
        End Sub

        Public Sub Add(value As TypedValue)
            m_items.Add(value)
        End Sub

        Public Function AsArray() As TypedValue()
            Return m_items.ToArray()
        End Function

        Public Function GetEnumerator() As ResultBufferEnumerator
            Return New ResultBufferEnumerator(m_items.ToArray())
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Partial Public Class ResultBufferEnumerator
        Implements IEnumerator

        Private ReadOnly m_items As TypedValue()
        Private m_index As Integer = -1

        Friend Sub New(items As TypedValue())
            m_items = items
        End Sub

        ''' <summary>The current item (default value once past the end).</summary>
        Public ReadOnly Property Current As TypedValue
            Get
                If m_index < 0 OrElse m_index >= m_items.Length Then Return New TypedValue()
                Return m_items(m_index)
            End Get
        End Property
        Private ReadOnly Property Current1 As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            If m_index < m_items.Length Then m_index += 1
            Return m_index < m_items.Length
        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            m_index = -1
        End Sub
    End Class

    Partial Public Class ObjectIdCollection
        Inherits DisposableWrapper
        Implements IEnumerable(Of ObjectId)

        Private ReadOnly m_items As New List(Of ObjectId)

        Public Sub New()
        End Sub
        Public Sub New(ids As ObjectId())
            m_items.AddRange(ids)
        End Sub

        Public Function Add(id As ObjectId) As Integer
            m_items.Add(id)
            Return m_items.Count - 1
        End Function
        Public Sub Remove(id As ObjectId)
            m_items.Remove(id)
        End Sub
        Public Function Contains(id As ObjectId) As Boolean
            Return m_items.Contains(id)
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return m_items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As ObjectId
            Get
                Return m_items(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return m_items.ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Partial Public Class DBObjectCollection
        Inherits DisposableWrapper
        Implements IEnumerable(Of DBObject)

        Private ReadOnly m_items As New List(Of DBObject)

        Public Sub New()
        End Sub

        Public Function Add(value As DBObject) As Integer
            m_items.Add(value)
            Return m_items.Count - 1
        End Function
        Public Sub Clear()
            m_items.Clear()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return m_items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As DBObject
            Get
                Return m_items(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of DBObject) Implements IEnumerable(Of DBObject).GetEnumerator
            Return m_items.ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace
