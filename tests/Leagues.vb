Imports System.IO
Imports EVVITO.ModGlobals

''' <summary>
''' A league for the jobs that need one: made through the creation pages as a user makes it (quick
''' start, coach Ann Lee hired by team 5, build, log in as that coach), landing on the dashboard.
''' </summary>
Public Module Leagues
    Public Const CoachJson As String = "{""selectedteam"":5,""selectedlevel"":1,""i1"":40,""i2"":5,""i3"":50,""i4"":50,""i5"":50,""i6"":50,""i7"":50,""i8"":1,""i9"":1,""i10"":1,""i11"":1,""i12"":1,""i13"":1,""i14"":1,""i15"":1,""i16"":60,""i17"":60,""i18"":60,""i19"":60,""i20"":60,""i21"":60,""i22"":60,""i23"":60,""i24"":60,""i25"":60,""i26"":200,""st1"":""Ann"",""st2"":""Lee"",""st3"":""""}"

    ''' <summary>Makes the quick-start league NAME anew, logs coach 1 in, then runs the commands.</summary>
    Public Function NewLeague(name As String, ParamArray commands() As String) As String
        Dim saves = Path.Combine(My.Application.Info.DirectoryPath, "app", "disk", "saves")
        If Directory.Exists(Path.Combine(saves, name)) Then Directory.Delete(Path.Combine(saves, name), True)
        If File.Exists(Path.Combine(saves, name & ".cbb")) Then File.Delete(Path.Combine(saves, name & ".cbb"))
        Dim steps As New List(Of String) From {
            "call loadQuickStart {""s1"":""" & name & """}", "call loadPageItems", "call loadUpdateCoachItems {""iTotal"":300,""iAcad"":50}",
            "call loadShowJobs {""hconly"":true}", "call loadSavePlayer " & CoachJson, "call loadBuildLeague", "call loadLeague",
            "call loadPageItems", "call loadPassword {""user"":1}", "call loadContinue"}
        steps.AddRange(commands)
        Return PageHost.Open("create.html", steps.ToArray())
    End Function

    ''' <summary>What the awards stage writes for the season's end: each team's head coach in CoachHistory.</summary>
    Public Sub CoachHistory()
        For t = 1 To TeamList.Count
            If TeamList(t).GetCoachID(1) > 0 Then g_gameDB.preparedInsert("INSERT INTO CoachHistory (CoachID, TeamID, Season) VALUES (@c, @t, @s)", New List(Of ElectricUI.Au.DataAccess.insertParameterSQLite) From {
                New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@c", .value = CoachList(TeamList(t).GetCoachID(1)).UniqueCID},
                New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@t", .value = t}, New ElectricUI.Au.DataAccess.insertParameterSQLite With {.name = "@s", .value = League.SeasonID}})
        Next
    End Sub
End Module
