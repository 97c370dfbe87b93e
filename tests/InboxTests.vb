Imports Xunit
Imports EVVITO.ModGlobals

''' <summary>
''' The inbox page lists the logged-in user's mail, opening one marks it read, and the skip
''' summer mail reaches SkipSummer. Its own league, since the commissioner advances it to day 56.
''' </summary>
Public Class InboxTests
    <Fact>
    Public Sub D6_InboxListsOpensMarksReadAndSkipsSummer()
        Assert.Contains("page: dashboard", Leagues.NewLeague("I5B"))
        Dim o = Run("go email.html", "call returnItems", "call loadShowEmail {""i1"":1}", "go email.html", "call sidemenu.loadGoBack")
        Assert.Contains("html #emaillist: <table", o)
        Assert.Contains("html #emailbody: <h4>Welcome", o)
        Assert.Equal(1L, g_ownerDB(1).loadDataListSQL("SELECT Read FROM Emails WHERE ID = 1")(0)("Read"))
        Assert.Contains("goto: email.html", o.Substring(o.LastIndexOf("> call sidemenu.loadGoBack")))

        ' The commissioner's inbox is the commissioner file; an advance brings day 56 and the skip mail.
        o = Run("call sidemenu.loadLogin {""i1"":0}", "go email.html", "call returnItems", "call sidemenu.loadAdvance", "call sidemenu.loadLogin {""i1"":1}", "go email.html", "call returnItems")
        Assert.Equal(56, League.GameDate)
        Dim id = g_ownerDB(1).loadDataListSQL("SELECT ID FROM Emails WHERE Type = 'skipsummer'")(0)("ID")
        Assert.Contains("emailID='" & id & "'", o)
        o = Run("call loadShowEmail {""i1"":" & id & "}", "call loadSkipSummer {""i1"":" & id & ",""iTime"":0}")
        Assert.Contains("id='btnskip1'", o)
        Assert.Contains("js: vbSkipDisplay()", o)
        Assert.Contains("goto: dashboard.html", o)
        Assert.False(SummerSkip)
        Assert.Equal(1L, g_ownerDB(1).loadDataListSQL("SELECT ActionTaken FROM Emails WHERE ID = " & id)(0)("ActionTaken"))
        ' Once acted on, the mail offers no buttons.
        Assert.DoesNotContain("btnskip1", Run("go email.html", "call loadShowEmail {""i1"":" & id & "}"))
    End Sub
End Class
