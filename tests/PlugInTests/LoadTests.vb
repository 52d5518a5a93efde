''' <summary>
''' Checks that the plug-in loads against a fresh project and that QUIT saves its settings, then
''' checks the messages shown when drawings are opened. The first run has no settings file, so it
''' reports that and writes a default one. The second run reads a file that holds only the support
''' layer and writes it back with the missing values added. The last test opens a drawing outside
''' the project and a new one, and checks the project-membership messages and the missing-layer
''' warning.
''' </summary>
Public Class LoadTests

    <Fact>
    Public Sub LoadCreatesSettingsAndQuitSavesThem()
        Dim project = NewProject()
        ' Only QUIT is given, so the settings saved come from defaults alone.
        Dim output = Run(project, Path.Combine(project, "Pipes.dwg"), "QUIT")
        Assert.Contains("User configuration file doesn't exist", output)
        Assert.Contains("DRALAVIKVelvavex4Plant3D.dll (version 1.0.0.0) loaded", output)
        Assert.Contains("<PartAsBlock>true</PartAsBlock>", File.ReadAllText(SettingsFile(project)))

        ' A settings file that holds one value is read, and QUIT writes it back whole.
        File.WriteAllText(SettingsFile(project), "<?xml version=""1.0""?><ClsVelvavex4AcadUserXmlConfig><Layer_Support>Supports</Layer_Support></ClsVelvavex4AcadUserXmlConfig>")
        output = Run(project, Path.Combine(project, "Pipes.dwg"), "QUIT")
        Assert.DoesNotContain("User configuration file doesn't exist", output)
        Dim saved = File.ReadAllText(SettingsFile(project))
        Assert.Contains("<Layer_Support>Supports</Layer_Support>", saved)
        ' UseGroup was not in the file that was read, so it is saved with the default value false.
        Assert.Contains("<UseGroup>false</UseGroup>", saved)
    End Sub

    <Fact>
    Public Sub DocumentWatchersReportProjectMembershipAndLayer()
        Dim project = NewProject()
        ' The drawing sits beside the project folder rather than inside it, so it counts as
        ' outside the project.
        Dim outside = Path.Combine(project, "..", Path.GetFileName(project) & "_outside.dwg")
        ' Its only layer is Other, so the Supports layer set below is missing there.
        File.WriteAllText(outside, "LAYER|20|Other" & vbLf)
        Directory.CreateDirectory(Path.GetDirectoryName(SettingsFile(project)))
        File.WriteAllText(SettingsFile(project), "<?xml version=""1.0""?><ClsVelvavex4AcadUserXmlConfig><Layer_Support>Supports</Layer_Support></ClsVelvavex4AcadUserXmlConfig>")
        Dim output = Run(project, Path.Combine(project, "Pipes.dwg"), "OPEN " & outside, "NEW", "QUIT")
        Assert.Contains("isn't part of the current Plant 3D project", output)
        Assert.Contains("belongs to the current Plant 3D project", output)
        Assert.Contains("the selected layer for DRALAVIK supports does not exist", output)
    End Sub

End Class
