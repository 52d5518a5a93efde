' Stand-in console host (not the real product), written for this project: loads a plug-in assembly into the
' AcadStandIn API and runs typed command lines.
'   AcadHost <plug-in.dll> [--project <folder>] [--load <dll>]... [<drawing file>]
' Host commands: NEW, OPEN <path>, SAVE [<path>], CLOSE, ERASE <handle>..., LIST, -VIEW <name>, ZOOM <how>, QUIT;
' any other word is a plug-in command (case-insensitive); words after it answer its first prompts.
' While a plug-in window is open, lines starting with "@" drive it (see AcadStandIn/DialogDriver.vb).

Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports AcadStandIn

Module Program

    Private ReadOnly s_commands As New Dictionary(Of String, KeyValuePair(Of String, MethodInfo))(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly s_instances As New Dictionary(Of Document, Dictionary(Of Type, Object))
    Private s_extApp As IExtensionApplication
    Private s_exitCode As Integer

    Sub Main(args As String())
        ' Windows Forms need a single-threaded apartment: the whole session runs on one STA thread.
        Dim t As New Thread(Sub() s_exitCode = Run(args))
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        t.Join()
        ' Ends the process at once: under Mono, detaching the catalog's pooled embedded Firebird
        ' connection at a normal exit can hang (the plug-in has saved its settings in Terminate).
        Console.Out.Flush()
        _exit(s_exitCode)
    End Sub

    <Runtime.InteropServices.DllImport("libc")>
    Private Sub _exit(status As Integer)
    End Sub

    Private Function Run(args As String()) As Integer
        Dim plugin As String = Nothing, drawing As String = Nothing
        Dim loads As New List(Of String)
        Dim i As Integer = 0
        While i < args.Length
            Select Case args(i)
                Case "--project" : i += 1 : If i < args.Length Then Host.ProjectFolder = IO.Path.GetFullPath(args(i))
                Case "--load" : i += 1 : If i < args.Length Then loads.Add(args(i))
                Case Else
                    If plugin Is Nothing Then plugin = args(i) Else drawing = args(i)
            End Select
            i += 1
        End While
        If plugin Is Nothing Then
            Console.Error.WriteLine("usage: AcadHost <plug-in.dll> [--project <folder>] [--load <dll>]... [<drawing file>]")
            Return 2
        End If
        If Host.ProjectFolder IsNot Nothing AndAlso Not IO.Directory.Exists(Host.ProjectFolder) Then
            Console.Error.WriteLine("project folder not found: " & Host.ProjectFolder)
            Return 2
        End If

        ' Assemblies the plug-in and the --load dlls bring along (e.g. System.Resources.Extensions for their
        ' resources) lie in their own folders, not the host's.
        Dim dirs As List(Of String) = loads.Concat({plugin}).Select(Function(p) IO.Path.GetDirectoryName(IO.Path.GetFullPath(p))).Distinct().ToList()
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender, e)
                Dim name As String = New AssemblyName(e.Name).Name
                Dim loaded As Assembly = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(Function(a) a.GetName().Name = name)
                If loaded IsNot Nothing Then Return loaded
                Dim file As String = dirs.Select(Function(d) IO.Path.Combine(d, name & ".dll")).FirstOrDefault(AddressOf IO.File.Exists)
                Return If(file IsNot Nothing, Assembly.LoadFrom(file), Nothing)
            End Function
        DialogDriver.Start()
        For Each l As String In loads
            Assembly.LoadFrom(IO.Path.GetFullPath(l))
        Next
        Dim asm As Assembly = Assembly.LoadFrom(IO.Path.GetFullPath(plugin))

        ' The drawing is opened after loading (so its plant objects get the plug-in's classes) and before
        ' Initialize (which needs an active document).
        Try
            If drawing Is Nothing AndAlso Host.ProjectFolder IsNot Nothing Then
                drawing = IO.Path.Combine(Host.ProjectFolder, "Drawing1.dwg")
            End If
            Host.OpenDrawing(drawing, True)  ' a drawing file that does not exist yet: a new drawing of that name
        Catch ex As System.Exception
            Console.Error.WriteLine("cannot open drawing: " & ex.Message)
            Return 1
        End Try
        LoadPlugin(asm)

        CommandLoop()

        If s_extApp IsNot Nothing Then
            Try
                s_extApp.Terminate()
            Catch ex As System.Exception
                Host.Print("** Terminate failed: " & ex.ToString())
            End Try
        End If
        Return 0
    End Function

    ''' <summary>Initializes the extension application, then registers the commands (none when Initialize fails).</summary>
    Private Sub LoadPlugin(asm As Assembly)
        Dim types As Type()
        Try
            types = asm.GetTypes()
        Catch ex As ReflectionTypeLoadException
            types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
        End Try
        Dim extAttr As ExtensionApplicationAttribute = asm.GetCustomAttributes(GetType(ExtensionApplicationAttribute), False).Cast(Of ExtensionApplicationAttribute)().FirstOrDefault()
        Dim extType As Type = If(extAttr IsNot Nothing, extAttr.Type,
            types.FirstOrDefault(Function(t) GetType(IExtensionApplication).IsAssignableFrom(t) AndAlso Not t.IsAbstract AndAlso t.GetConstructor(Type.EmptyTypes) IsNot Nothing))
        If extType IsNot Nothing Then
            Try
                s_extApp = DirectCast(Activator.CreateInstance(extType), IExtensionApplication)
                s_extApp.Initialize()
            Catch ex As System.Exception
                Host.Print("** Loading " & asm.GetName().Name & " failed: " & Unwrap(ex).Message)
                s_extApp = Nothing
                Return
            End Try
        End If
        Dim cmdTypes As Type() = asm.GetCustomAttributes(GetType(CommandClassAttribute), False).Cast(Of CommandClassAttribute)().Select(Function(a) a.Type).ToArray()
        If cmdTypes.Length = 0 Then cmdTypes = types
        For Each t As Type In cmdTypes
            For Each m As MethodInfo In t.GetMethods(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.Instance)
                For Each a As CommandMethodAttribute In m.GetCustomAttributes(GetType(CommandMethodAttribute), False)
                    ' Only GlobalName is registered, so a plug-in command can be typed only under
                    ' that name, whereas AutoCAD also registers the localized name given in
                    ' CommandMethodAttribute.
                    s_commands(a.GlobalName) = New KeyValuePair(Of String, MethodInfo)(a.GlobalName.ToUpperInvariant(), m)
                Next
            Next
        Next
    End Sub

    Private Function Unwrap(ex As System.Exception) As System.Exception
        While TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing
            ex = ex.InnerException
        End While
        Return ex
    End Function

    Private Sub CommandLoop()
        Do
            Dim line As String = Host.NextQueuedCommand()
            If line Is Nothing Then
                Host.Prompt("Command: ")
                line = Host.ReadLine()
                If line Is Nothing Then Exit Do
            Else
                Host.Prompt("Command: ")
                Host.Write(line & vbLf)
            End If
            If line.Trim() = "" Then Continue Do
            If Not Execute(line.Trim()) Then Exit Do
        Loop
    End Sub

    ''' <summary>Runs one command line; False for QUIT.</summary>
    Private Function Execute(line As String) As Boolean
        Dim words As String() = line.Split(New Char() {" "c, ChrW(9)}, StringSplitOptions.RemoveEmptyEntries)
        ' Both a leading underscore and a leading period are simply stripped, so either prefix
        ' runs the same lookup; in AutoCAD the underscore selects the command's global name and
        ' the period selects the built-in command even when it has been undefined.
        Dim name As String = words(0).TrimStart("_"c, "."c).ToUpperInvariant()
        Dim rest As String = line.Substring(words(0).Length).Trim().Trim(""""c)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Try
            Select Case name
                Case "QUIT", "EXIT" : Return False
                Case "NEW" : Host.OpenDrawing(Nothing) : Return True
                Case "OPEN"
                    If rest = "" Then rest = AskLine("File to open: ")
                    If rest <> "" Then Host.OpenDrawing(rest)
                    Return True
            End Select
            If doc Is Nothing Then
                If s_commands.ContainsKey(name) OrElse {"SAVE", "CLOSE", "ERASE", "LIST", "VIEW", "-VIEW"}.Contains(name) Then
                    Host.Print("No drawing is open.")
                Else
                    Host.Print("Unknown command """ & name & """.")
                End If
                Return True
            End If
            Select Case name
                Case "SAVE"
                    Host.SaveDrawing(doc, If(rest = "", Nothing, rest))
                    Host.Print("Saved " & doc.Name)
                Case "CLOSE" : Host.CloseDrawing(doc)
                Case "VIEW", "-VIEW" : Host.SetView(doc, If(rest = "", AskLine("View name: "), rest))
                ' ZOOM only records "zoom" plus its arguments as the drawing's view name and
                ' prints it, whereas AutoCAD's ZOOM changes what the display shows and saves
                ' nothing in the drawing.
                Case "ZOOM" : Host.SetView(doc, "zoom " & rest) : Host.Print("View: zoom " & rest)
                Case "ERASE" : EraseCommand(doc, words.Skip(1).ToList())
                Case "LIST" : ListCommand(doc)
                Case Else
                    If s_commands.ContainsKey(name) Then
                        RunPluginCommand(doc, s_commands(name), words.Skip(1))
                    Else
                        Host.Print("Unknown command """ & name & """.")
                    End If
            End Select
        Catch ex As System.Exception
            Host.Print("** " & Unwrap(ex).Message)
        End Try
        Return True
    End Function

    Private Function AskLine(prompt As String) As String
        Host.Prompt(prompt)
        Return If(Host.ReadLine(), "").Trim().Trim(""""c)
    End Function

    ' Raises a document event; an exception from a handler is printed, as the host would report it.
    Private Sub Raise(action As Action)
        Try
            action()
        Catch ex As System.Exception
            Host.Print("** Exception in event handler: " & Unwrap(ex).ToString())
        End Try
    End Sub

    Private Sub RunPluginCommand(doc As Document, cmd As KeyValuePair(Of String, MethodInfo), args As IEnumerable(Of String))
        Dim globalName As String = cmd.Key
        Dim m As MethodInfo = cmd.Value
        Host.Cancelled = False
        Host.SetPendingInput(args)
        Raise(Sub() doc.RaiseCommandWillStart(globalName))
        Try
            Dim target As Object = Nothing
            If Not m.IsStatic Then
                If Not s_instances.ContainsKey(doc) Then s_instances(doc) = New Dictionary(Of Type, Object)
                If Not s_instances(doc).TryGetValue(m.DeclaringType, target) Then
                    target = Activator.CreateInstance(m.DeclaringType)
                    s_instances(doc)(m.DeclaringType) = target
                End If
            End If
            m.Invoke(target, Nothing)
        Catch ex As System.Exception
            Host.ClearPendingInput()
            Host.Print("** Exception in command " & globalName & ": " & Unwrap(ex).ToString())
            Raise(Sub() doc.RaiseCommandFailed(globalName))
            Return
        End Try
        Host.ClearPendingInput()
        If Host.Cancelled Then
            Raise(Sub() doc.RaiseCommandCancelled(globalName))
        Else
            Raise(Sub() doc.RaiseCommandEnded(globalName))
        End If
    End Sub

    ''' <summary>Erases the entities with the given hexHandles in one transaction (all or none).</summary>
    Private Sub EraseCommand(doc As Document, hexHandles As List(Of String))
        ' This ERASE takes hex handles, typed after the command or at this prompt, unlike
        ' AutoCAD's ERASE, which asks the user to select objects.
        If hexHandles.Count = 0 Then hexHandles = AskLine("Select objects (hexHandles): ").Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries).ToList()
        Dim db As Database = doc.Database
        Raise(Sub() doc.RaiseCommandWillStart("ERASE"))
        Try
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim ids As New List(Of ObjectId)
                For Each hx As String In hexHandles
                    Dim value As Long
                    Dim id As ObjectId = ObjectId.Null
                    If Long.TryParse(hx, NumberStyles.HexNumber, CultureInfo.InvariantCulture, value) Then id = db.GetObjectId(False, New Handle(value), 0)
                    ' One handle that is not a live entity throws inside the transaction, so
                    ' nothing at all is erased, whereas an AutoCAD selection simply leaves out
                    ' objects it cannot find.
                    If id.IsNull OrElse id.IsErased OrElse Not TypeOf tr.GetObject(id, OpenMode.ForRead) Is Entity Then Throw New ArgumentException("no entity with handle " & hx)
                    ids.Add(id)
                Next
                For Each id As ObjectId In ids
                    tr.GetObject(id, OpenMode.ForWrite).Erase()
                Next
                tr.Commit()
            End Using
            Host.Print(hexHandles.Count & " erased")
        Catch ex As System.Exception
            Host.Print("** ERASE: " & Unwrap(ex).Message)
            Raise(Sub() doc.RaiseCommandFailed("ERASE"))
            Return
        End Try
        Raise(Sub() doc.RaiseCommandEnded("ERASE"))
    End Sub

    ''' <summary>One line per model-space entity, then its XData and Plant data.</summary>
    Private Sub ListCommand(doc As Document)
        Dim db As Database = doc.Database
        Dim ents As List(Of Entity)
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ents = DirectCast(tr.GetObject(db.ModelSpaceId, OpenMode.ForRead), BlockTableRecord).Entities.ToList()
            tr.Commit()
        End Using
        Host.Print(doc.Name & ": " & ents.Count & " entities in model space" & If(db.ViewName Is Nothing, "", ", view " & db.ViewName))
        For Each e As Entity In ents
            Dim s As String = e.GetType().Name & " " & e.Handle.ToString() & " layer=" & e.Layer
            If TypeOf e Is BlockReference Then s &= " block=" & DirectCast(e, BlockReference).Name
            If TypeOf e Is Autodesk.ProcessPower.PnP3dObjects.Support Then
                Dim sym As BlockTableRecord = TryCast(DirectCast(e, Autodesk.ProcessPower.PnP3dObjects.Support).SymbolId.Target, BlockTableRecord)
                If sym IsNot Nothing Then s &= " block=" & sym.Name
            End If
            If TypeOf e Is Autodesk.ProcessPower.PnP3dObjects.Pipe Then
                Dim p As Autodesk.ProcessPower.PnP3dObjects.Pipe = DirectCast(e, Autodesk.ProcessPower.PnP3dObjects.Pipe)
                s &= " start=" & Fmt(p.StartPoint) & " end=" & Fmt(p.EndPoint) & " od=" & Num(p.OuterDiameter)
            End If
            Try
                Dim ext As Extents3d = e.GeometricExtents
                s &= " extents=" & Fmt(ext.MinPoint) & "-" & Fmt(ext.MaxPoint)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                s &= " extents=none"
            End Try
            Host.Print(s)
            Dim xd As ResultBuffer = e.XData
            If xd IsNot Nothing Then Host.Print("  xdata: " & String.Join(" ", xd.AsArray().Select(Function(tv) tv.TypeCode & ":" & XValue(tv.Value))))
            Dim plant As String = Host.PlantInfo(e)
            If plant <> "" Then Host.Print("  plant: " & plant)
            HostListBlock.Lines(e).ForEach(AddressOf Host.Print)
        Next
    End Sub

    Private Function Num(x As Double) As String
        Return Math.Round(x, 4).ToString(CultureInfo.InvariantCulture)
    End Function
    Private Function Fmt(p As Point3d) As String
        Return "(" & Num(p.X) & "," & Num(p.Y) & "," & Num(p.Z) & ")"
    End Function
    Private Function XValue(v As Object) As String
        If TypeOf v Is Point3d Then Return Fmt(DirectCast(v, Point3d))
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

End Module
