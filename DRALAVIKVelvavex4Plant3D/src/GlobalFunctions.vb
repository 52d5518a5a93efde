' Reports and logs errors for the plug-in. ExMsgFormat assembles a text report from resource
' headers, assembly name, version and path, and the exception's message, failing method and full
' text. ShowExceptionMessage first writes to the log through LogAndPrint and then shows the report
' in an AutoCAD alert dialog. LogAndPrint stamps each entry with the current time and indents
' continuation lines before writing to the application's default file log. DebugPrint is marked
' Conditional("DEBUG"), so calls to it are dropped from builds without that symbol.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports System.Math


Module GlobalFunctions

   Private Function ExMsgFormat(ByVal e As Exception)
      Dim str As String

      ' The resource texts are used as format strings in which {0} stands for a line break.
      str = String.Format(My.Resources.VELVAVEXPlugInForAutoCADERRORX0 &
                          "===================================================={0}" &
                          My.Resources.PleaseMakeAScreenShotOfThisMessageAndSendI &
                          "===================================================={0}{0}",
                          vbNewLine)

      ' get additional assembly info
      Dim assyName As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
      Dim assyLocation As String = System.Reflection.Assembly.GetExecutingAssembly().Location
      Dim assyVersion As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
      str &= "Assembly name      : " & assyName & vbNewLine
      str &= "Assembly version   : " & assyVersion & vbNewLine
      str &= "Assembly file path : " & vbNewLine & assyLocation & vbNewLine & vbNewLine
      str &= "====================================================" & vbNewLine & vbNewLine

      ' get exception details
      Try
         str = String.Format("{0}{1}",
                             str,
                             String.Format(My.Resources.An_0_Exception_occured_in_Function_1_Details &
                                           vbNewLine,
                                           e.Message,
                                           e.TargetSite.Name,
                                           e.ToString()
                                           )
                             )
      Catch ex As Exception
         str = String.Format("{0}{1}",
                             str,
                             String.Format(My.Resources.AnX0ExceptionOccuredInFunctionX1DetailsX2X,
                                           e.Message,
                                           e.TargetSite.Name,
                                           e.ToString(),
                                           vbNewLine
                                           )
                             )
      End Try

      Return str
   End Function

   ''' <summary>
   ''' The caller's text and the exception are logged as separate entries, while the dialog shows
   ''' both together.
   ''' </summary>
   Public Sub ShowExceptionMessage(str As String, e As Exception)

      ' first log message and exception
      LogAndPrint(str)
      LogAndPrint(e)

      ' now show message to user
      ShowAlertDialog(str & vbNewLine & ExMsgFormat(e))
   End Sub

   Public Sub ShowExceptionMessage(e As Exception)

      ' first log message and exception
      LogAndPrint(e)

      ' now show message to user
      ShowAlertDialog(ExMsgFormat(e))
   End Sub

   <System.Diagnostics.Conditional("DEBUG")>
   Public Sub DebugPrint(s As String)

   End Sub

   Public Sub LogAndPrint(s As String)
      Dim ts As String
      Dim s2 As String
      Dim space As String
      Dim i As Integer
      Dim loggingIsEnabled As Boolean

      ' Continuation lines are padded to the stamp's width. A 22-character stamp gives every later
      ' line of s 22 leading spaces, so it lines up under the first line's text.
      ts = Now().ToString & " : "
      space = ""
      For i = 1 To ts.Length
         space &= " "
      Next
      space = vbNewLine & space

      s2 = ts & s.Replace(vbNewLine, space)

      ' write string in log-file
      Try
         loggingIsEnabled = My.VelvavexAcadPlugInSettings.LoggingEnabled
      Catch
         ' setting value does not exists in older versions
         ' in this case, use default value
         loggingIsEnabled = True
      End Try

      ' now log the string
      If loggingIsEnabled Then
         My.Application.Log.DefaultFileLogWriter.WriteLine(s2)
         ' Flushing after every line keeps entries in the file even if the host ends soon
         ' afterwards.
         My.Application.Log.DefaultFileLogWriter.Flush()
      End If

   End Sub

   Public Sub LogAndPrint(ex As Exception)
      LogAndPrint(ExMsgFormat(ex))
   End Sub

End Module
