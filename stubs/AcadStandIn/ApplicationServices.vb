' Stand-in for the AutoCAD .NET API (not the real product), written for this project:
' Autodesk.AutoCAD.ApplicationServices - application, documents and their events. Output goes to the
' console through AcadStandIn.Host; dialogs are real Windows Forms windows, driven by the input lines
' (AcadStandIn.DialogDriver).

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports AcadStandIn

Namespace Autodesk.AutoCAD.ApplicationServices

    Public Delegate Sub CommandEventHandler(sender As Object, e As CommandEventArgs)
    Public Delegate Sub DocumentCollectionEventHandler(sender As Object, e As DocumentCollectionEventArgs)

    Public Class CommandEventArgs
        Inherits EventArgs
        Public Sub New(globalCommandName As String)
            Me.GlobalCommandName = globalCommandName
        End Sub
        Public ReadOnly Property GlobalCommandName As String
    End Class

    Public Class DocumentCollectionEventArgs
        Inherits EventArgs
        Public Sub New(document As Document)
            Me.Document = document
        End Sub
        Public ReadOnly Property Document As Document
    End Class

    ''' <summary>Returned by LockDocument; the console host runs one command at a time, so it only marks the lock.</summary>
    Public Class DocumentLock
        Inherits DisposableWrapper
    End Class

    ''' <summary>An open drawing: its database, editor, file name and command events.</summary>
    Public Class Document
        Inherits DisposableWrapper

        Private ReadOnly m_db As Database
        Private ReadOnly m_editor As Editor
        Private m_name As String

        Public Event CommandWillStart As CommandEventHandler
        Public Event CommandEnded As CommandEventHandler
        Public Event CommandCancelled As CommandEventHandler
        Public Event CommandFailed As CommandEventHandler

        Friend Sub New(db As Database, name As String)
            m_db = db
            m_name = name
            m_editor = New Editor(Me)
        End Sub

        Public ReadOnly Property Database As Database
            Get
                Return m_db
            End Get
        End Property
        Public ReadOnly Property Editor As Editor
            Get
                Return m_editor
            End Get
        End Property
        ''' <summary>Full path of the drawing file.</summary>
        Public ReadOnly Property Name As String
            Get
                Return m_name
            End Get
        End Property
        Friend Sub Rename(name As String)
            m_name = name
        End Sub

        Public Function LockDocument() As DocumentLock
            Return New DocumentLock
        End Function

        ''' <summary>Queues the text as command input; it runs after the current command.</summary>
        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            Host.QueueCommand(command)
        End Sub

        ''' <summary>Writes the drawing to fileName (text format, see DrawingFile.vb) and closes it.</summary>
        Public Sub CloseAndSave(fileName As String)
            fileName = IO.Path.GetFullPath(fileName)
            DrawingFile.Save(m_db, fileName)
            m_name = fileName
            Application.DocumentManager.CloseDocument(Me)
        End Sub

        ''' <summary>The COM-style document object.</summary>
        Public Function GetAcadDocument() As Object
            Return New Interop.AcadDocument(Me)
        End Function

        ' Raised by the host around each command.
        Friend Sub RaiseCommandWillStart(globalName As String)
            RaiseEvent CommandWillStart(Me, New CommandEventArgs(globalName))
        End Sub
        Friend Sub RaiseCommandEnded(globalName As String)
            RaiseEvent CommandEnded(Me, New CommandEventArgs(globalName))
        End Sub
        Friend Sub RaiseCommandCancelled(globalName As String)
            RaiseEvent CommandCancelled(Me, New CommandEventArgs(globalName))
        End Sub
        Friend Sub RaiseCommandFailed(globalName As String)
            RaiseEvent CommandFailed(Me, New CommandEventArgs(globalName))
        End Sub
    End Class

    ''' <summary>The open documents; the active one is MdiActiveDocument.</summary>
    Public Class DocumentCollection
        Implements IEnumerable(Of Document)

        Private ReadOnly m_docs As New List(Of Document)
        Private m_active As Document

        Public Event DocumentCreated As DocumentCollectionEventHandler
        Public Event DocumentBecameCurrent As DocumentCollectionEventHandler
        Public Event DocumentToBeDestroyed As DocumentCollectionEventHandler

        Friend Sub New()
        End Sub

        Public Property MdiActiveDocument As Document
            Get
                Return m_active
            End Get
            Set(value As Document)
                If value Is m_active Then Return
                m_active = value
                HostApplicationServices.WorkingDatabase = If(value Is Nothing, Nothing, value.Database)
                If value IsNot Nothing Then RaiseEvent DocumentBecameCurrent(Me, New DocumentCollectionEventArgs(value))
            End Set
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return m_docs.Count
            End Get
        End Property

        ''' <summary>New empty drawing (the template is not used), made current.</summary>
        Public Function Add(templateFileName As String) As Document
            Return AddDocument(New Database(), Host.NewDrawingPath())
        End Function

        Friend Function AddDocument(db As Database, name As String) As Document
            Dim doc As New Document(db, name)
            m_docs.Add(doc)
            RaiseEvent DocumentCreated(Me, New DocumentCollectionEventArgs(doc))
            MdiActiveDocument = doc
            Return doc
        End Function

        ''' <summary>Closes the document; the last other open one becomes current.</summary>
        Friend Sub CloseDocument(doc As Document)
            If Not m_docs.Contains(doc) Then Return
            RaiseEvent DocumentToBeDestroyed(Me, New DocumentCollectionEventArgs(doc))
            m_docs.Remove(doc)
            If m_active Is doc Then
                m_active = Nothing
                MdiActiveDocument = m_docs.LastOrDefault()
                If m_active Is Nothing Then HostApplicationServices.WorkingDatabase = Nothing
            End If
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of Document) Implements IEnumerable(Of Document).GetEnumerator
            Return m_docs.ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>The application: documents, dialogs, version.</summary>
    Public Class Application
        Inherits Core.Application

        Private Shared ReadOnly s_window As New Windows.Window

        Protected Sub New()
        End Sub

        Public Shared ReadOnly Property MainWindow As Windows.Window
            Get
                Return s_window
            End Get
        End Property

        ''' <summary>Shows the form on the X display; the console host waits until it is closed (or hidden
        ''' after an action), the input lines driving it.</summary>
        Public Shared Sub ShowModelessDialog(owner As IntPtr, formToShow As Global.System.Windows.Forms.Form)
            DialogDriver.ShowForm(formToShow, False)
        End Sub
        Public Shared Sub ShowModelessDialog(formToShow As Global.System.Windows.Forms.Form)
            DialogDriver.ShowForm(formToShow, False)
        End Sub
        Public Shared Function ShowModalDialog(formToShow As Global.System.Windows.Forms.Form) As Global.System.Windows.Forms.DialogResult
            Return DialogDriver.ShowForm(formToShow, True)
        End Function

        ''' <summary>COM-style application object (Interop.AcadApplication).</summary>
        Public Shared ReadOnly Property AcadApplication As Object
            Get
                Return New Interop.AcadApplication()
            End Get
        End Property
    End Class

End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices.Core

    Public Class Application

        Private Shared ReadOnly s_docs As New DocumentCollection
        Private Shared ReadOnly s_sysvars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {{"NOMUTT", CShort(0)}, {"TILEMODE", CShort(1)}}

        Protected Sub New()
        End Sub

        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return s_docs
            End Get
        End Property

        ''' <summary>Version of the emulated host (24.1).</summary>
        Public Shared ReadOnly Property Version As Global.System.Version
            Get
                Return New Version(24, 1)
            End Get
        End Property

        Public Shared Sub ShowAlertDialog(message As String)
            AcadStandIn.Host.Print("** ALERT: " & message)
        End Sub

        ''' <summary>Nothing to repaint on the console.</summary>
        Public Shared Sub UpdateScreen()
        End Sub

        Public Shared Function GetSystemVariable(name As String) As Object
            Dim v As Object = Nothing
            If Not s_sysvars.TryGetValue(name, v) Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "Unknown system variable " & name)
            Return v
        End Function

        Public Shared Sub SetSystemVariable(name As String, value As Object)
            If Not s_sysvars.ContainsKey(name) Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "Unknown system variable " & name)
            s_sysvars(name) = value
        End Sub
    End Class

End Namespace
