Public Class ExportTests

    ' Extents "(min)-(max)" of the solids in a drawing file written by the stand-in.
    Private Shared Function SolidExtents(file As String) As String
        Dim pts = IO.File.ReadAllLines(file).Where(Function(l) l.StartsWith("SOLID|")).
                  SelectMany(Function(l) l.Split("|"c).Skip(3)).
                  Select(Function(p) p.Split(","c).Select(Function(v) Double.Parse(v, Globalization.CultureInfo.InvariantCulture)).ToArray()).ToList()
        Dim f = Function(i As Integer, take As Func(Of IEnumerable(Of Double), Double)) Math.Round(take(pts.Select(Function(p) p(i))), 6)
        Return String.Format("({0},{1},{2})-({3},{4},{5})", f(0, AddressOf Enumerable.Min), f(1, AddressOf Enumerable.Min), f(2, AddressOf Enumerable.Min),
                             f(0, AddressOf Enumerable.Max), f(1, AddressOf Enumerable.Max), f(2, AddressOf Enumerable.Max))
    End Function

    <Fact>
    Public Sub ExportOfOneTypeWritesEachVariantAndAMissingFolderWritesNothing()
        Dim project = NewProject()
        Dim exportDir = Path.Combine(project, "exp")
        Directory.CreateDirectory(exportDir)
        Dim output = Run(project, Path.Combine(project, "Pipes.dwg"),
                         "LIPART", "@click Button1", "@folder " & exportDir, "@set cbOnlyCurrPrdGrp on", "@click btnCreate_DWGs", "@ok",
                         "@set tbExportDir " & Path.Combine(project, "missing"), "@click btnCreate_DWGs", "@ok", "@close", "QUIT")
        Assert.Contains("** MESSAGE: All parts exported.", output)
        Assert.Contains("** MESSAGE: Directory does not exist.", output)
        Assert.False(Directory.Exists(Path.Combine(project, "missing")))
        Assert.Contains("<ExportPath>" & exportDir & "</ExportPath>", File.ReadAllText(SettingsFile(project)))

        ' TYPE11 (parts 112115 and 114115): E at min, midpoint and max (e to e + travel 75), each without and with type 71.
        Dim typeDir = Path.Combine(exportDir, "TYPE11")
        Dim expected = {"112115_E150", "112115_E187", "112115_E225", "114115_E200", "114115_E237", "114115_E275"}
        Assert.Equal(expected.Concat(expected.Select(Function(n) n.Replace("_E", "_w71_E"))).OrderBy(Function(n) n, StringComparer.Ordinal),
                     Directory.GetFiles(typeDir).Select(Function(f) Path.GetFileNameWithoutExtension(f)).OrderBy(Function(n) n, StringComparer.Ordinal))
        For Each f In Directory.GetFiles(typeDir)
            Assert.Contains("VIEW|swiso", File.ReadAllText(f))
        Next
        ' The part at the origin: half g and a across, from -(E + x) up to x (112115: g 50, a 60, x 20; 114115: g 60, a 80, x 25).
        Assert.Equal("(-25,-30,-170)-(25,30,20)", SolidExtents(Path.Combine(typeDir, "112115_E150.dwg")))
        Assert.Equal("(-25,-30,-245)-(25,30,20)", SolidExtents(Path.Combine(typeDir, "112115_E225.dwg")))
        Assert.Equal("(-30,-40,-262)-(30,40,25)", SolidExtents(Path.Combine(typeDir, "114115_E237.dwg")))
        Assert.Contains("INSERT|", File.ReadAllText(Path.Combine(typeDir, "114115_E237.dwg")))
    End Sub

End Class
