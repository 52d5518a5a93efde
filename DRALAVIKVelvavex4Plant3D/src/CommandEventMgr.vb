' Watches AutoCAD commands per drawing so that each entry that ObjectEventManager collects in
' SelectedSupports during an ERASE is passed to VELVAVEX.DelSupport. DocumentEventManager is a
' lazily built singleton that creates one CommandEventManager per open or later created document
' and drops them when their document is about to be destroyed. A CommandEventManager listens for
' commands starting; when ERASE starts, it subscribes to cancel, end and fail and creates an
' ObjectEventManager. The first of those events removes them again, and only a completed ERASE
' deletes supports.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Reflection

''' <summary>
''' For each Document a CommandEventManager exists
''' </summary>
Public Class CommandEventManager
    ''' <summary>
    ''' Set only between the start of an ERASE and the first cancel, end or fail event;
    ''' EnableCmdExitEventHandling refuses to create a second one.
    ''' </summary>
    Private ObjEventMgr As ObjectEventManager = Nothing
    ''' <summary>
    ''' These flags keep each handler from being attached twice, since a second AddHandler would
    ''' make the handler run once per attachment.
    ''' </summary>
    Private CmdWillStartHandlersActive As Boolean = False
    Private CmdExitHandlersActive As Boolean = False

    Private m_Doc As Document = Nothing
    Public Sub New(ByVal ForDoc As Document)

        Dim ThisMethod As String = MethodBase.GetCurrentMethod().Name
        LogAndPrint(Me.ToString & "." & ThisMethod & " started")

        m_Doc = ForDoc
        EnableEventHandling()

    End Sub

    Public ReadOnly Property Document() As Document
        Get
            Return m_Doc
        End Get
    End Property


    Private Sub CommandWillStartEventHandler(sender As Object, e As CommandEventArgs)
        Dim ThisMethod As String = MethodBase.GetCurrentMethod().Name
        LogAndPrint(Me.ToString & "." & ThisMethod & " started")

        LogAndPrint(e.GlobalCommandName & " was started")

        ' Only ERASE arms the exit handlers; other commands are just logged.
        If e.GlobalCommandName.ToUpper.Equals("ERASE") Then
            EnableCmdExitEventHandling()
        End If
    End Sub

    Private Sub CommandCancelledEventHandler(sender As Object, e As CommandEventArgs)
        Dim ThisMethod As String = MethodBase.GetCurrentMethod().Name
        LogAndPrint(Me.ToString & "." & ThisMethod & " started")
        LogAndPrint(e.GlobalCommandName & " was canceled")
        DisableCmdExitEventHandling()
    End Sub

    Private Sub CommandEndedEventHandler(sender As Object, e As CommandEventArgs)
        Dim ThisMethod As String = MethodBase.GetCurrentMethod().Name
        LogAndPrint(Me.ToString & "." & ThisMethod & " started")
        LogAndPrint(e.GlobalCommandName & " ended")
        If ObjEventMgr Is Nothing Then
            Throw New System.Exception(My.Resources.ObjectEventManagerIsnTAssigned)
        End If
        ' SelectedSupports is read before DisableCmdExitEventHandling, which clears ObjEventMgr,
        ' so the list is still available after the manager is released.
        Dim mySwList As List(Of KeyValuePair(Of ObjectId, String)) = ObjEventMgr.SelectedSupports
        DisableCmdExitEventHandling()

        Try
            ' The exit handlers are removed for whichever command ended, but deletion runs only
            ' for ERASE.
            If e.GlobalCommandName.ToUpper.Equals("ERASE") Then
                ' Each entry's string value is passed to VELVAVEX.DelSupport. An AutoCAD exception
                ' stops the loop, so the remaining entries are not deleted.
                For Each mySw As KeyValuePair(Of ObjectId, String) In mySwList
                    VELVAVEX.DelSupport(mySw.Value)
                Next
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Sub

    Private Sub CommandFailedEventHandler(sender As Object, e As CommandEventArgs)
        Dim ThisMethod As String = MethodBase.GetCurrentMethod().Name
        LogAndPrint(Me.ToString & "." & ThisMethod & " started")
        LogAndPrint(e.GlobalCommandName & " failed")
        DisableCmdExitEventHandling()
    End Sub

    ''' <summary>
    ''' Attaches the CommandWillStart handler at most once, and attaches nothing while no document
    ''' is set.
    ''' </summary>
    Public Sub EnableEventHandling()
        Dim ThisMethod As String = MethodBase.GetCurrentMethod().Name
        LogAndPrint(Me.ToString & "." & ThisMethod & " started")
        If Not CmdWillStartHandlersActive Then
            Try
                If Not m_Doc Is Nothing Then
                    AddHandler m_Doc.CommandWillStart, AddressOf CommandWillStartEventHandler
                    CmdWillStartHandlersActive = True
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                LogAndPrint(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Removes the exit handlers first and then the start handler, so no handler of this manager
    ''' remains on the document.
    ''' </summary>
    Public Sub DisableEventHandling()
        Dim ThisMethod As String = MethodBase.GetCurrentMethod().Name
        LogAndPrint(Me.ToString & "." & ThisMethod & " started")
        DisableCmdExitEventHandling()
        If CmdWillStartHandlersActive Then
            Try
                If Not m_Doc Is Nothing Then
                    RemoveHandler m_Doc.CommandWillStart, AddressOf CommandWillStartEventHandler
                    CmdWillStartHandlersActive = False
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                LogAndPrint(ex)
            End Try
        End If
    End Sub

    Private Sub EnableCmdExitEventHandling()
        Dim ThisMethod As String = MethodBase.GetCurrentMethod().Name
        LogAndPrint(Me.ToString & "." & ThisMethod & " started")
        If Not CmdExitHandlersActive Then
            Try
                ' A leftover ObjectEventManager while the flag is off raises System.Exception,
                ' which the Autodesk-only Catch below does not handle, so it reaches the caller;
                ' the same holds for a missing document.
                If Not ObjEventMgr Is Nothing Then
                    Throw New System.Exception(My.Resources.ObjectEventManagerIsStillExisting)
                End If
                If Not m_Doc Is Nothing Then
                    AddHandler m_Doc.CommandCancelled, AddressOf CommandCancelledEventHandler
                    AddHandler m_Doc.CommandEnded, AddressOf CommandEndedEventHandler
                    AddHandler m_Doc.CommandFailed, AddressOf CommandFailedEventHandler
                    CmdExitHandlersActive = True
                    ' Created after the three handlers are attached; CommandEndedEventHandler
                    ' throws if it is not set.
                    ObjEventMgr = New ObjectEventManager(m_Doc.Database)
                Else
                    Throw New System.Exception(String.Format(My.Resources.X0X1M_DocIsNothing, Me, ThisMethod))
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                LogAndPrint(ex)
            End Try
        End If
    End Sub


    Private Sub DisableCmdExitEventHandling()
        Dim ThisMethod As String = MethodBase.GetCurrentMethod().Name
        LogAndPrint(Me.ToString & "." & ThisMethod & " started")
        If CmdExitHandlersActive Then
            Try
                ' The ObjectEventManager is stopped and released before the handlers are removed;
                ' the flag is reset only when a document is set.
                ObjEventMgr.DisableEventHandling()
                ObjEventMgr = Nothing
                If Not m_Doc Is Nothing Then
                    RemoveHandler m_Doc.CommandCancelled, AddressOf CommandCancelledEventHandler
                    RemoveHandler m_Doc.CommandEnded, AddressOf CommandEndedEventHandler
                    RemoveHandler m_Doc.CommandFailed, AddressOf CommandFailedEventHandler
                    CmdExitHandlersActive = False
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                LogAndPrint(ex)
            End Try
        End If
    End Sub

End Class

''' <summary>
''' Sole owner of the CommandEventManagers; its private constructor leaves GetInstance as the only
''' way to build it.
''' </summary>
Public Class DocumentEventManager
    Private DocMan As DocumentCollection
    Private HandlersEnabled As Boolean = False
    Private m_CmdEventHandlers As New List(Of CommandEventManager)
    Private Sub New()

        Dim ThisMethod As String = MethodBase.GetCurrentMethod().Name
        LogAndPrint(Me.ToString & "." & ThisMethod & " started")

        DocMan = Application.DocumentManager

        ' Documents already open when the instance is built get their managers here; later ones
        ' arrive through DocumentCreated.
        For Each OneDoc As Document In DocMan
            m_CmdEventHandlers.Add(New CommandEventManager(OneDoc))
        Next
        EnableEventHandling()
    End Sub

    Private Shared myInstance As DocumentEventManager
    Public Shared Function GetInstance() As DocumentEventManager
        ' The first call builds the instance, which subscribes to the document events; later calls
        ' return the same object.
        If myInstance Is Nothing Then
            myInstance = New DocumentEventManager
        End If
        Return myInstance
    End Function

    Public Sub EnableEventHandling()
        Dim ThisMethod As String = MethodBase.GetCurrentMethod().Name
        LogAndPrint(Me.ToString & "." & ThisMethod & " started")
        Try
            ' The HandlersEnabled flag keeps the three document events from being subscribed
            ' twice.
            If Not HandlersEnabled Then
                AddHandler DocMan.DocumentCreated, AddressOf DocumentCreatedEventHandler
                AddHandler DocMan.DocumentBecameCurrent, AddressOf DocumentBecameCurrentEventHandler
                AddHandler DocMan.DocumentToBeDestroyed, AddressOf DocumentToBeDestroyedEventHandler
                HandlersEnabled = True
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            LogAndPrint(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Detaches only the document-collection events; the per-document CommandEventManagers stay
    ''' active.
    ''' </summary>
    Public Sub DisableEventHandling()
        Dim ThisMethod As String = MethodBase.GetCurrentMethod().Name
        LogAndPrint(Me.ToString & "." & ThisMethod & " started")
        Try
            If HandlersEnabled Then
                RemoveHandler DocMan.DocumentCreated, AddressOf DocumentCreatedEventHandler
                RemoveHandler DocMan.DocumentBecameCurrent, AddressOf DocumentBecameCurrentEventHandler
                RemoveHandler DocMan.DocumentToBeDestroyed, AddressOf DocumentToBeDestroyedEventHandler
                HandlersEnabled = False

            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            LogAndPrint(ex)
        End Try
    End Sub

    Private Sub DocumentCreatedEventHandler(sender As Object, e As DocumentCollectionEventArgs)
        Dim ThisMethod As String = MethodBase.GetCurrentMethod().Name
        LogAndPrint(Me.ToString & "." & ThisMethod & " started")
        Try
            ' The layer check runs in info mode on the active document before the new manager is
            ' added; an AutoCAD exception from it skips the add.
            CheckSettings.CheckDoc4DralavikSupportLayer(True)
            LogAndPrint(e.Document.Name & " created")
            m_CmdEventHandlers.Add(New CommandEventManager(e.Document))
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            LogAndPrint(ex)
        End Try
    End Sub

    Private Sub DocumentBecameCurrentEventHandler(sender As Object, e As DocumentCollectionEventArgs)
        Dim ThisMethod As String = MethodBase.GetCurrentMethod().Name
        LogAndPrint(Me.ToString & "." & ThisMethod & " started")
        LogAndPrint(e.Document.Name & " activated")
        Try
            Plant3DProjectInfo.CheckDwgBelongsToPlant3DProject()
            ' In info mode the layer check only writes to the command line, so switching drawings
            ' opens no dialog from it.
            CheckSettings.CheckDoc4DralavikSupportLayer(True)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            LogAndPrint(ex)
        End Try
    End Sub

    Private Sub DocumentToBeDestroyedEventHandler(sender As Object, e As DocumentCollectionEventArgs)
        Dim ThisMethod As String = MethodBase.GetCurrentMethod().Name
        LogAndPrint(Me.ToString & "." & ThisMethod & " started")
        LogAndPrint(e.Document.Name & " will be destroyed")
        Try
            ' Walks backwards so RemoveAt does not shift unvisited entries, and disables each
            ' matching manager before dropping it so that its handlers are removed from the
            ' document.
            For i As Integer = m_CmdEventHandlers.Count - 1 To 0 Step -1
                If m_CmdEventHandlers(i).Document = e.Document Then
                    m_CmdEventHandlers(i).DisableEventHandling()
                    m_CmdEventHandlers.RemoveAt(i)
                End If
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            LogAndPrint(ex)
        End Try
    End Sub
End Class
