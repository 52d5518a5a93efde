' Stand-in host plumbing (not part of the real product), written for this project: the console I/O every
' prompt uses, the command queue filled by SendStringToExecute, and the project folder / drawing bookkeeping
' the console host (stubs/AcadHost) drives.

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("AcadHost")>

Namespace AcadStandIn

    Public NotInheritable Class Host

        Private Sub New()
        End Sub

        ''' <summary>Where prompts read from (the host's standard input by default).</summary>
        Public Shared Property Input As IO.TextReader = Console.In
        ''' <summary>Echo each line read, so a transcript of piped input reads like a session.</summary>
        Public Shared Property Echo As Boolean = Console.IsInputRedirected

        Private Shared ReadOnly s_pending As New Queue(Of String)
        Private Shared ReadOnly s_commands As New Queue(Of String)
        Private Shared s_atLineStart As Boolean = True

        ''' <summary>Next input line: first the words typed after the current command name, then standard input.
        ''' Nothing at end of input.</summary>
        Public Shared Function ReadLine() As String
            If s_pending.Count > 0 Then
                Dim w As String = s_pending.Dequeue()
                Write(w & vbLf)
                Return w
            End If
            Dim line As String = Input.ReadLine()
            If line Is Nothing Then
                If Not s_atLineStart Then Write(vbLf)
                Cancelled = True
                Return Nothing
            End If
            If Echo Then Write(line & vbLf)
            s_atLineStart = True
            Return line
        End Function

        ''' <summary>Set when a prompt of the running command was cancelled (the host resets it per command).</summary>
        Friend Shared Cancelled As Boolean

        ''' <summary>Words that answer the next prompts (the rest of a command line such as "-L3DIMP C:/a.l3d").</summary>
        Public Shared Sub SetPendingInput(words As IEnumerable(Of String))
            s_pending.Clear()
            For Each w As String In words
                s_pending.Enqueue(w)
            Next
        End Sub

        Public Shared Sub ClearPendingInput()
            s_pending.Clear()
        End Sub

        ''' <summary>Writes text as it is (CR LF and lone CR become line ends).</summary>
        Public Shared Sub Write(text As String)
            If String.IsNullOrEmpty(text) Then Return
            text = text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
            Console.Out.Write(text.Replace(vbLf, Environment.NewLine))
            s_atLineStart = text.EndsWith(vbLf)
            Console.Out.Flush()
        End Sub

        ''' <summary>Writes text on a line of its own.</summary>
        Public Shared Sub Print(text As String)
            If Not s_atLineStart Then Write(vbLf)
            Write(text & vbLf)
        End Sub

        ''' <summary>Writes a prompt at the start of a line (no line end: the answer follows).</summary>
        Public Shared Sub Prompt(text As String)
            text = If(text, "").Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).TrimStart(ChrW(10))
            If Not s_atLineStart Then Write(vbLf)
            Write(text)
        End Sub

        ''' <summary>Queues a command line (SendStringToExecute); the host runs it after the current command.
        ''' Several lines in one string become several commands.</summary>
        Public Shared Sub QueueCommand(text As String)
            For Each line As String In text.Replace(vbCr, vbLf).Split(ChrW(10))
                If line.Trim() <> "" Then s_commands.Enqueue(line.Trim())
            Next
        End Sub

        ''' <summary>Next queued command line, Nothing when none.</summary>
        Public Shared Function NextQueuedCommand() As String
            If s_commands.Count = 0 Then Return Nothing
            Return s_commands.Dequeue()
        End Function

        ''' <summary>Plant project folder the host was started with (Nothing = no project).</summary>
        Public Shared Property ProjectFolder As String

        ''' <summary>Folder for new drawings: the project folder, else the current directory.</summary>
        Public Shared Function NewDrawingPath() As String
            Dim folder As String = If(ProjectFolder, Environment.CurrentDirectory)
            Dim n As Integer = 1
            Do
                Dim p As String = IO.Path.Combine(folder, "Drawing" & n & ".dwg")
                If Not IO.File.Exists(p) AndAlso Not Application.DocumentManager.Cast(Of Document)().Any(Function(d) String.Equals(d.Name, p, StringComparison.OrdinalIgnoreCase)) Then Return p
                n += 1
            Loop
        End Function

        ''' <summary>Opens a drawing: a new empty one when path is Nothing (or missing and createIfMissing), else the
        ''' drawing file (see DrawingFile.vb).</summary>
        Public Shared Function OpenDrawing(path As String, Optional createIfMissing As Boolean = False) As Document
            If path Is Nothing Then Return Application.DocumentManager.AddDocument(New Database(), NewDrawingPath())
            path = IO.Path.GetFullPath(path)
            If createIfMissing AndAlso Not IO.File.Exists(path) Then Return Application.DocumentManager.AddDocument(New Database(), path)
            Return Application.DocumentManager.AddDocument(DrawingFile.Load(path), path)
        End Function

        ''' <summary>Saves the active drawing (to path, or to its own name).</summary>
        Public Shared Sub SaveDrawing(doc As Document, path As String)
            If path IsNot Nothing Then doc.Rename(IO.Path.GetFullPath(path))
            DrawingFile.Save(doc.Database, doc.Name)
        End Sub

        Public Shared Sub CloseDrawing(doc As Document)
            Application.DocumentManager.CloseDocument(doc)
        End Sub

        ''' <summary>Sets the view (as "-VIEW name" would) on the document's drawing.</summary>
        Public Shared Sub SetView(doc As Document, name As String)
            doc.Database.ViewName = name.TrimStart("_"c)
        End Sub

        ''' <summary>Plant class and properties linked to an object ("" when none), e.g. "Support ShortDescription=...".</summary>
        Public Shared Function PlantInfo(obj As DBObject) As String
            Return Autodesk.ProcessPower.DataLinks.PlantLinkData.Describe(obj)
        End Function

    End Class

End Namespace
