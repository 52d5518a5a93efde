''' <summary>
''' Checks what ERASE does for three kinds of support in one drawing. One whose VELVAVEX file still
''' exists has that file deleted. One whose file was removed beforehand draws the missing-support
''' warning. An imported one prints nothing about VELVAVEX. Erasing after the project directory is
''' removed reports that error.
''' </summary>
Public Class EraseTests

    ''' <summary>What the host printed for the command line.</summary>
    Private Shared Function Answer(output As String, commandLine As String) As String
        ' Splits the output at each Command: prompt and takes the one piece that starts with the
        ' command line plus a line break (LF or CRLF); Single throws unless exactly one piece
        ' matches, so every command line in one run must differ, as the three ERASE lines here do.
        Return output.Split({"Command: "}, StringSplitOptions.None).Single(Function(s) s.StartsWith(commandLine & vbLf) OrElse s.StartsWith(commandLine & vbCrLf))
    End Function

    <Fact>
    Public Sub ErasingAVelvavexSupportDeletesItInVelvavex()
        Dim project = NewProject()
        Dim dwg = Path.Combine(project, "Pipes.dwg")
        Dim velvavexProject = Path.Combine(project, "VelvavexProject")
        Dim output = Run(project, dwg,
                         "VELVAVEX1", "21", "2000,0,3000", "2000,0,4500",
                         "VELVAVEX1", "21", "4000,0,3000", "4000,0,4500",
                         "-L3DIMP " & Path.Combine(project, "Support_H1.l3d"), "SAVE", "LIST")
        Dim made = VelvavexTests.Support(output, "H0001").Item1
        Dim gone = VelvavexTests.Support(output, "H0002").Item1
        Dim imported = VelvavexTests.Support(output, "H1").Item1

        File.Delete(Path.Combine(velvavexProject, "H0002.l3d"))
        output = Run(project, dwg, "ERASE " & made, "ERASE " & gone, "ERASE " & imported)
        Assert.Contains("Support deleted in VELVAVEX.", Answer(output, "ERASE " & made))
        Assert.False(File.Exists(Path.Combine(velvavexProject, "H0001.l3d")))
        Assert.Contains("Warning: support doesn't exist in the VELVAVEX project!", Answer(output, "ERASE " & gone))
        Assert.DoesNotContain("VELVAVEX", Answer(output, "ERASE " & imported))

        ' The drawing was not saved, so the support is there again, but VELVAVEX's project directory is gone.
        Directory.Delete(velvavexProject, True)
        output = Run(project, dwg, "ERASE " & made)
        Assert.Contains("Error: VELVAVEX project directory doesn't exist!", Answer(output, "ERASE " & made))
    End Sub

End Class
