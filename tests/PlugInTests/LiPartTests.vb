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

End Class
