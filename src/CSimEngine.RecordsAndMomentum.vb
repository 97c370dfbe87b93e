' Checks each player's box-score line from the game just simulated against three single-game
' record tables (team, conference and league) and writes any new mark into them. It also shifts
' the momentum value after plays and supplies random draws for jump balls and clock runoff.
' CheckForRecords reads mStats, mPlayers and mTeam and hands each qualifying value to
' UpdateTeamRecord. UpdateTeamRecord stages the value in slot 0 of the matching record list and
' asks that list to cascade it into rank order. ChangeMomentum and the read-only properties all
' work on the mWorking game state, where home plays push momentum up and away plays push it down.
Imports System.Math

Partial Public Class CSimEngine


   ' Game State

   Private Sub CheckForRecords()

      Dim t As Integer
      Dim p As Integer
      Dim dValue As Double

      ' Both sides of mTeam are scanned, and players are numbered from 1 to NumPlayers, so mStats
      ' and mPlayers are indexed from 1 within each side.
      For t = 0 To 1
         For p = 1 To mTeam(t).NumPlayers

            'FGM - NOTE:  this used to sort by player ref - if there were problems with records switching betwen players should not return different 'FGM! 

            'Team games
            dValue = mStats(t, p).FGM

            ' Entry 30 of each record list is the bar to clear, and the value must be strictly
            ' greater, so tying the lowest listed mark adds nothing. Each stat is tested against
            ' the team list first, then the list for the team's conference, then the single league
            ' list.
            If dValue > TeamGameRecordList(mTeam(t).TeamID)(30).GetRecordValue("FGM") Then
               Call UpdateTeamRecord("FGM", mPlayers(t, p).PlayerID, mTeam(t).TeamID, dValue, "game", "team")
            End If

            'Conference Game 
            If dValue > ConfGameRecordList(TeamList(mTeam(t).TeamID).ConferenceID)(30).GetRecordValue("FGM") Then
               ' The conference list is found through the team's ConferenceID, and that ID is
               ' passed on as the list key instead of the team ID.
               Call UpdateTeamRecord("FGM", mPlayers(t, p).PlayerID, TeamList(mTeam(t).TeamID).ConferenceID, dValue, "game", "conf")
            End If

            'League One Game
            If dValue > LeagueGameRecord(30).GetRecordValue("FGM") Then
               ' League scope passes 0 as the key, and UpdateTeamRecord replaces it with the
               ' player's own team ID.
               Call UpdateTeamRecord("FGM", mPlayers(t, p).PlayerID, 0, dValue, "game", "league")
            End If

            'FGA
            'Team games
            dValue = mStats(t, p).FGA

            If dValue > TeamGameRecordList(mTeam(t).TeamID)(30).GetRecordValue("FGA") Then
               Call UpdateTeamRecord("FGA", mPlayers(t, p).PlayerID, mTeam(t).TeamID, dValue, "game", "team")
            End If

            'Conference Game 
            If dValue > ConfGameRecordList(TeamList(mTeam(t).TeamID).ConferenceID)(30).GetRecordValue("FGA") Then
               Call UpdateTeamRecord("FGA", mPlayers(t, p).PlayerID, TeamList(mTeam(t).TeamID).ConferenceID, dValue, "game", "conf")
            End If

            'League One Game
            If dValue > LeagueGameRecord(30).GetRecordValue("FGA") Then
               Call UpdateTeamRecord("FGA", mPlayers(t, p).PlayerID, 0, dValue, "game", "league")
            End If

            'FTM
            'Team games
            dValue = mStats(t, p).FTM

            If dValue > TeamGameRecordList(mTeam(t).TeamID)(30).GetRecordValue("FTM") Then
               Call UpdateTeamRecord("FTM", mPlayers(t, p).PlayerID, mTeam(t).TeamID, dValue, "game", "team")
            End If

            'Conference Game 
            If dValue > ConfGameRecordList(TeamList(mTeam(t).TeamID).ConferenceID)(30).GetRecordValue("FTM") Then
               Call UpdateTeamRecord("FTM", mPlayers(t, p).PlayerID, TeamList(mTeam(t).TeamID).ConferenceID, dValue, "game", "conf")
            End If

            'League One Game
            If dValue > LeagueGameRecord(30).GetRecordValue("FTM") Then
               Call UpdateTeamRecord("FTM", mPlayers(t, p).PlayerID, 0, dValue, "game", "league")
            End If

            'FTA
            'Team games
            dValue = mStats(t, p).FTA

            If dValue > TeamGameRecordList(mTeam(t).TeamID)(30).GetRecordValue("FTA") Then
               Call UpdateTeamRecord("FTA", mPlayers(t, p).PlayerID, mTeam(t).TeamID, dValue, "game", "team")
            End If

            'Conference Game 
            If dValue > ConfGameRecordList(TeamList(mTeam(t).TeamID).ConferenceID)(30).GetRecordValue("FTA") Then
               Call UpdateTeamRecord("FTA", mPlayers(t, p).PlayerID, TeamList(mTeam(t).TeamID).ConferenceID, dValue, "game", "conf")
            End If

            'League One Game
            If dValue > LeagueGameRecord(30).GetRecordValue("FTA") Then
               Call UpdateTeamRecord("FTA", mPlayers(t, p).PlayerID, 0, dValue, "game", "league")
            End If

            'FGM3
            'Team games
            dValue = mStats(t, p).FGM3

            ' FGM3 is stored under the key "3PM", so here and for 3PA the stat field name and the
            ' record key differ.
            If dValue > TeamGameRecordList(mTeam(t).TeamID)(30).GetRecordValue("3PM") Then
               Call UpdateTeamRecord("3PM", mPlayers(t, p).PlayerID, mTeam(t).TeamID, dValue, "game", "team")
            End If

            'Conference Game 
            If dValue > ConfGameRecordList(TeamList(mTeam(t).TeamID).ConferenceID)(30).GetRecordValue("3PM") Then
               Call UpdateTeamRecord("3PM", mPlayers(t, p).PlayerID, TeamList(mTeam(t).TeamID).ConferenceID, dValue, "game", "conf")
            End If

            'League One Game
            If dValue > LeagueGameRecord(30).GetRecordValue("3PM") Then
               Call UpdateTeamRecord("3PM", mPlayers(t, p).PlayerID, 0, dValue, "game", "league")
            End If

            'FGA3
            'Team games
            dValue = mStats(t, p).FGA3

            If dValue > TeamGameRecordList(mTeam(t).TeamID)(30).GetRecordValue("3PA") Then
               Call UpdateTeamRecord("3PA", mPlayers(t, p).PlayerID, mTeam(t).TeamID, dValue, "game", "team")
            End If

            'Conference Game 
            If dValue > ConfGameRecordList(TeamList(mTeam(t).TeamID).ConferenceID)(30).GetRecordValue("3PA") Then
               Call UpdateTeamRecord("3PA", mPlayers(t, p).PlayerID, TeamList(mTeam(t).TeamID).ConferenceID, dValue, "game", "conf")
            End If

            'League One Game
            If dValue > LeagueGameRecord(30).GetRecordValue("3PA") Then
               Call UpdateTeamRecord("3PA", mPlayers(t, p).PlayerID, 0, dValue, "game", "league")
            End If

            'Main Game Percentages
            'FG%
            'Team games
            If mStats(t, p).FGA > 8 Then
               ' Field-goal percentage needs more than 8 attempts. With 9 attempts and 5 makes the
               ' value is 5/9, about 0.556, while 8 attempts gives 0, which cannot beat a stored
               ' mark of zero or more. The same test keeps the division off a zero denominator.
               dValue = mStats(t, p).FGM / mStats(t, p).FGA
            Else
               dValue = 0
            End If

            If dValue > TeamGameRecordList(mTeam(t).TeamID)(30).GetRecordValue("FG%") Then
               Call UpdateTeamRecord("FG%", mPlayers(t, p).PlayerID, mTeam(t).TeamID, dValue, "game", "team")
            End If

            'Conference Game 
            If dValue > ConfGameRecordList(TeamList(mTeam(t).TeamID).ConferenceID)(30).GetRecordValue("FG%") Then
               Call UpdateTeamRecord("FG%", mPlayers(t, p).PlayerID, TeamList(mTeam(t).TeamID).ConferenceID, dValue, "game", "conf")
            End If

            'League One Game
            If dValue > LeagueGameRecord(30).GetRecordValue("FG%") Then
               Call UpdateTeamRecord("FG%", mPlayers(t, p).PlayerID, 0, dValue, "game", "league")
            End If

            'FT%
            'Team games
            If mStats(t, p).FTA > 4 Then
               ' Free-throw and three-point percentages use a lower floor of more than 4 attempts,
               ' so 4 makes on 5 attempts gives 0.8.
               dValue = mStats(t, p).FTM / mStats(t, p).FTA
            Else
               dValue = 0
            End If

            If dValue > TeamGameRecordList(mTeam(t).TeamID)(30).GetRecordValue("FT%") Then
               Call UpdateTeamRecord("FT%", mPlayers(t, p).PlayerID, mTeam(t).TeamID, dValue, "game", "team")
            End If

            'Conference Game 
            If dValue > ConfGameRecordList(TeamList(mTeam(t).TeamID).ConferenceID)(30).GetRecordValue("FT%") Then
               Call UpdateTeamRecord("FT%", mPlayers(t, p).PlayerID, TeamList(mTeam(t).TeamID).ConferenceID, dValue, "game", "conf")
            End If

            'League One Game
            If dValue > LeagueGameRecord(30).GetRecordValue("FT%") Then
               Call UpdateTeamRecord("FT%", mPlayers(t, p).PlayerID, 0, dValue, "game", "league")
            End If


            '3P%
            'Team games
            If mStats(t, p).FGA3 > 4 Then
               dValue = mStats(t, p).FGM3 / mStats(t, p).FGA3
            Else
               dValue = 0
            End If

            If dValue > TeamGameRecordList(mTeam(t).TeamID)(30).GetRecordValue("3P%") Then
               Call UpdateTeamRecord("3P%", mPlayers(t, p).PlayerID, mTeam(t).TeamID, dValue, "game", "team")
            End If

            'Conference Game 
            If dValue > ConfGameRecordList(TeamList(mTeam(t).TeamID).ConferenceID)(30).GetRecordValue("3P%") Then
               Call UpdateTeamRecord("3P%", mPlayers(t, p).PlayerID, TeamList(mTeam(t).TeamID).ConferenceID, dValue, "game", "conf")
            End If

            'League One Game
            If dValue > LeagueGameRecord(30).GetRecordValue("3P%") Then
               Call UpdateTeamRecord("3P%", mPlayers(t, p).PlayerID, 0, dValue, "game", "league")
            End If

            'Main Counting records
            'Points
            'Team games
            dValue = mStats(t, p).Points

            ' Points, assists, steals and blocks compare the player's raw total for the game.
            If dValue > TeamGameRecordList(mTeam(t).TeamID)(30).GetRecordValue("Points") Then
               Call UpdateTeamRecord("Points", mPlayers(t, p).PlayerID, mTeam(t).TeamID, dValue, "game", "team")
            End If

            'Conference Game 
            If dValue > ConfGameRecordList(TeamList(mTeam(t).TeamID).ConferenceID)(30).GetRecordValue("Points") Then
               Call UpdateTeamRecord("Points", mPlayers(t, p).PlayerID, TeamList(mTeam(t).TeamID).ConferenceID, dValue, "game", "conf")
            End If

            'League One Game
            If dValue > LeagueGameRecord(30).GetRecordValue("Points") Then
               Call UpdateTeamRecord("Points", mPlayers(t, p).PlayerID, 0, dValue, "game", "league")
            End If

            'Assists
            'Team games
            dValue = mStats(t, p).Assists

            If dValue > TeamGameRecordList(mTeam(t).TeamID)(30).GetRecordValue("Assists") Then
               Call UpdateTeamRecord("Assists", mPlayers(t, p).PlayerID, mTeam(t).TeamID, dValue, "game", "team")
            End If

            'Conference Game 
            If dValue > ConfGameRecordList(TeamList(mTeam(t).TeamID).ConferenceID)(30).GetRecordValue("Assists") Then
               Call UpdateTeamRecord("Assists", mPlayers(t, p).PlayerID, TeamList(mTeam(t).TeamID).ConferenceID, dValue, "game", "conf")
            End If

            'League One Game
            If dValue > LeagueGameRecord(30).GetRecordValue("Assists") Then
               Call UpdateTeamRecord("Assists", mPlayers(t, p).PlayerID, 0, dValue, "game", "league")
            End If

            'Rebounds
            'Team games
            dValue = mStats(t, p).DRebs + mStats(t, p).ORebs

            ' Rebounds are the sum of defensive and offensive boards, so 7 plus 4 is tested as 11.
            If dValue > TeamGameRecordList(mTeam(t).TeamID)(30).GetRecordValue("Rebounds") Then
               Call UpdateTeamRecord("Rebounds", mPlayers(t, p).PlayerID, mTeam(t).TeamID, dValue, "game", "team")
            End If

            'Conference Game 
            If dValue > ConfGameRecordList(TeamList(mTeam(t).TeamID).ConferenceID)(30).GetRecordValue("Rebounds") Then
               Call UpdateTeamRecord("Rebounds", mPlayers(t, p).PlayerID, TeamList(mTeam(t).TeamID).ConferenceID, dValue, "game", "conf")
            End If

            'League One Game
            If dValue > LeagueGameRecord(30).GetRecordValue("Rebounds") Then
               Call UpdateTeamRecord("Rebounds", mPlayers(t, p).PlayerID, 0, dValue, "game", "league")
            End If

            'Steals
            'Team games
            dValue = mStats(t, p).Steals

            If dValue > TeamGameRecordList(mTeam(t).TeamID)(30).GetRecordValue("Steals") Then
               Call UpdateTeamRecord("Steals", mPlayers(t, p).PlayerID, mTeam(t).TeamID, dValue, "game", "team")
            End If

            'Conference Game 
            If dValue > ConfGameRecordList(TeamList(mTeam(t).TeamID).ConferenceID)(30).GetRecordValue("Steals") Then
               Call UpdateTeamRecord("Steals", mPlayers(t, p).PlayerID, TeamList(mTeam(t).TeamID).ConferenceID, dValue, "game", "conf")
            End If

            'League One Game
            If dValue > LeagueGameRecord(30).GetRecordValue("Steals") Then
               Call UpdateTeamRecord("Steals", mPlayers(t, p).PlayerID, 0, dValue, "game", "league")
            End If

            'Blocks
            'Team games
            dValue = mStats(t, p).Blocks

            If dValue > TeamGameRecordList(mTeam(t).TeamID)(30).GetRecordValue("Blocks") Then
               Call UpdateTeamRecord("Blocks", mPlayers(t, p).PlayerID, mTeam(t).TeamID, dValue, "game", "team")
            End If

            'Conference Game 
            If dValue > ConfGameRecordList(TeamList(mTeam(t).TeamID).ConferenceID)(30).GetRecordValue("Blocks") Then
               Call UpdateTeamRecord("Blocks", mPlayers(t, p).PlayerID, TeamList(mTeam(t).TeamID).ConferenceID, dValue, "game", "conf")
            End If

            'League One Game
            If dValue > LeagueGameRecord(30).GetRecordValue("Blocks") Then
               Call UpdateTeamRecord("Blocks", mPlayers(t, p).PlayerID, 0, dValue, "game", "league")
            End If

         Next p
      Next t

   End Sub

   ''' <summary>
   ''' Inserts one new single-game mark into the list chosen by sMain ("team", "conf" or "league"),
   ''' where iTeam is the team ID or conference ID that keys that list. Only sType "game" is
   ''' handled, and any other sType or sMain leaves every list untouched. The mark is written into
   ''' slot 0 with the player's name, home and opponent IDs, team, value and season. CascadeRecords
   ''' then moves it to rank iRank.
   ''' </summary>
   Private Sub UpdateTeamRecord(ByVal sRecord As String, ByVal lPid As Integer, ByVal iTeam As Integer, ByVal dValue As Double, ByVal sType As String, ByVal sMain As String)

      Dim i As Integer
      Dim iRank As Integer
      Dim iOpp As Integer
      Dim iHome As Integer
      Dim dFind As Double

      'Note had the record setter inside - could make a simple record object if only test for all sim engines (add audit trail)
      '- could make a record engine, setter, 2 test getters to use all over program .....

      dFind = dValue

      If sMain = "team" Then

         If sType = "game" Then

            iRank = 0

            ' The scan finds the first of slots 1 to 30 holding a smaller value. With slots
            ' ordered best to worst, values 40, 38 and 35 and a new 36 give iRank 3.
            ' CheckForRecords only calls here when the value beats slot 30, so the scan ends with
            ' a rank from 1 to 30.
            For i = 1 To 30
               If TeamGameRecordList(iTeam)(i).GetRecordValue(sRecord) < dFind Then
                  iRank = i
                  Exit For
               End If
            Next i

            ' iHome is mTeam(0).TeamID in both branches, while iOpp is whichever side is not
            ' iTeam.
            If mTeam(0).TeamID = iTeam Then
               iOpp = mTeam(1).TeamID
               iHome = mTeam(0).TeamID
            Else
               iOpp = mTeam(0).TeamID
               iHome = mTeam(0).TeamID
            End If

            With PlayerList.Item(CStr(lPid))
               TeamGameRecordList(iTeam)(0).SetRecordFirstName(sRecord, .GetFirstName)
               TeamGameRecordList(iTeam)(0).SetRecordLastName(sRecord, .GetLastName)
               TeamGameRecordList(iTeam)(0).SetRecordHome(sRecord, iHome)
               TeamGameRecordList(iTeam)(0).SetRecordOpp(sRecord, iOpp)
               TeamGameRecordList(iTeam)(0).SetRecordTeam(sRecord, iTeam)
               TeamGameRecordList(iTeam)(0).SetRecordValue(sRecord, dValue)
            End With

            TeamGameRecordList(iTeam)(0).SetRecordYear(sRecord, League.SeasonID)

            ' Slot 0 is filled even when no rank is found, and it only reaches the ranked slots
            ' through CascadeRecords.
            If iRank > 0 Then

               TeamGameRecordList(iTeam).CascadeRecords(sRecord, iRank)

            End If
         End If
      ElseIf sMain = "conf" Then

         If sType = "game" Then

            iRank = 0

            For i = 1 To 30
               If ConfGameRecordList(iTeam)(i).GetRecordValue(sRecord) < dFind Then
                  iRank = i
                  Exit For
               End If
            Next i

            ' For conference lists iTeam holds a conference ID, so the player's own TeamID from
            ' PlayerList decides which side is the opponent and which team is stored.
            If mTeam(0).TeamID = PlayerList.Item(lPid).TeamID Then
               iOpp = mTeam(1).TeamID
               iHome = mTeam(0).TeamID
            Else
               iOpp = mTeam(0).TeamID
               iHome = mTeam(0).TeamID
            End If

            With PlayerList.Item(CStr(lPid))
               ConfGameRecordList(iTeam)(0).SetRecordFirstName(sRecord, .GetFirstName)
               ConfGameRecordList(iTeam)(0).SetRecordLastName(sRecord, .GetLastName)
               ConfGameRecordList(iTeam)(0).SetRecordHome(sRecord, iHome)
               ConfGameRecordList(iTeam)(0).SetRecordOpp(sRecord, iOpp)
               ConfGameRecordList(iTeam)(0).SetRecordTeam(sRecord, PlayerList.Item(lPid).TeamID)
               ConfGameRecordList(iTeam)(0).SetRecordValue(sRecord, dValue)
            End With

            ConfGameRecordList(iTeam)(0).SetRecordYear(sRecord, League.SeasonID)

            If iRank > 0 Then

               ConfGameRecordList(iTeam).CascadeRecords(sRecord, iRank)

            End If
         End If
      ElseIf sMain = "league" Then

         If sType = "game" Then

            iRank = 0

            For i = 1 To 30
               If LeagueGameRecord(i).GetRecordValue(sRecord) < dFind Then
                  iRank = i
                  Exit For
               End If
            Next i

            ' The league branch ignores the incoming iTeam, which CheckForRecords always passes as
            ' 0. It uses the player's team both to choose the opponent and as the stored team.
            iTeam = PlayerList.Item(lPid).TeamID

            If mTeam(0).TeamID = iTeam Then
               iOpp = mTeam(1).TeamID
               iHome = mTeam(0).TeamID
            Else
               iOpp = mTeam(0).TeamID
               iHome = mTeam(0).TeamID
            End If

            With PlayerList.Item(CStr(lPid))
               LeagueGameRecord(0).SetRecordFirstName(sRecord, .GetFirstName)
               LeagueGameRecord(0).SetRecordLastName(sRecord, .GetLastName)
               LeagueGameRecord(0).SetRecordHome(sRecord, iHome)
               LeagueGameRecord(0).SetRecordOpp(sRecord, iOpp)
               LeagueGameRecord(0).SetRecordTeam(sRecord, iTeam)
               LeagueGameRecord(0).SetRecordValue(sRecord, dValue)
            End With
            LeagueGameRecord(0).SetRecordYear(sRecord, League.SeasonID)
            ' Cascade only when a slot with a smaller value was found; with iRank 0 the staged
            ' entry stays in slot 0.
            If iRank > 0 Then LeagueGameRecord.CascadeRecords(sRecord, iRank)
         End If
      End If

   End Sub

   ''' <summary>
   ''' Moves mWorking.Momentum after a play by side iTeam, where 0 is home and adds iThreat and 1 is
   ''' away and subtracts it. iMax is the base swing, scaled by the home side's Facilities in tiers
   ''' at 10, 7, 4 and 1. A side pulling momentum back from the other gets a larger swing that is
   ''' capped at zero. A side extending its own momentum gets iMax or less, or a chance of a single
   ''' point.
   ''' </summary>
   Private Sub ChangeMomentum(ByVal iTeam As Integer, ByVal iMax As Integer)

      Dim iThreat As Integer

      'HANDLE NEGATIVES SEPARATELY!!!!!
      'Home

      If (iTeam = 0 And mWorking.Momentum >= 0) Then

         ' Home side at or above zero: better facilities keep more of iMax, so iMax 3 gives 3 at
         ' 10 and up, 2 from 4 to 9, and 1 from 1 to 3. At iMax 1, tier 7 and up still gives 1,
         ' while tiers 4 to 6 and 1 to 3 use RandomRange(1, 10) draws with cut-offs of 6 and 4.
         ' Below 1, any iMax uses a cut-off of 2.
         If mTeam(0).Facilities >= 10 Then
            iThreat = iMax
         ElseIf mTeam(0).Facilities >= 7 Then
            If iMax > 1 Then
               iThreat = iMax - 1
            Else
               iThreat = 1
            End If
         ElseIf mTeam(0).Facilities >= 4 Then
            If iMax > 1 Then
               iThreat = iMax - 1
            Else
               If RandomRange(1, 10) <= 6 Then
                  iThreat = 1
               Else
                  iThreat = 0
               End If
            End If
         ElseIf mTeam(0).Facilities >= 1 Then
            If iMax > 2 Then
               iThreat = iMax - 2
            Else
               If RandomRange(1, 10) <= 4 Then
                  iThreat = 1
               Else
                  iThreat = 0
               End If
            End If
         Else
            If RandomRange(1, 10) <= 2 Then
               iThreat = 1
            Else
               iThreat = 0
            End If
         End If

      ElseIf (iTeam = 0 And mWorking.Momentum < 0) Then

         ' Home side recovering from negative momentum gets a larger swing. For iMax 2 this is 4,
         ' 4, 3, 2 and 2, from the top facilities tier down.
         If mTeam(0).Facilities >= 10 Then
            iThreat = (iMax * 2)
         ElseIf mTeam(0).Facilities >= 7 Then
            iThreat = Int(iMax * 1.5) + 1
         ElseIf mTeam(0).Facilities >= 4 Then
            iThreat = iMax + 1
         ElseIf mTeam(0).Facilities >= 1 Then
            iThreat = iMax
         Else
            iThreat = Int(iMax * 0.5) + 1
         End If
         ' The swing is capped so momentum stops at zero rather than crossing over. Momentum -3
         ' with a swing of 4 would reach 1, so iThreat becomes 3 and momentum ends at 0.
         If (mWorking.Momentum + iThreat > 0) Then
            iThreat = Int(mWorking.Momentum * -1)
         End If
         'away
      ElseIf (iTeam = 1 And mWorking.Momentum <= 0) Then
         ' Away side extending momentum that is zero or below moves it by only 1. At iMax 1 or
         ' less the move is a draw whose cut-off grows as home Facilities shrink (2, 4, 6, 8), and
         ' Facilities below 1 always give 1.
         If iMax > 1 Then
            iThreat = 1
         Else
            If mTeam(0).Facilities >= 10 Then
               If RandomRange(1, 10) <= 2 Then
                  iThreat = 1
               Else
                  iThreat = 0
               End If
            ElseIf mTeam(0).Facilities >= 7 Then
               If RandomRange(1, 10) <= 4 Then
                  iThreat = 1
               Else
                  iThreat = 0
               End If
            ElseIf mTeam(0).Facilities >= 4 Then
               If RandomRange(1, 10) <= 6 Then
                  iThreat = 1
               Else
                  iThreat = 0
               End If
            ElseIf mTeam(0).Facilities >= 1 Then
               If RandomRange(1, 10) <= 8 Then
                  iThreat = 1
               Else
                  iThreat = 0
               End If
            Else
               iThreat = 1
            End If
         End If
         'away
      ElseIf (iTeam = 1 And mWorking.Momentum > 0) Then
         ' Away side pulling down positive momentum gets more as home Facilities drop. For iMax 2
         ' this is 2, 3, 4, 4 and 4, from the top tier down.
         If mTeam(0).Facilities >= 10 Then
            iThreat = iMax
         ElseIf mTeam(0).Facilities >= 7 Then
            iThreat = iMax + 1
         ElseIf mTeam(0).Facilities >= 4 Then
            iThreat = Int(iMax * 1.5) + 1
         ElseIf mTeam(0).Facilities >= 1 Then
            iThreat = Int(iMax * 1.75) + 1
         Else
            iThreat = (iMax * 2)
         End If
         ' Momentum 2 facing a swing of 5 would go below zero, so iThreat becomes 2 and momentum
         ' lands on 0.
         If (mWorking.Momentum - iThreat < 0) Then
            'dont allow the pass 0 
            iThreat = mWorking.Momentum
         End If
      End If

      ' The change is applied only while the acting side leads by fewer than 25 points, so a large
      ' lead stops the leader's plays from moving momentum. An iTeam other than 0 or 1 leaves
      ' iThreat at 0.
      If iTeam = 0 Then
         If (mWorking.ScoreHome - mWorking.ScoreAway) < 25 Then
            mWorking.Momentum = mWorking.Momentum + iThreat
         End If
      Else
         If (mWorking.ScoreAway - mWorking.ScoreHome) < 25 Then
            mWorking.Momentum = mWorking.Momentum - iThreat
         End If
      End If

   End Sub

   ''' <summary>
   ''' These read-only properties pass values of the shared mWorking state straight through to
   ''' callers.
   ''' </summary>
   Public ReadOnly Property IsEndOfGame() As Boolean
      Get
         Return mWorking.IsEndOfGame
      End Get
   End Property

   Public ReadOnly Property IsStartOfGame() As Boolean
      Get
         Return mWorking.IsStartOfGame
      End Get
   End Property

   Public ReadOnly Property IsDeadball() As Boolean
      Get
         Return mWorking.IsDeadball
      End Get
   End Property

   Public ReadOnly Property Minutes() As Integer
      Get
         'Time Off The Clock
         Return mWorking.Minutes
      End Get
   End Property

   Public ReadOnly Property Half() As Integer
      Get
         Return mWorking.Half
      End Get
   End Property

   ''' <summary>
   ''' Decides which side, 0 or 1, wins the tip by comparing the Height in slot 5 of each side's
   ''' mInGame lineup. A gap over 6 gives the taller side the ball outright. A gap over 3 and up to
   ''' 6 uses RandomRange(0, 2), where only a draw of 2 goes to the shorter side. For example,
   ''' heights 82 and 78 differ by 4, so side 0 wins unless the draw is 2. Gaps of 3 or less return
   ''' RandomRange(low, high) unchanged.
   ''' </summary>
   Public Function GetJumpBall(ByVal low As Integer, ByVal high As Integer) As Integer

      If mInGame(0, 5).Height - mInGame(1, 5).Height > 6 Then
         GetJumpBall = 0
      ElseIf mInGame(1, 5).Height - mInGame(0, 5).Height > 6 Then
         GetJumpBall = 1
      ElseIf mInGame(0, 5).Height - mInGame(1, 5).Height > 3 And mInGame(0, 5).Height - mInGame(1, 5).Height <= 6 Then
         GetJumpBall = RandomRange(0, 2)
         If GetJumpBall = 2 Then GetJumpBall = 1 Else GetJumpBall = 0
      ElseIf mInGame(1, 5).Height - mInGame(0, 5).Height > 3 And mInGame(1, 5).Height - mInGame(0, 5).Height <= 6 Then
         GetJumpBall = RandomRange(0, 2)
         If GetJumpBall = 2 Then GetJumpBall = 0 Else GetJumpBall = 1
      Else
         GetJumpBall = RandomRange(low, high)
      End If

   End Function

   ''' <summary>
   ''' Returns a RandomRange draw between low and high as an Object; the ByRef arguments are not
   ''' changed here.
   ''' </summary>
   Public Function GetTimeOffClock(ByRef low As Integer, ByRef high As Integer) As Object

      ' get time off clock

      GetTimeOffClock = RandomRange(low, high)

   End Function

End Class
