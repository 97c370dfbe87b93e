Imports System.Diagnostics
Imports System.IO
Imports Xunit

''' <summary>
''' Job A1: the start opens the main menu, which shows the last save and then runs the licence check.
''' The program runs as its own process, since the licence refusal ends it with Environment.Exit.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub A1_StartShowsLastSaveThenLicenceRefusalEndsProgram()
        Dim bin = Path.GetDirectoryName(GetType(EVVITO.modfrmMain).Assembly.Location)
        Dim dir = Path.Combine(Path.GetTempPath(), "evvito-a1-" & Guid.NewGuid().ToString("N"))
        My.Computer.FileSystem.CopyDirectory(bin, dir)
        Dim save = Path.Combine(dir, "app", "disk", "saves", "myleague.cbb")
        Directory.CreateDirectory(Path.GetDirectoryName(save))
        File.WriteAllText(save, "")
        LeagueTests.SetLastSave(save, dir)

        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(dir, "EVVITO.exe") & """") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True, .WorkingDirectory = dir}
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Process.Start(info)
            ' Standard input stays open and silent: only the licence check can end this run.
            Dim output = p.StandardOutput.ReadToEndAsync()
            Dim ended = p.WaitForExit(120000)
            If Not ended Then p.Kill()
            Assert.True(ended, "the program kept running past the licence check: " & output.Result)
            Dim text = output.Result
            Assert.Contains("MYLEAGUE.CBB]", text)
            Assert.Contains("LICENSE KEY MANAGEMENT", text)
            Assert.Equal(0, p.ExitCode)
        End Using
        Directory.Delete(dir, True)
    End Sub
End Class
