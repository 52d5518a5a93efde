' Stand-in for the AutoCAD .NET API (not the real product), written for this project:
' Autodesk.AutoCAD.Runtime - base classes, runtime class info, exception, command attributes.

Namespace Autodesk.AutoCAD.Runtime

    ''' <summary>
    ''' Common base of the wrapped objects. Dispose only marks the wrapper: database objects stay valid
    ''' (the code disposes objects it still uses). = and <> compare references.
    ''' </summary>
    Partial Public Class DisposableWrapper
        Implements IDisposable

        Private m_disposed As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return m_disposed
            End Get
        End Property

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            m_disposed = True
        End Sub

        Public Shared Operator =(a As DisposableWrapper, b As DisposableWrapper) As Boolean
            Return a Is b
        End Operator
        Public Shared Operator <>(a As DisposableWrapper, b As DisposableWrapper) As Boolean
            Return a IsNot b
        End Operator
    End Class

    Partial Public Class RXObject
        Inherits DisposableWrapper

        ''' <summary>Copy of the object (subclasses make it deep).</summary>
        Public Overridable Function Clone() As Object
            Return MemberwiseClone()
        End Function

        Public Function GetRXClass() As RXClass
            Return New RXClass(Me.GetType())
        End Function

        Public Shared Function GetClass(type As Type) As RXClass
            ' Each call builds a new RXClass, and = compares references in this stub, so two
            ' results for the same type are never equal here; use IsDerivedFrom or DotNetType
            ' instead. In AutoCAD, GetClass gives the class registered for the type and = on
            ' wrappers compares the underlying objects, so a test like ObjectClass = GetClass(...)
            ' holds there.
            Return New RXClass(type)
        End Function
    End Class

    ''' <summary>Runtime class: wraps the .NET type; derivation follows .NET inheritance.</summary>
    Partial Public Class RXClass
        Inherits RXObject

        Private ReadOnly m_type As Type

        Public Sub New(type As Type)
            m_type = type
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return m_type.Name
            End Get
        End Property

        Public ReadOnly Property DotNetType As Type
            Get
                Return m_type
            End Get
        End Property

        Public Function IsDerivedFrom(other As RXClass) As Boolean
            Return other IsNot Nothing AndAlso other.m_type.IsAssignableFrom(m_type)
        End Function

        Public Overrides Function ToString() As String
            Return m_type.Name
        End Function
    End Class

    Public Enum ErrorStatus
        OK = 0
        InvalidInput
        NullObjectId
        WasErased
        NotInDatabase
        KeyNotFound
        DuplicateRecordName
        InvalidExtents
        NoActiveTransactions
        NotApplicable
    End Enum

    Partial Public Class Exception
        Inherits System.Exception

        Private ReadOnly m_status As ErrorStatus

        Public Sub New(message As String)
            MyBase.New(message)
            m_status = ErrorStatus.NotApplicable
        End Sub

        Public Sub New(status As ErrorStatus)
            Me.New(status, "e" & status.ToString())
        End Sub

        Public Sub New(status As ErrorStatus, message As String)
            MyBase.New(message)
            m_status = status
        End Sub

        Public ReadOnly Property ErrorStatus As ErrorStatus
            Get
                Return m_status
            End Get
        End Property
    End Class

    <Flags>
    Public Enum CommandFlags
        Modal = 0
        Transparent = 1
        UsePickSet = 2
        Redraw = 4
        Session = &H200000
    End Enum

    ''' <summary>Marks a command method; the host registers GlobalName (and Group).</summary>
    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Partial Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute

        Public Sub New(globalName As String)
            Me.New(Nothing, globalName, CommandFlags.Modal)
        End Sub
        Public Sub New(globalName As String, flags As CommandFlags)
            Me.New(Nothing, globalName, flags)
        End Sub
        Public Sub New(groupName As String, globalName As String, flags As CommandFlags)
            Me.GroupName = groupName
            Me.GlobalName = globalName
            Me.Flags = flags
        End Sub

        Public ReadOnly Property GroupName As String
        Public ReadOnly Property GlobalName As String
        Public ReadOnly Property Flags As CommandFlags
    End Class

    <AttributeUsage(AttributeTargets.Assembly)>
    Partial Public NotInheritable Class ExtensionApplicationAttribute
        Inherits Attribute
        Public Sub New(type As Type)
            Me.Type = type
        End Sub
        Public ReadOnly Property Type As Type
    End Class

    <AttributeUsage(AttributeTargets.Assembly, AllowMultiple:=True)>
    Partial Public NotInheritable Class CommandClassAttribute
        Inherits Attribute
        Public Sub New(type As Type)
            Me.Type = type
        End Sub
        Public ReadOnly Property Type As Type
    End Class

    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

End Namespace
