Imports System.Diagnostics
Imports System.IO
Imports Xunit

''' <summary>
''' The start opens the main menu, which shows the last save and then runs the licence check.
''' The program runs as its own process, since the licence refusal ends it with Environment.Exit.
''' </summary>
Public Class StartTests
    ''' <summary>Runs the start in a copy of what it needs (setup gets the copy): the program's files, the
    ''' licence settings file among them, and app/data; not the saves other tests leave in app/disk. Types the
    ''' lines and returns what it printed once it has ended by itself with code 0: standard input stays open.</summary>
    Shared Function Start(setup As Action(Of String), ParamArray typed() As String) As String
        Dim bin = Path.GetDirectoryName(GetType(EVVITO.modfrmMain).Assembly.Location)
        Dim dir = Path.Combine(Path.GetTempPath(), "evvito-a1-" & Guid.NewGuid().ToString("N"))
        Try
            My.Computer.FileSystem.CopyDirectory(Path.Combine(bin, "app", "data"), Path.Combine(dir, "app", "data"))
            For Each f In Directory.GetFiles(bin)
                File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
            Next
            setup(dir)

            Dim info As New ProcessStartInfo("mono", """" & Path.Combine(dir, "EVVITO.exe") & """") With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True, .WorkingDirectory = dir}
            info.EnvironmentVariables("MONO_IOMAP") = "all"
            Using p = Process.Start(info)
                Dim output = p.StandardOutput.ReadToEndAsync()
                For Each line In typed
                    p.StandardInput.WriteLine(line)
                Next
                p.StandardInput.Flush()
                Dim ended = p.WaitForExit(120000)
                If Not ended Then p.Kill()
                Dim text = output.Result
                Assert.True(ended, "the program kept running past the licence check: " & text)
                Assert.Equal(0, p.ExitCode)
                Return text
            End Using
        Finally
            Directory.Delete(dir, True)
        End Try
    End Function

    <Fact>
    Public Sub A1_StartShowsLastSaveThenLicenceRefusalEndsProgram()
        Dim text = Start(Sub(dir)
                             Dim save = Path.Combine(dir, "app", "disk", "saves", "myleague.cbb")
                             Directory.CreateDirectory(Path.GetDirectoryName(save))
                             File.WriteAllText(save, "")
                             LeagueTests.SetLastSave(save, dir)
                         End Sub)
        Assert.Contains("MYLEAGUE.CBB]", text)
        Assert.Contains("LICENSE KEY MANAGEMENT", text)
    End Sub

    <Fact>
    Public Sub A1_A2_DamagedLicenceSettingsShowTheQlmMessageThenEndProgram()
        Dim text = Start(Sub(dir) File.WriteAllText(Directory.GetFiles(dir, "*.lw.xml").Single(), "garbage<"), "OK")
        Assert.Contains("dialog: QLM" & Environment.NewLine & "> OK", text)
        Assert.DoesNotContain("error", text)
    End Sub
End Class
