Public Class LiPartTests

    <Fact>
    Public Sub LipartPlacesTwoPartTypesAtPickedPointsAndAnEmptyEInsertsNothing()
        Dim project = NewProject()
        Directory.CreateDirectory(Path.GetDirectoryName(SettingsFile(project)))
        File.WriteAllText(SettingsFile(project), "<?xml version=""1.0""?><ClsVelvavex4AcadUserXmlConfig><Layer_Support>Supports</Layer_Support><UseGroup>true</UseGroup></ClsVelvavex4AcadUserXmlConfig>")
        Dim output = Run(project, Path.Combine(project, "Pipes.dwg"),
                         "LIPART", "@set cbArtNo 114115", "@click btnInsertPart", "1000,500,3000",
                         "@set cbType TYPE28", "@click btnInsertPart", "2000,0,0",
                         "@set cbType TYPE11", "@set tbEdim ", "@click btnInsertPart", "@ok", "@close", "LIST", "QUIT")
        ' 114115: g 60, a 80, x 25, E = e 200 (top at +x, rod down to -(E + x)); 282115: plate B 150, height e 200.
        Assert.Contains("layer=Supports block=DRALAVIK_114115_E200 extents=(970,460,2775)-(1030,540,3025)", output)
        Assert.Contains("layer=Supports block=DRALAVIK_282115 extents=(1925,-75,0)-(2075,75,200)", output)
        Assert.Contains("** MESSAGE: No E dimension entered.", output)
        Assert.Equal(2, output.Split({"BlockReference "}, StringSplitOptions.None).Length - 1)
    End Sub

    <Fact>
    Public Sub RangeChecksClampBlockingPositionAndEAndDeriveE()
        Dim project = NewProject()
        ' TYPE11 112115: E from e 150 to e + travel 225, blocking position 0 to 75, E = blocking position + 150.
        Dim output = Run(project, Path.Combine(project, "Pipes.dwg"),
                         "LIPART", "@set tbBlockPos 9999", "@ok", "@click btnInsertPart", "0,0,0",
                         "@set tbEdim 10", "@ok", "@click btnInsertPart", "500,0,0",
                         "@set tbEdim 200", "@click btnInsertPart", "1000,0,0", "@close", "LIST", "QUIT")
        Assert.Equal(1, output.Split({"** MESSAGE: Input value greater than allowed maximum."}, StringSplitOptions.None).Length - 1)
        Assert.Equal(1, output.Split({"** MESSAGE: Input value less than allowed minimum."}, StringSplitOptions.None).Length - 1)
        Assert.Contains("block=DRALAVIK_112115_E225 extents=(-25,-30,-245)-(25,30,20)", output)
        Assert.Contains("block=DRALAVIK_112115_E150 extents=(475,-30,-170)-(525,30,20)", output)
        Assert.Contains("block=DRALAVIK_112115_E200 extents=(975,-30,-220)-(1025,30,20)", output)
    End Sub

    <Fact>
    Public Sub PartsFollowTheirDimensionsOnASystemWithDecimalComma()
        Dim project = NewProject()
        Dim dwg = Path.Combine(project, "Pipes.dwg")
        Dim output = RunIn("de_DE.UTF-8", project, dwg,
                           "LIPART", "@set cbType TYPE34", "@set cbArtNo 341115", "@set tbLdim 350,5", "@click btnInsertPart", "0,0,0",
                           "@set cbType TYPE70", "@set cbArtNo 701115", "@set tbLdim 250", "@click btnInsertPart", "1000,0,0",
                           "@set cbType TYPE76001[1234]", "@set cbArtNo 760011", "@click btnInsertPart", "2000,0,0",
                           "@set cbType TYPE41", "@set cbArtNo 411113", "@click btnInsertPart", "3000,0,0",
                           "@set cbType TYPE44..5.", "@set cbArtNo 441151", "@click btnInsertPart", "4000,0,0", "@close", "LIST", "SAVE", "QUIT")
        ' 341115: the length 350,5 reaches the catalog lookup, which takes the 400 row (B 100, H 150).
        Assert.Contains("block=DRALAVIK_341115_L350_5 extents=(-75,-225.25,-250)-(75,225.25,-150)", output)
        ' 701115, rectangular: the bolt is as long as the entered L.
        Assert.Contains("block=DRALAVIK_701115 extents=(980,-15,0)-(1020,15,250)", output)
        ' 760011: the lugs stand k1 30 beyond the plate width bmin 120.
        Assert.Contains("block=DRALAVIK_760011_BP100 extents=(1910,-100,-25)-(2090,100,60)", output)
        ' 411113: a tangent point below its arc's centre stays below it.
        Assert.Contains("block=DRALAVIK_411113 extents=(2929.7372,-10,-155)-(3034.8902,10,34.9428)", output)
        ' 441151: both sides of the half ring end at the flange plate, so the part is symmetric in y.
        Dim lines = File.ReadAllLines(dwg)
        Dim ring = lines(Array.FindIndex(lines, Function(l) l.Contains("|DRALAVIK_441151|")) + 1).Split("|"c).Skip(3).
                   Select(Function(p) p.Split(","c).Select(Function(v) Math.Round(Double.Parse(v, Globalization.CultureInfo.InvariantCulture), 3) + 0.0).ToArray()).ToList()
        Dim side = Function(sign As Integer) New HashSet(Of Tuple(Of Double, Double, Double))(ring.Where(Function(p) sign * p(1) > 0).Select(Function(p) Tuple.Create(p(0), Math.Abs(p(1)), p(2))))
        Assert.True(side(1).SetEquals(side(-1)))
    End Sub

End Class
