''' <summary>
''' Runs the host on a fresh project and checks the catalog in two ways. First, an export of every
''' part type must leave 70 folders, and each drawing in them must hold solid lines; a beam width
''' that falls between catalog rows must resolve to the next larger row. Second, an imported support
''' that names an unknown part number must report the part and its lookup query, and leave no
''' DRALAVIK_Support in the listing.
''' </summary>
Public Class CatalogTests

    ''' <summary>
    ''' Keeps only the lines that start with SOLID|, in file order, joined by LF, so two drawings
    ''' compare equal exactly when those lines match; a drawing with none gives the empty string
    ''' that the all-files check rejects.
    ''' </summary>
    Private Shared Function Solids(file As String) As String
        Return String.Join(vbLf, IO.File.ReadAllLines(file).Where(Function(l) l.StartsWith("SOLID|")))
    End Function

    <Fact>
    Public Sub ExportOfAllTypesBuildsEveryPartOfTheCatalog()
        Dim project = NewProject()
        Dim exportDir = Path.Combine(project, "exp")
        Directory.CreateDirectory(exportDir)
        Dim output = Run(project, Path.Combine(project, "Pipes.dwg"),
                         "LIPART", "@click Button1", "@folder " & exportDir, "@click btnCreate_DWGs", "@ok", "@close", "QUIT")
        Assert.Contains("** MESSAGE: All parts exported.", output)
        Assert.DoesNotContain("** ALERT", output)
        ' Every type of the dialog's list, each part number and variant: a drawing holding its part.
        Assert.Equal(70, Directory.GetDirectories(exportDir).Length)
        Assert.All(Directory.GetFiles(exportDir, "*.dwg", SearchOption.AllDirectories), Sub(f) Assert.NotEqual("", Solids(f)))
        ' 782115 takes the row with the smallest b_Beam at least the width: 150 gets the 200 row.
        Dim beam = Path.Combine(exportDir, "TYPE78", "782115_L")
        Assert.Equal(Solids(beam & "200.dwg"), Solids(beam & "150.dwg"))
        ' Without this check the test would also pass if every width variant came out the same.
        Assert.NotEqual(Solids(beam & "100.dwg"), Solids(beam & "150.dwg"))
    End Sub

    <Fact>
    Public Sub PartMissingFromTheCatalogShowsItsMessage()
        Dim project = NewProject()
        Dim l3d = Path.Combine(project, "missing.l3d")
        ' The copy differs from Support_H1.l3d only in part number 491111 becoming 499999, so the
        ' failure comes from the catalog lookup of that one part.
        File.WriteAllText(l3d, File.ReadAllText(Path.Combine(project, "Support_H1.l3d")).Replace("491111", "499999"))
        Dim output = Run(project, Path.Combine(project, "Pipes.dwg"), "-L3DIMP " & l3d, "LIST", "QUIT")
        Assert.Contains("Part 499999 not found in data table", output)
        Assert.Contains("SELECT * FROM TYP49_2 WHERE (TypNr = '499999')", output)
        Assert.DoesNotContain("DRALAVIK_Support", output)
    End Sub

End Class
