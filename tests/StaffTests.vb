Imports System.IO
Imports Xunit
Imports EVVITO.ModGlobals

''' <summary>
''' Job E2 on its own league, since the coach retires from team 5.
''' </summary>
Public Class StaffTests
    <Fact>
    Public Sub E2_RetireAndStartANewCoach()
        ' Its own league: the retired coach leaves team 5.
        Assert.Contains("page: dashboard", Leagues.NewLeague("I5C"))
        Dim sw As New StringWriter, prev = Console.Out
        Console.SetOut(sw)
        Try
            g_webUI.Execute("go office.html")
            g_webUI.Execute("call loadUpdateNewCoach {""s1"":""Bo"",""s2"":""Gray""}")
        Finally
            Console.SetOut(prev)
        End Try
        Dim o = sw.ToString()
        Assert.Contains("page: office", o.Substring(o.IndexOf("> call loadUpdateNewCoach")))
        Assert.Equal("Ann", g_gameDB.loadDataListSQL("SELECT FirstName FROM RetiredCoaches")(0)("FirstName"))
        Assert.Equal("Bo", CoachList.Item(1).GetFirstName)
        Assert.Equal(0, CoachList.Item(1).TeamID)
        Assert.False(TeamList.Item(5).HumanOwned)
        Assert.True(File.Exists(Path.Combine(My.Application.Info.DirectoryPath, "app", "disk", "saves", "I5C", "Bo Gray.coa")))
    End Sub
End Class
