''' <summary>
''' Runs the host stand-in with the plug-in, as the README's start command does, feeding it the given
''' command lines and returning everything it printed.
''' </summary>
Public Module HostSession

    Public ReadOnly RepoRoot As String = FindRepoRoot()

    Private Function FindRepoRoot() As String
        Dim dir As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
        While Not File.Exists(Path.Combine(dir, "start.sh"))
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
        End While
        Return dir
    End Function

    ''' <summary>The plug-in's user settings file of a session run by Run (HOME = project).</summary>
    Public Function SettingsFile(project As String) As String
        Return Path.Combine(project, ".config", "DRALAVIK", "AutoCAD plugins", "DRALAVIKVelvavex4Plant3D", "VELVAVEX3Dplugin.xml")
    End Function

    ''' <summary>Copies the example Plant project into a fresh folder and returns its path.</summary>
    Public Function NewProject() As String
        Dim target As String = Path.Combine(Path.GetTempPath(), "plantproj_" & Guid.NewGuid().ToString("N"))
        My.Computer.FileSystem.CopyDirectory(Path.Combine(RepoRoot, "example", "Project"), target)
        ' Supports that a run of the example left in its VELVAVEX project are not part of it.
        For Each designed In Directory.GetFiles(Path.Combine(target, "VelvavexProject"), "*.l3d") : File.Delete(designed) : Next
        Return target
    End Function

    ''' <summary>Starts the host on the project's drawing, types the lines and returns the transcript.</summary>
    Public Function Run(project As String, drawing As String, ParamArray lines() As String) As String
        Return RunIn(Nothing, project, drawing, lines)
    End Function

    ''' <summary>As Run, with the host's locale set by LANG (Nothing: the inherited one).</summary>
    Public Function RunIn(lang As String, project As String, drawing As String, ParamArray lines() As String) As String
        Dim psi As New ProcessStartInfo("bash", String.Format("""{0}"" --project ""{1}"" ""{2}""", Path.Combine(RepoRoot, "start.sh"), project, drawing))
        psi.UseShellExecute = False
        psi.RedirectStandardInput = True
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        psi.EnvironmentVariables("HOME") = project
        If lang IsNot Nothing Then psi.EnvironmentVariables("LANG") = lang
        Using p As Process = Process.Start(psi)
            Dim errText = p.StandardError.ReadToEndAsync()
            Dim output = p.StandardOutput.ReadToEndAsync()
            p.StandardInput.Write(String.Join(vbLf, lines) & vbLf)
            p.StandardInput.Close()
            ' A host that hangs (e.g. on a dialog nobody closes) must not hold the test run.
            If Not p.WaitForExit(180000) Then Process.Start("pkill", "-P " & p.Id).WaitForExit() : p.Kill()
            p.WaitForExit()
            Return output.Result & errText.Result
        End Using
    End Function

End Module
