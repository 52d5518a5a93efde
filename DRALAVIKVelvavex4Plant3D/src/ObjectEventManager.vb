#Region " Imports  "

Imports System.Collections.Generic
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.ProcessPower.PnP3dObjects
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports DRALAVIK.Velvavex4Plant3D.SupportClasses

#End Region

''' <summary>
''' Registers object event handler.
''' </summary>
''' <remarks></remarks>
Public Class ObjectEventManager

#Region " Fields "

  ''' <summary>
  ''' The event handlers have been enabled.
  ''' </summary>
  ''' <remarks></remarks>
  Private HandlersActive As Boolean = False

  ''' <summary>
  ''' used for generic list caching of non nested DRALAVIK supports
  ''' </summary>
  ''' <remarks></remarks>
  Private m_oids As New List(Of KeyValuePair(Of ObjectId, String))

  ''' <summary>
  ''' Database that we are in .
  ''' </summary>
  ''' <remarks></remarks>
  Private m_db As Database = Nothing


#End Region

#Region " Properties "

  ''' <summary>
  ''' This returns the live list, so callers see entries added later and any change they make to it
  ''' alters this manager's cache.
  ''' </summary>
  Public ReadOnly Property SelectedSupports() As List(Of KeyValuePair(Of ObjectId, String))
    Get
      Return m_oids
    End Get
  End Property

#End Region ' Properties

#Region " Constructor "

  ''' <summary>
  ''' Initializes a new instance of the ObjectEventManager class.
  ''' </summary>
  ''' <param name="dbToUse">database to create ObjectEventManager to.</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal dbToUse As Database)
    ' The method name is read by reflection so the log line stays correct if the method is
    ' renamed.
    Dim strMeth As String = System.Reflection.MethodBase.GetCurrentMethod.Name
    LogAndPrint(Me.ToString & "." & strMeth & " started")
    m_db = dbToUse

    'Add handlers to the selected objects.
    EnableEventHandling()
  End Sub

  ''' <summary>
  ''' The HandlersActive flag makes repeated calls harmless: without it a second AddHandler would
  ''' subscribe again and every erase would be recorded twice.
  ''' </summary>
  Public Sub EnableEventHandling()
    Dim strMeth As String = System.Reflection.MethodBase.GetCurrentMethod.Name
    LogAndPrint(Me.ToString & "." & strMeth & " started")
    If Me.HandlersActive = False Then
      Me.HandlersActive = True

      Try
        AddHandler m_db.ObjectErased, AddressOf ObjectErasedEventHandler


      Catch ex As Autodesk.AutoCAD.Runtime.Exception
        LogAndPrint(ex)
      End Try

    End If
  End Sub

  ''' <summary>
  ''' The flag keeps RemoveHandler to one call per subscription; calling it when not active does
  ''' nothing.
  ''' </summary>
  Public Sub DisableEventHandling()
    Dim strMeth As String = System.Reflection.MethodBase.GetCurrentMethod.Name
    LogAndPrint(Me.ToString & "." & strMeth & " started")
    If Me.HandlersActive = True Then
      Me.HandlersActive = False
      Try
        RemoveHandler m_db.ObjectErased, AddressOf Me.ObjectErasedEventHandler

      Catch ex As Autodesk.AutoCAD.Runtime.Exception
        LogAndPrint(ex)
      End Try
    End If
  End Sub


  ''' <summary>
  ''' Handles the ObjectErased event of the database.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub ObjectErasedEventHandler(ByVal sender As Object, e As ObjectErasedEventArgs)
    Dim strMeth As String = System.Reflection.MethodBase.GetCurrentMethod.Name
    LogAndPrint(Me.ToString & "." & strMeth & " started")
    ' Erased is False when an erase is undone; such objects are only logged and nothing is removed
    ' from the list.
    If e.Erased Then
      LogAndPrint(e.DBObject.GetRXClass().ToString + " is being erased")
      ' This stays Nothing for anything that is not a support, so the XData scan below is skipped.
      Dim rb As ResultBuffer = Nothing
      Try
        ' Check that this object is a Support
        If e.DBObject.GetRXClass().IsDerivedFrom(RXObject.GetClass(GetType(DRALAVIK_Support))) Then
          Dim Spt As Autodesk.ProcessPower.PnP3dObjects.Support = e.DBObject
          If Not IsDBNull(Spt) Then
            Using tr As Transaction = e.DBObject.Database.TransactionManager.StartTransaction
              ' The XData is read from the support's symbol object, not from the support itself.
              Using s As DBObject = tr.GetObject(Spt.SymbolId, OpenMode.ForRead)
                rb = s.XData
                s.Dispose()
              End Using
            End Using
          End If
        End If

        ' Each erase of a matching support adds one entry, so erasing, undoing and erasing again
        ' adds the same ObjectId twice.
        If Not rb Is Nothing Then
          ' get Hanger and Velvavex_OLE
          Dim ID_Inst As ObjectId = Nothing
          Dim HangerMarkNo As String = ""
          Dim indx As Integer = -1
          Try

            If rb <> Nothing Then
              ' This holds the index of the first "Hangermark" string; the ASCII string right
              ' after it is taken as the hanger value.
              Dim ihangerStr As Integer = -1
              Dim indexXDaten As Integer = -1
              For Each tV As Autodesk.AutoCAD.DatabaseServices.TypedValue In rb.AsArray

                indexXDaten += 1

                ' Only the first "Hangermark" counts, so later ones cannot move the index.
                If ihangerStr = -1 And tV.TypeCode = DxfCode.ExtendedDataAsciiString AndAlso tV.Value.ToString = "Hangermark" Then ihangerStr = indexXDaten

                ' Until a Hangermark is found, ihangerStr + 1 is 0, so index 0 is also tested;
                ' XData starts with the application name (code 1001), not an ASCII string (code
                ' 1000).
                If ihangerStr + 1 = indexXDaten And tV.TypeCode = DxfCode.ExtendedDataAsciiString Then
                  ID_Inst = e.DBObject.ObjectId
                  HangerMarkNo = tV.Value
                  ' The loop stops here, so a "VELVAVEX_OLE" marker is only seen if it comes before
                  ' the hanger value. For example, [app, "VELVAVEX_OLE", "Hangermark", "H-12"] is
                  ' recorded, but [app, "Hangermark", "H-12", "VELVAVEX_OLE"] is not.
                  Exit For
                End If

                If indx = -1 And tV.TypeCode = DxfCode.ExtendedDataAsciiString AndAlso tV.Value.ToString = "VELVAVEX_OLE" Then indx = indexXDaten
              Next

              ' An entry is stored only when both the VELVAVEX_OLE marker and a non-empty hanger
              ' value were found.
              If indx <> -1 And Not IsNothing(ID_Inst) And HangerMarkNo <> "" Then
                m_oids.Add(New KeyValuePair(Of ObjectId, String)(ID_Inst, HangerMarkNo))
              End If
            End If

          Catch exp As System.Exception
            ShowExceptionMessage(exp)
          End Try
        End If


      Catch ex As Autodesk.AutoCAD.Runtime.Exception
        LogAndPrint(ex)
      End Try
    Else
      LogAndPrint(e.DBObject.GetRXClass().ToString + " is being unerased !!!")
    End If
  End Sub

#End Region ' Methods

End Class
