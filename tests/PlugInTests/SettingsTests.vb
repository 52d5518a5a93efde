Public Class SettingsTests

    <Fact>
    Public Sub LisetOkStoresChangesAndCancelKeepsThem()
        Dim project = NewProject()
        ' OK stores the changes; the dialog then reopens with them (OK unchanged keeps them); Cancel drops its changes.
        Dim output = Run(project, Path.Combine(project, "Pipes.dwg"),
                         "LISET", "@set cbLayerSupport Supports", "@set cbBlockGroupSelection Gruppe", "@click btnOK",
                         "LISET", "@click btnOK",
                         "LISET", "@set cbLayerSupport 0", "@set cbBlockGroupSelection Block", "@click btnCancel", "QUIT")
        Assert.Equal(3, output.Split({"** DIALOG: Einstellungen"}, StringSplitOptions.None).Length - 1)
        Dim saved = File.ReadAllText(SettingsFile(project))
        Assert.Contains("<Layer_Support>Supports</Layer_Support>", saved)
        Assert.Contains("<UseGroup>true</UseGroup>", saved)
    End Sub

End Class
