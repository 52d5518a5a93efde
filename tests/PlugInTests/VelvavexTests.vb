Imports System.Globalization
Imports System.Text.RegularExpressions

Public Class VelvavexTests

    ''' <summary>Handle and extents (min x, y, z, max x, y, z) of the support with this hanger mark in the last LIST.</summary>
    Friend Shared Function Support(output As String, mark As String) As Tuple(Of String, Double())
        Dim list As String = output.Substring(output.LastIndexOf("Command: LIST"))
        Dim m As Match = Regex.Match(list, "DRALAVIK_Support (\w+) .*block=" & mark & " extents=\(([-\d.]+),([-\d.]+),([-\d.]+)\)-\(([-\d.]+),([-\d.]+),([-\d.]+)\)")
        Assert.True(m.Success, "no support " & mark)
        Return Tuple.Create(m.Groups(1).Value, Enumerable.Range(2, 6).Select(Function(i) Double.Parse(m.Groups(i).Value, CultureInfo.InvariantCulture)).ToArray())
    End Function

    Private Shared Function Velvavex(project As String, mark As String) As String
        Return File.ReadAllText(Path.Combine(project, "VelvavexProject", mark & ".l3d"))
    End Function

    <Fact>
    Public Sub VelvavexDesignsRepeatsAndModifiesSupports()
        Dim project = NewProject()
        Dim dwg = Path.Combine(project, "Pipes.dwg")
        Dim output = Run(project, dwg,
                         "VELVAVEX1", "21", "2000,0,3000", "2000,0,4500",
                         "VELVAVEX1", "21", "4000,0,3000", "4000,0,4000",
                         "VELVAVEX4", "21", "1000,0,3000", "1000,300,4200", "1000,-300,4200",
                         "VELVAVEX", "21", "5000,0,3000", "5000,600,4200", "5000,-600,4200", "SAVE", "LIST")
        ' The rods reach from the clamp to the lug at the connection point: 1150 mm in two rods, 650 mm in one.
        Assert.Equal(4500, Support(output, "H0001").Item2(5))
        Assert.Equal(4000, Support(output, "H0002").Item2(5))
        Assert.Equal(2, Regex.Matches(Velvavex(project, "H0001"), "302115 .* 575 ").Count)
        Assert.Single(Regex.Matches(Velvavex(project, "H0002"), "302115 .* 650 "))
        ' The trapeze is as wide as the connection points are apart; VELVAVEX reran configuration 4.
        Assert.InRange(Support(output, "H0003").Item2(4), 300, 400)
        Assert.InRange(Support(output, "H0004").Item2(4), 600, 700)
        Assert.Contains("breiteEingabe 1200", Velvavex(project, "H0004"))

        ' LICADmod turns the first support into a trapeze of configuration 4 under the same mark.
        Dim first = Support(output, "H0001").Item1
        output = Run(project, dwg, "LICADmod", first, "21", "4", "2000,0,3000", "2000,500,4400", "2000,-500,4400", "LIST")
        Dim modified = Support(output, "H0001")
        Assert.NotEqual(first, modified.Item1)
        Assert.Equal(4400, modified.Item2(5))
        Assert.InRange(modified.Item2(4), 500, 600)
        Assert.Contains("breiteEingabe 1000", Velvavex(project, "H0001"))
        Assert.Equal(4, Regex.Matches(output.Substring(output.LastIndexOf("Command: LIST")), "DRALAVIK_Support ").Count)
    End Sub

    <Fact>
    Public Sub VerticalConfiguration1AndMissingProjectDirectoryAreReported()
        Dim project = NewProject()
        Directory.Delete(Path.Combine(project, "VelvavexProject"), True)
        Dim output = Run(project, Path.Combine(project, "Pipes.dwg"),
                         "VELVAVEX1", "", "Vertical", "8000,0,2000", "",
                         "VELVAVEX1", "21", "2000,0,3000", "2000,0,4500", "LIST")
        Assert.Contains("Vertical pipe support with configuration no. 1 not possible!", output)
        Assert.Contains("Error: VELVAVEX project directory doesn't exist!", output)
        Assert.DoesNotContain("DRALAVIK_Support", output)
    End Sub

    <Fact>
    Public Sub EachConfigurationReachesVelvavexAsItsOwn()
        ' TranslateConfigNo: H 2, 3, 5 and V 4, 5 each give the VELVAVEX configuration of their kind; V 2 gives none.
        Dim project = NewProject()
        Dim output = Run(project, Path.Combine(project, "Pipes.dwg"),
                         "VELVAVEX2", "21", "1000,0,3000", "1000,0,2700",
                         "VELVAVEX3", "21", "2000,0,3000", "2000,0,2400",
                         "VELVAVEX5", "21", "3000,0,3000", "3000,500,3800", "3000,0,4600",
                         "VELVAVEX4", "22", "8000,0,2000", "8000,300,3500", "8000,-300,3500",
                         "VELVAVEX5", "22", "8000,0,1000", "8000,400,1800", "8000,0,2600",
                         "VELVAVEX2", "", "Vertical", "5000,0,1000", "5000,0,500")
        Assert.Contains(" 581111 ", Velvavex(project, "H0001"))
        Assert.Contains(" 292115 ", Velvavex(project, "H0002"))
        Assert.Equal(2, Regex.Matches(Velvavex(project, "H0003"), " Trapeze ").Count)
        Assert.Contains(" 441111 ", Velvavex(project, "H0004"))
        Assert.Single(Regex.Matches(Velvavex(project, "H0004"), " Trapeze "))
        Assert.Equal(2, Regex.Matches(Velvavex(project, "H0005"), " Trapeze ").Count)
        Assert.Contains("Vertical pipe support with configuration no. 2 not possible!", output)
        Assert.False(File.Exists(Path.Combine(project, "VelvavexProject", "H0006.l3d")))
    End Sub

    <Fact>
    Public Sub JigsPlacePointsByTheirRules()
        Dim project = NewProject()
        ' Pipe 30 rises at 45 degrees.
        File.AppendAllText(Path.Combine(project, "Pipes.dwg"), "PIPE|30|0|0,0,0|3000,0,3000|219.1" & vbLf & "ROW|30|4|Pipe" & vbLf)
        Dim output = Run(project, Path.Combine(project, "Pipes.dwg"),
                         "VELVAVEX1", "21", "7000,500,3300", "6500,300,4500",
                         "VELVAVEX4", "21", "3000,0,3000", "3000,400,3100", "3000,-400,4300",
                         "VELVAVEX1", "30", "1000,0,1000", "1100,0,2500", "LIST")
        ' The pipe center is taken on the pipe axis within the pipe, the top point straight above it.
        Assert.Contains("Support information: Height = 1500", output)
        Dim hanger = Support(output, "H0001").Item2
        Assert.Equal(6000, (hanger(0) + hanger(3)) / 2)
        Assert.Equal(0, (hanger(1) + hanger(4)) / 2)
        ' A first point of configuration 4 too low for the range keeps the default height, its width counts,
        ' and so does the connection point.
        Assert.Contains("Height 2 = 1300 / Width = 800 / Height 1 = 1500", output)
        Assert.Contains("ConPt 3000 400 4500", Velvavex(project, "H0002"))
        ' At the sloped pipe the support stands upright: the point 100 mm along the pipe is 1500 mm high.
        Assert.Equal(2500, Support(output, "H0003").Item2(5))
    End Sub

End Class
