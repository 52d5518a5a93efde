' Stand-in for the AutoCAD .NET API (not the real product), written for this project:
' Autodesk.AutoCAD.EditorInput - the command-line editor, prompts and jigs, answered from the console
' (AcadStandIn.Host.ReadLine): a point is typed as "x,y,z" (or "x,y"), an entity as its handle (hex,
' optionally followed by the picked point), an empty line is Enter, end of input is Cancel.

Imports System.Globalization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcadStandIn

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum PromptStatus
        None = 5000
        OK = 5100
        Keyword = -5005
        Cancel = -5002
        [Error] = -5001
    End Enum

    Public Enum SamplerStatus
        OK = 0
        NoChange = 1
        Cancel = 2
    End Enum

    <Flags>
    Public Enum UserInputControls
        Accept3dCoordinates = &H80
        NoZeroResponseAccepted = 2
        NoNegativeResponseAccepted = 4
    End Enum

    ''' <summary>Keywords of a prompt (matched by global name, case-insensitive, or an unambiguous prefix).</summary>
    Public Class KeywordCollection
        Friend ReadOnly Names As New List(Of String)

        Friend Sub New()
        End Sub

        Public Sub Add(globalName As String)
            Names.Add(globalName)
        End Sub
        ''' <summary>
        ''' localName and displayName are dropped in this stub, so only the global name is listed in
        ''' the prompt and matched against input; AutoCAD keeps all three, matching typed input
        ''' against the local names and showing the display names.
        ''' </summary>
        Public Sub Add(globalName As String, localName As String, displayName As String)
            Names.Add(globalName)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Names.Count
            End Get
        End Property

        ''' <summary>The keyword the input names, or Nothing.</summary>
        Friend Function Match(input As String) As String
            Dim t As String = input.Trim().TrimStart("_"c)
            If t = "" Then Return Nothing
            Dim exact As String = Names.FirstOrDefault(Function(k) k.Equals(t, StringComparison.OrdinalIgnoreCase))
            If exact IsNot Nothing Then Return exact
            Dim starts As List(Of String) = Names.Where(Function(k) k.StartsWith(t, StringComparison.OrdinalIgnoreCase)).ToList()
            Return If(starts.Count = 1, starts(0), Nothing)
        End Function

        Friend Function Display() As String
            Return If(Names.Count = 0, "", " [" & String.Join("/", Names) & "]")
        End Function
    End Class

    Public MustInherit Class PromptOptions
        Private m_keywords As New KeywordCollection
        Protected Sub New(message As String)
            Me.Message = message
        End Sub
        Public Property Message As String
        Public ReadOnly Property Keywords As KeywordCollection
            Get
                Return m_keywords
            End Get
        End Property
        Friend Function PromptText() As String
            Dim m As String = If(Message, "").TrimEnd()
            If m.EndsWith(":") Then m = m.Substring(0, m.Length - 1)
            Return m & Keywords.Display() & ": "
        End Function
    End Class

    Public Class PromptStringOptions
        Inherits PromptOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptEntityOptions
        Inherits PromptOptions
        Friend ReadOnly Allowed As New List(Of KeyValuePair(Of Type, Boolean))
        Friend RejectMessage As String = "Invalid selection."
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property AllowNone As Boolean
        Public Sub SetRejectMessage(message As String)
            RejectMessage = message
        End Sub
        ''' <summary>
        ''' This stub takes AddAllowedClass without an earlier SetRejectMessage and falls back to a
        ''' default reject text, whereas AutoCAD throws unless SetRejectMessage was called first.
        ''' </summary>
        Public Sub AddAllowedClass(type As Type, exactMatch As Boolean)
            Allowed.Add(New KeyValuePair(Of Type, Boolean)(type, exactMatch))
        End Sub
    End Class

    Public Class JigPromptPointOptions
        Inherits PromptOptions
        Public Sub New()
            MyBase.New("")
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property UserInputControls As UserInputControls
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
    End Class

    Public Class PromptResult
        Friend Sub New(status As PromptStatus, stringResult As String)
            Me.Status = status
            Me.StringResult = stringResult
        End Sub
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property StringResult As String
        Public Overrides Function ToString() As String
            Return "(" & Status.ToString() & "," & StringResult & ")"
        End Function
    End Class

    Public Class PromptPointResult
        Inherits PromptResult
        Friend Sub New(status As PromptStatus, stringResult As String, value As Point3d)
            MyBase.New(status, stringResult)
            Me.Value = value
        End Sub
        Public ReadOnly Property Value As Point3d
    End Class

    Public Class PromptEntityResult
        Inherits PromptResult
        Friend Sub New(status As PromptStatus, stringResult As String, id As ObjectId, picked As Point3d)
            MyBase.New(status, stringResult)
            ObjectId = id
            PickedPoint = picked
        End Sub
        Public ReadOnly Property ObjectId As ObjectId
        Public ReadOnly Property PickedPoint As Point3d
    End Class

    ''' <summary>State of the point input seen by PointMonitor handlers.</summary>
    Public Class InputPointContext
        Friend Sub New(pt As Point3d, computed As Boolean)
            ComputedPoint = pt
            PointComputed = computed
        End Sub
        Public ReadOnly Property ComputedPoint As Point3d
        Public ReadOnly Property PointComputed As Boolean
    End Class

    Public Delegate Sub PointMonitorEventHandler(sender As Object, e As PointMonitorEventArgs)

    Public Class PointMonitorEventArgs
        Inherits EventArgs
        Friend ReadOnly ToolTips As New List(Of String)
        Friend Sub New(context As InputPointContext)
            Me.Context = context
        End Sub
        Public ReadOnly Property Context As InputPointContext
        ''' <summary>The text is printed after the point (as the tooltip would show it).</summary>
        Public Sub AppendToolTipText(value As String)
            ToolTips.Add(value)
        End Sub
    End Class

    ''' <summary>Only declared for a handler signature in the code.</summary>
    Public Class SelectionTextInputEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>Base of the jigs: the editor samples (one typed input per Drag) and then updates or draws.</summary>
    Public MustInherit Class Jig
        Friend Sub New()
        End Sub
        Friend MustOverride Function DoSample(prompts As JigPrompts) As SamplerStatus
        Friend MustOverride Sub DoUpdate()
    End Class

    Public MustInherit Class EntityJig
        Inherits Jig

        Private ReadOnly m_entity As Entity

        Protected Sub New(entity As Entity)
            m_entity = entity
        End Sub

        Protected ReadOnly Property Entity As Entity
            Get
                Return m_entity
            End Get
        End Property

        Protected MustOverride Function Sampler(prompts As JigPrompts) As SamplerStatus
        Protected MustOverride Function Update() As Boolean

        Friend Overrides Function DoSample(prompts As JigPrompts) As SamplerStatus
            Return Sampler(prompts)
        End Function
        Friend Overrides Sub DoUpdate()
            Update()
        End Sub
    End Class

    Public MustInherit Class DrawJig
        Inherits Jig

        Protected Sub New()
        End Sub

        ''' <summary>Default: acquire a point with plain options.</summary>
        Protected Overridable Function Sampler(prompts As JigPrompts) As SamplerStatus
            Dim r As PromptPointResult = prompts.AcquirePoint(New JigPromptPointOptions())
            Return If(r.Status = PromptStatus.OK, SamplerStatus.OK, SamplerStatus.Cancel)
        End Function

        Protected MustOverride Function WorldDraw(draw As Global.Autodesk.AutoCAD.GraphicsInterface.WorldDraw) As Boolean

        Friend Overrides Function DoSample(prompts As JigPrompts) As SamplerStatus
            Return Sampler(prompts)
        End Function
        Friend Overrides Sub DoUpdate()
            WorldDraw(New Global.Autodesk.AutoCAD.GraphicsInterface.WorldDraw())
        End Sub
    End Class

    ''' <summary>Given to Sampler: each AcquirePoint reads one input line.</summary>
    Public Class JigPrompts
        Private ReadOnly m_ed As Editor
        Friend LastResult As PromptPointResult

        Friend Sub New(ed As Editor)
            m_ed = ed
        End Sub

        Public Function AcquirePoint(options As JigPromptPointOptions) As PromptPointResult
            LastResult = m_ed.ReadPoint(options)
            Return LastResult
        End Function
    End Class

    ''' <summary>The command line of one document.</summary>
    Public Class Editor

        Private ReadOnly m_doc As Document

        Public Event PointMonitor As PointMonitorEventHandler

        Friend Sub New(doc As Document)
            m_doc = doc
            ' Every new Editor starts in the world system, and the property only stores a matrix;
            ' in AutoCAD, reading or setting it reads or changes the drawing's current UCS.
            CurrentUserCoordinateSystem = Matrix3d.Identity
        End Sub

        Public ReadOnly Property Document As Document
            Get
                Return m_doc
            End Get
        End Property

        ''' <summary>UCS to world matrix (Identity = world).</summary>
        Public Property CurrentUserCoordinateSystem As Matrix3d

        ''' <summary>The viewport record "*Active" of the drawing.</summary>
        Public ReadOnly Property ActiveViewportId As ObjectId
            Get
                Dim vt As ViewportTable = TryCast(m_doc.Database.ViewportTableId.Target, ViewportTable)
                Return vt("*Active")
            End Get
        End Property

        ''' <summary>No screen to update.</summary>
        Public Sub UpdateTiledViewportsFromDatabase()
        End Sub

        ''' <summary>There is no screen: always returns Nothing.</summary>
        Public Function PointToScreen(pt As Point3d, viewportNumber As Integer) As Object
            ' AutoCAD returns a System.Windows.Point in screen coordinates; here the return type
            ' is Object and the value is Nothing.
            Return Nothing
        End Function

        Public Sub WriteMessage(message As String, ParamArray parameter As Object())
            If parameter IsNot Nothing AndAlso parameter.Length > 0 Then message = String.Format(message, parameter)
            Host.Write(message)
        End Sub

        ' Prompts once; returns the line (Nothing at end of input).
        Private Function Ask(text As String) As String
            Host.Prompt(text)
            Return Host.ReadLine()
        End Function

        Public Function GetString(prompt As String) As PromptResult
            Return GetString(New PromptStringOptions(prompt))
        End Function
        ''' <summary>Enter gives status None.</summary>
        Public Function GetString(options As PromptStringOptions) As PromptResult
            Dim line As String = Ask(options.PromptText())
            If line Is Nothing Then Return New PromptResult(PromptStatus.Cancel, "")
            ' a space ends the input: the rest answers the next prompts
            Dim words As String() = line.Split(New Char() {" "c, ChrW(9)}, StringSplitOptions.RemoveEmptyEntries)
            line = If(words.Length = 0, "", words(0))
            If words.Length > 1 Then Host.SetPendingInput(words.Skip(1))
            If line = "" Then Return New PromptResult(PromptStatus.None, "")
            Dim kw As String = options.Keywords.Match(line)
            If kw IsNot Nothing Then Return New PromptResult(PromptStatus.Keyword, kw)
            Return New PromptResult(PromptStatus.OK, line)
        End Function

        ''' <summary>Reads "x,y[,z]" or a keyword; raises PointMonitor for a point. Enter: Cancel.</summary>
        Friend Function ReadPoint(options As PromptOptions) As PromptPointResult
            Do
                Dim line As String = Ask(options.PromptText())
                If line Is Nothing Then Return New PromptPointResult(PromptStatus.Cancel, "", Point3d.Origin)
                If line.Trim() = "" Then
                    Host.Cancelled = True
                    Return New PromptPointResult(PromptStatus.Cancel, "", Point3d.Origin)
                End If
                Dim kw As String = options.Keywords.Match(line)
                If kw IsNot Nothing Then Return New PromptPointResult(PromptStatus.Keyword, kw, Point3d.Origin)
                Dim p As Point3d
                If ParsePoint(line, p) Then
                    Dim e As New PointMonitorEventArgs(New InputPointContext(p, True))
                    RaiseEvent PointMonitor(Me, e)
                    For Each t As String In e.ToolTips
                        Host.Print("  " & t)
                    Next
                    Return New PromptPointResult(PromptStatus.OK, "", p)
                End If
                Host.Print("Point or option keyword required.")
            Loop
        End Function

        Friend Shared Function ParsePoint(text As String, ByRef p As Point3d) As Boolean
            Dim parts As String() = text.Trim().Split(","c)
            If parts.Length < 2 OrElse parts.Length > 3 Then Return False
            Dim v(2) As Double
            For i As Integer = 0 To parts.Length - 1
                If Not Double.TryParse(parts(i).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, v(i)) Then Return False
            Next
            p = New Point3d(v(0), v(1), v(2))
            Return True
        End Function

        Public Function GetEntity(prompt As String) As PromptEntityResult
            Return GetEntity(New PromptEntityOptions(prompt))
        End Function
        ''' <summary>Reads a handle (hex) of a model-space entity, optionally followed by the picked point "x,y,z".</summary>
        Public Function GetEntity(options As PromptEntityOptions) As PromptEntityResult
            Do
                Dim line As String = Ask(options.PromptText())
                If line Is Nothing Then Return New PromptEntityResult(PromptStatus.Cancel, "", ObjectId.Null, Point3d.Origin)
                Dim words As String() = line.Split(New Char() {" "c, ChrW(9)}, StringSplitOptions.RemoveEmptyEntries)
                If words.Length = 0 Then
                    If options.AllowNone Then Return New PromptEntityResult(PromptStatus.None, "", ObjectId.Null, Point3d.Origin)
                    Continue Do
                End If
                Dim kw As String = options.Keywords.Match(line)
                If kw IsNot Nothing Then Return New PromptEntityResult(PromptStatus.Keyword, kw, ObjectId.Null, Point3d.Origin)
                Dim ent As Entity = FindEntity(words(0))
                If ent Is Nothing Then
                    Host.Print("*Invalid selection*")
                    Continue Do
                End If
                If options.Allowed.Count > 0 AndAlso Not options.Allowed.Any(Function(a) If(a.Value, ent.GetType() Is a.Key, a.Key.IsAssignableFrom(ent.GetType()))) Then
                    Host.Print(options.RejectMessage)
                    Continue Do
                End If
                Dim picked As Point3d
                If words.Length < 2 OrElse Not ParsePoint(words(1), picked) Then
                    Try
                        Dim ext As Extents3d = ent.GeometricExtents
                        picked = ext.MinPoint + 0.5 * (ext.MaxPoint - ext.MinPoint)
                    Catch ex As Runtime.Exception
                        picked = Point3d.Origin
                    End Try
                End If
                Return New PromptEntityResult(PromptStatus.OK, "", ent.ObjectId, picked)
            Loop
        End Function

        ' A live entity of model space by its hex handle (Nothing when there is none).
        Private Function FindEntity(hex As String) As Entity
            Dim value As Long
            If Not Long.TryParse(hex, NumberStyles.HexNumber, CultureInfo.InvariantCulture, value) Then Return Nothing
            Dim id As ObjectId = m_doc.Database.GetObjectId(False, New Handle(value), 0)
            Dim ent As Entity = TryCast(id.Target, Entity)
            If ent Is Nothing OrElse ent.IsErased OrElse ent.OwnerId <> m_doc.Database.ModelSpaceId Then Return Nothing
            Return ent
        End Function

        ''' <summary>Runs the jig on one input: a point gives OK + Value (after the jig's Update / WorldDraw),
        ''' a keyword gives Keyword + StringResult, Enter or end of input Cancel.</summary>
        Public Function Drag(jig As Jig) As PromptResult
            Dim prompts As New JigPrompts(Me)
            Dim status As SamplerStatus = jig.DoSample(prompts)
            Dim r As PromptPointResult = prompts.LastResult
            If r Is Nothing OrElse (status = SamplerStatus.Cancel AndAlso r.Status = PromptStatus.OK) Then
                Host.Cancelled = True
                Return New PromptPointResult(PromptStatus.Cancel, "", Point3d.Origin)
            End If
            If status = SamplerStatus.OK AndAlso r.Status <> PromptStatus.Cancel Then jig.DoUpdate()
            Return r
        End Function
    End Class

End Namespace
