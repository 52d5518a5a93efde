' Stand-in host plumbing (not part of the real product), written for this project: the UI script driver.
' Nobody can click on the X display the host runs on, so the input lines drive the windows the plug-in
' opens (its forms, message boxes, open-file and folder dialogs). When a window opens the host prints
' "** DIALOG: <title>" (a message box: "** MESSAGE: <text> (<caption>: <answers>)"); while one is open,
' each input line (prompt "Dialog: ") is an action on the topmost window:
'   @set <control name> <value>   TextBox (and other controls): Text; ComboBox: selects the item whose
'                                 displayed text is <value>, else sets Text; CheckBox/RadioButton: on|off
'   @click <control name>         clicks a button (PerformClick), other controls get a Click
'   @ok | @yes | @no | @cancel    the button with that result (message box, or a form's button)
'   @file <path> [<path> ...]     chooses file(s) in an open/save file dialog ("..." around a path with spaces)
'   @folder <path>                chooses a folder in a folder dialog
'   @close                        closes the window
' A control is found by its Name anywhere in the window (also inside group boxes and user controls); a
' hidden or disabled one cannot be used. Other lines are refused while a window is open. Prompts raised
' inside an action (jigs, GetPoint...) read the following lines as usual. End of input closes every window
' (Cancel).
' How: a Windows Forms timer on the host's thread ticks inside every message loop (forms, message boxes and
' file dialogs all pump messages). A tick reads one line for the topmost window once the previous action has
' settled (SettleMs of messages, so the form's own timers and events run first), and runs it with a fresh
' timer ticking for the windows the action itself opens.

Imports System.Reflection
Imports System.Windows.Forms

Namespace AcadStandIn

    Public NotInheritable Class DialogDriver

        Private Const SettleMs As Integer = 300

        Private Shared ReadOnly s_seen As New List(Of Form)     ' open windows, in the order they appeared
        Private Shared ReadOnly s_busy As New HashSet(Of Form)  ' windows whose action is running
        Private Shared s_readyAt As DateTime
        Private Shared s_endOfInput As Boolean
        Private Shared s_timer As Timer

        Private Sub New()
        End Sub

        ''' <summary>Starts the driver on the calling (the host's STA) thread; message boxes shown before any
        ''' form (e.g. in Initialize) are driven too.</summary>
        Public Shared Sub Start()
            If s_timer IsNot Nothing Then Return
            ' an exception in a plug-in's event handler is printed (no exception window to answer)
            AddHandler Application.ThreadException, Sub(sender, e) Host.Print("** Exception in dialog: " & e.Exception.ToString())
            s_timer = NewTimer()
        End Sub

        Private Shared Function NewTimer() As Timer
            Dim t As New Timer With {.Interval = 50}
            AddHandler t.Tick, AddressOf OnTick
            t.Start()
            Return t
        End Function

        ''' <summary>Shows a plug-in form and returns when it is closed: modal (ShowDialog), or modeless in a
        ''' message loop of its own that also ends when the form is hidden with no action running (its own
        ''' Hide/Show around a jig keeps it open).</summary>
        Public Shared Function ShowForm(form As Form, modal As Boolean) As DialogResult
            Start()
            If modal Then Return form.ShowDialog()
            form.Show()
            Do While Not form.IsDisposed AndAlso form.Visible
                Try
                    Application.DoEvents()
                Catch ex As Exception
                    Host.Print("** Exception in dialog: " & ex.ToString())
                End Try
                Threading.Thread.Sleep(10)
            Loop
            Return form.DialogResult
        End Function

        Private Shared Sub OnTick(sender As Object, e As EventArgs)
            s_seen.RemoveAll(Function(f) f.IsDisposed OrElse Not (f.Visible OrElse s_busy.Contains(f)))
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If f.Visible AndAlso Not s_seen.Contains(f) Then
                    s_seen.Add(f)
                    Announce(f)
                    s_readyAt = DateTime.Now.AddMilliseconds(SettleMs)
                End If
            Next
            Dim top As Form = s_seen.LastOrDefault(Function(f) f.Visible)
            If top Is Nothing OrElse s_busy.Contains(top) Then Return
            If s_endOfInput Then
                CloseWindow(top)
                Return
            End If
            If DateTime.Now < s_readyAt Then Return

            Host.Prompt("Dialog: ")
            Dim line As String = Host.ReadLine()
            If line Is Nothing Then
                s_endOfInput = True
                CloseWindow(top)
                Return
            End If
            s_busy.Add(top)
            Dim inner As Timer = NewTimer()
            Try
                Apply(top, line.Trim())
            Catch ex As Exception
                Host.Print("** Exception in dialog: " & If(TryCast(ex, TargetInvocationException)?.InnerException, ex).ToString())
            Finally
                inner.Dispose()
                s_busy.Remove(top)
                s_readyAt = DateTime.Now.AddMilliseconds(SettleMs)
            End Try
        End Sub

        ' The dialog object behind a common dialog's window (a FileDialog or FolderBrowserDialog), else Nothing.
        Private Shared Function CommonDialogOf(f As Form) As CommonDialog
            Return TryCast(GetField(f, "owner"), CommonDialog)
        End Function

        Private Shared Function IsMessageBox(f As Form) As Boolean
            Return f.GetType().Name = "MessageBoxForm"
        End Function

        Private Shared Sub Announce(f As Form)
            If IsMessageBox(f) Then
                Host.Print("** MESSAGE: " & CStr(GetField(f, "msgbox_text")) & " (" & f.Text & ": " &
                           String.Join(" ", MessageBoxResults(f).Select(Function(r) "@" & r.ToString().ToLowerInvariant())) & ")")
                Return
            End If
            Dim d As CommonDialog = CommonDialogOf(f)
            If TypeOf d Is FileDialog Then
                Host.Print("** DIALOG: " & f.Text & " (@file <path>" & If(MultiSelect(DirectCast(d, FileDialog)), " [<path> ...]", "") & ")")
            ElseIf TypeOf d Is FolderBrowserDialog Then
                Host.Print("** DIALOG: " & f.Text & " (@folder <path>)")
            Else
                Host.Print("** DIALOG: " & f.Text)
            End If
        End Sub

        Private Shared Function MessageBoxResults(f As Form) As DialogResult()
            Select Case DirectCast(GetField(f, "msgbox_buttons"), MessageBoxButtons)
                Case MessageBoxButtons.OKCancel : Return {DialogResult.OK, DialogResult.Cancel}
                Case MessageBoxButtons.AbortRetryIgnore : Return {DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore}
                Case MessageBoxButtons.YesNoCancel : Return {DialogResult.Yes, DialogResult.No, DialogResult.Cancel}
                Case MessageBoxButtons.YesNo : Return {DialogResult.Yes, DialogResult.No}
                Case MessageBoxButtons.RetryCancel : Return {DialogResult.Retry, DialogResult.Cancel}
                Case Else : Return {DialogResult.OK}
            End Select
        End Function

        ' Multiselect of an open-file dialog (a save dialog chooses one file).
        Private Shared Function MultiSelect(d As FileDialog) As Boolean
            Return TypeOf d Is OpenFileDialog AndAlso DirectCast(d, OpenFileDialog).Multiselect
        End Function

        ' End of input: the window closes as with its close box (a message box answers Cancel).
        Private Shared Sub CloseWindow(f As Form)
            Host.Print("** closing " & If(IsMessageBox(f), "message", "dialog " & f.Text))
            If f.Modal Then f.DialogResult = DialogResult.Cancel
            f.Close()
        End Sub

        Private Shared Sub Apply(f As Form, line As String)
            If Not line.StartsWith("@") Then
                Host.Print("** a dialog is open: use @set, @click, @ok, @yes, @no, @cancel, @file, @folder or @close")
                Return
            End If
            Dim verb As String = line.Split(" "c)(0).ToLowerInvariant()
            Dim rest As String = line.Substring(verb.Length).Trim()
            Select Case verb
                Case "@set", "@click"
                    Dim name As String = rest.Split(" "c)(0)
                    Dim c As Control = FindControl(f, name)
                    If c Is Nothing Then
                        Host.Print("** no control named """ & name & """ in " & f.Text)
                    ElseIf Not c.Visible OrElse Not c.Enabled Then
                        Host.Print("** " & name & " is " & If(c.Visible, "disabled", "hidden"))
                    ElseIf verb = "@click" Then
                        Click(c)
                    Else
                        SetValue(c, rest.Substring(name.Length).TrimStart())
                    End If
                Case "@ok", "@yes", "@no", "@cancel"
                    Answer(f, DirectCast([Enum].Parse(GetType(DialogResult), verb.Substring(1), True), DialogResult))
                Case "@file"
                    Dim d As FileDialog = TryCast(CommonDialogOf(f), FileDialog)
                    Dim paths As List(Of String) = SplitPaths(rest)
                    If d Is Nothing Then
                        Host.Print("** no file dialog is open")
                    ElseIf paths.Count = 0 OrElse (paths.Count > 1 AndAlso Not MultiSelect(d)) Then
                        Host.Print("** @file needs " & If(MultiSelect(d), "one or more paths", "one path"))
                    Else
                        ' typed into the file name box, as the dialog reads it, then its Open/Save button
                        Dim box As ComboBox = DirectCast(GetField(d, "fileNameComboBox"), ComboBox)
                        box.Text = If(paths.Count = 1, paths(0), String.Join(" ", paths.Select(Function(p) """" & p & """")))
                        DirectCast(GetField(d, "openSaveButton"), Button).PerformClick()
                    End If
                Case "@folder"
                    Dim d As FolderBrowserDialog = TryCast(CommonDialogOf(f), FolderBrowserDialog)
                    Dim path As String = IO.Path.GetFullPath(rest.Trim(""""c))
                    If d Is Nothing Then
                        Host.Print("** no folder dialog is open")
                    ElseIf Not IO.Directory.Exists(path) Then
                        Host.Print("** no folder " & path)
                    Else
                        SetField(d, "selectedPath", path)
                        DirectCast(GetField(d, "okButton"), Button).PerformClick()
                    End If
                Case "@close"
                    f.Close()
                Case Else
                    Host.Print("** unknown action " & verb)
            End Select
        End Sub

        ' Full paths, separated by blanks; "..." around a path that has blanks.
        Private Shared Function SplitPaths(text As String) As List(Of String)
            Dim paths As New List(Of String)
            Dim i As Integer = 0
            While i < text.Length
                If text(i) = " "c Then
                    i += 1
                    Continue While
                End If
                Dim quoted As Boolean = text(i) = """"c
                If quoted Then i += 1
                Dim j As Integer = text.IndexOf(If(quoted, """"c, " "c), i)
                If j < 0 Then j = text.Length
                paths.Add(IO.Path.GetFullPath(text.Substring(i, j - i)))
                i = j + 1
            End While
            Return paths
        End Function

        Private Shared Function FindControl(parent As Control, name As String) As Control
            For Each c As Control In parent.Controls
                If c.Name = name Then Return c
                Dim inner As Control = FindControl(c, name)
                If inner IsNot Nothing Then Return inner
            Next
            Return Nothing
        End Function

        Private Shared Sub Click(c As Control)
            Dim perform As MethodInfo = c.GetType().GetMethod("PerformClick", Type.EmptyTypes)
            If perform IsNot Nothing Then
                perform.Invoke(c, Nothing)
            Else
                GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {EventArgs.Empty})
            End If
        End Sub

        Private Shared Sub SetValue(c As Control, value As String)
            If TypeOf c Is CheckBox OrElse TypeOf c Is RadioButton Then
                If value <> "on" AndAlso value <> "off" Then
                    Host.Print("** @set " & c.Name & " takes on or off")
                ElseIf TypeOf c Is CheckBox Then
                    DirectCast(c, CheckBox).Checked = (value = "on")
                Else
                    DirectCast(c, RadioButton).Checked = (value = "on")
                End If
            ElseIf TypeOf c Is ComboBox Then
                Dim cb As ComboBox = DirectCast(c, ComboBox)
                Dim index As Integer = -1
                For i As Integer = 0 To cb.Items.Count - 1
                    If cb.GetItemText(cb.Items(i)) = value Then
                        index = i
                        Exit For
                    End If
                Next
                If index >= 0 Then cb.SelectedIndex = index Else cb.Text = value
                If cb.Text <> value Then Host.Print("** " & c.Name & " has no item """ & value & """")
            Else
                c.Text = value
            End If
        End Sub

        ' The button with that result: a message box's own, else a button of the form.
        Private Shared Sub Answer(f As Form, result As DialogResult)
            If IsMessageBox(f) Then
                If MessageBoxResults(f).Contains(result) Then
                    f.DialogResult = result
                    f.Close()
                    Return
                End If
            ElseIf CommonDialogOf(f) Is Nothing Then
                Dim b As Button = AllControls(f).OfType(Of Button)().FirstOrDefault(Function(x) x.DialogResult = result AndAlso x.Visible AndAlso x.Enabled)
                If b IsNot Nothing Then
                    b.PerformClick()
                    Return
                End If
            ElseIf result = DialogResult.Cancel Then
                f.Close()
                Return
            End If
            Host.Print("** no " & result.ToString() & " button in " & f.Text)
        End Sub

        Private Shared Function AllControls(parent As Control) As IEnumerable(Of Control)
            Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
        End Function

        Private Shared Function FindField(t As Type, name As String) As FieldInfo
            While t IsNot Nothing
                Dim fi As FieldInfo = t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
                If fi IsNot Nothing Then Return fi
                t = t.BaseType
            End While
            Return Nothing
        End Function

        Friend Shared Function GetField(o As Object, name As String) As Object
            Dim fi As FieldInfo = FindField(o.GetType(), name)
            Return If(fi Is Nothing, Nothing, fi.GetValue(o))
        End Function

        Private Shared Sub SetField(o As Object, name As String, value As Object)
            FindField(o.GetType(), name).SetValue(o, value)
        End Sub

    End Class

End Namespace
