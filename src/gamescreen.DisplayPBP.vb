' Turns one simulated basketball event, named by a situation string, into commentary for the game
' screen. The routine reads shared game state: mWorking for clock, score, possession, ball
' position and the players involved, mInGame and mInGameStats for the players on court, and mTeam
' for school name, colour and logo. It rolls a random number to pick one of several phrasings,
' appends that line to the running log sGamePBP, and builds one coloured label in str1. Scoring,
' turnover, foul, block, rebound and heave events also add a row to the game log through
' DisplayGC, and some branches play sounds, swap the referee signal image or call ChangeMomentum.
' The caller must set the possession, ball holder, passer and defender indexes before each call,
' because every text reads them as they stand. Every call ends by pushing the whole log and the
' label to the page.
Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

#Region "Exhibition Game Play"
    ''' <summary>
    ''' Called once per event. Situation selects the branch and is only read, never assigned. Every
    ''' branch reads the current values of mWorking, intDefender, intDefender2 and intBack, so the
    ''' simulation must update possession, ball holder, passer, fouls and score before the call, not
    ''' after. No branch returns early, so control always reaches the two page updates at the end. A
    ''' Situation that matches no branch adds nothing to the log.
    ''' </summary>
    Private Sub DisplayPBP(ByRef Situation As String)
        ' v is the phrasing roll. Its range depends on how many phrasings a situation has, and
        ' several branches reroll or remap v before using it. The value that picks the text is
        ' therefore not always the first roll.
        Dim v As Integer
        ' This Select only chooses the range of the roll. The branch itself is chosen by the
        ' If/ElseIf chain below, which tests Situation again. A situation given more than five
        ' phrasings must also be added to one of the first two Case lines. Otherwise its higher
        ' texts would need values outside the 1 to 5 passed to RandomRange in the Case Else.
        Select Case Situation
            Case "Made2", "Made3", "Missed", "PassNormal"
                ' Made2, Made3, Missed and PassNormal each have close to twenty phrasings, so they
                ' roll over the widest range. Made2 replaces this roll entirely when the ball is
                ' at position 16, and Made3 rolls again above 19.
                v = RandomRange(1, 20)
            Case "DriveNormal"
                ' DriveNormal rolls over ten. Its branch rerolls a 10 so that its flashier texts
                ' are rarer than the plain ones.
                v = RandomRange(1, 10)
            Case Else
                ' Every other situation has five phrasings. Each of their chains ends with a v > 4
                ' test, so the last text also covers any value above 4.
                v = RandomRange(1, 5)
        End Select
        ' str1 holds the HTML for the single label shown beside the log, and each branch assigns
        ' it. When a fast-break foul is added, the foul label overwrites the basket label, so only
        ' the last assignment in a branch reaches #labpbp.
        Dim str1 As String
        ' Jump ball. The team in mWorking.Possession is always written as the winner, so the
        ' caller must already have given possession to the team that won the tip. This branch
        ' produces no game-log row, sound or momentum change.
        If Situation = "JumpBall" Then
            ' Slot 5 of the possessing team is the jumper in the texts that name one, and for v =
            ' 1 the tip goes to slot 1 of the same team.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, 5).LastName & " tips the ball back to " & mInGame(mWorking.Possession, 1).LastName & " for " & mTeam(mWorking.Possession).SchoolName
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, 5).PlayerName & " wins the jump for " & mTeam(mWorking.Possession).SchoolName
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Possession).SchoolName & " wins the jump ball"
            ' v = 4 also names slot 5 of the team in mWorking.Defenders, so Defenders must be set
            ' even though only the winner matters to the outcome.
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, 5).PlayerName & " outjumps " & mInGame(mWorking.Defenders, 5).PlayerName & " to win the tip off"
            ' The v > 4 catch-all is the only jump text that names no player.
            If v > 4 Then sGamePBP = sGamePBP & "<br>The ball goes up...and " & mTeam(mWorking.Possession).SchoolName & " gets control of the ball"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mTeam(mWorking.Possession).SchoolName & " wins the jump </div>"
        ElseIf Situation = "Inbound" Then
            ' Inbound and BallUp are the only situations that play the chant sound. Neither calls
            ' DisplayGC, so they leave no row in the game log.
            Call PlayGameSound("chant")
            ' PlayerWithBall must already be the receiver of the inbound pass. Every phrasing and
            ' the label name that slot of the possessing team, and no passer is mentioned.
            If v = 1 Then sGamePBP = sGamePBP & "<br>The ball is inbounded to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " gets the inbounds pass"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Possession).SchoolName & " inbounds the ball"
            If v = 4 Then sGamePBP = sGamePBP & "<br>The ball is passed in to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " takes the inbounds pass"
            ' The label spells the receiver's name as FirstName and LastName. The log texts use
            ' PlayerName or LastName, so the two can read differently for the same player.
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> Ball inbounded to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " </div>"
        ElseIf Situation = "BallUp" Then
            Call PlayGameSound("chant")
            ' Bringing the ball over half court is described from PlayerWithBall alone. The clock
            ' and the ten-second count are not read here.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " brings the ball over half court"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " dribbles the ball over half court"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " brings it across the timeline"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " dribbles it up to the top of the key"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " advances the ball past midcourt"
            ' The label reads "brings it up", the same wording that BallUpH uses for its hurried
            ' variant.
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " brings it up </div>"
        ElseIf Situation = "Outlet" Then
            ' In Outlet and PressPass the passer is PotentialAssistBy and the receiver is
            ' PlayerWithBall. The caller must have moved the ball to the receiver and recorded the
            ' passer before the call. The two situations differ only in wording, and neither
            ' writes a game-log row.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " sends the outlet pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " outlets the ball to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " passes it over to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ' v = 4 names the receiver first and the passer second. The other texts put the passer
            ' first.
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives the outlet pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " sends the outlet pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ' The label gives the passer's last name and the receiver's full name.
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " outlets to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " </div>"
        ElseIf Situation = "PressPass" Then
            ' PressPass repeats the Outlet layout with neutral pass wording. The same two indexes
            ' must be set, and nothing here records the pass as a possible assist beyond what
            ' PotentialAssistBy already holds.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " sends the pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " passes the ball to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " passes it over to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " sends the pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ' The label matches Outlet's form: passer's last name, then the receiver's full name.
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " passes to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " </div>"
        ElseIf Situation = "DribbleStolen" Then
            ' A dribble steal gives the defending team a momentum change of 2, the same weight as
            ' a pass steal or a block. Violations and dead-ball turnovers pass 1. The sound is
            ' cheer when the defending index is 0 and ohh otherwise, so the crowd reaction follows
            ' which team index gains the ball.
            Call ChangeMomentum(mWorking.Defenders, 2)
            If mWorking.Defenders = 0 Then
                PlayGameSound("cheer")
            Else
                PlayGameSound("ohh")
            End If
            ' intDefender names the stealer and must point at a defender of mWorking.Defenders
            ' before the call. The player losing the ball is PlayerWithBall of the possessing
            ' team, and the game-log row below charges him with the turnover.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " rips the ball from " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & "!"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " steals the dribble!"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " makes a great defensive play and takes the ball from " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "!"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has the ball stripped by " & mInGame(mWorking.Defenders, intDefender).PlayerName & "!"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " steals the ball from " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "!"
            ' Steal and block labels use the defending team's colour and logo, because the
            ' defender is the subject of the label.
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " steals the dribble </div>"
            ' DisplayGC rows take four parts: clock, logo image, description and score. The clock
            ' is the minutes unpadded, then the seconds padded to two digits by Format with "00".
            ' So 4 minutes 7 seconds becomes "4:07" and 12 minutes 30 seconds "12:30". The score
            ' is always written as ScoreAway, then ScoreHome.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">", mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " steals ball (" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " turnover)", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
        ElseIf Situation = "PassStolen" Then
            ' A pass steal has the same momentum weight and sounds as a dribble steal. The
            ' difference is who gets blamed: the turnover goes to the passer, PotentialAssistBy,
            ' not to PlayerWithBall.
            Call ChangeMomentum(mWorking.Defenders, 2)
            If mWorking.Defenders = 0 Then
                PlayGameSound("cheer")
            Else
                PlayGameSound("ohh")
            End If
            ' Texts 1, 3 and 4 name both the thief and the passer; texts 2 and 5 name only the
            ' thief.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " steals the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & "!"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " intercepts the pass!"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " steps in and picks off the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "!"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass was stolen by " & mInGame(mWorking.Defenders, intDefender).LastName & "!"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " picks off the bad pass!"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " steals the pass </div>"
            ' The row credits intDefender with the steal and writes the passer's PlayerName in the
            ' turnover brackets.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">", mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " steals pass (" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " turnover)", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
        ElseIf Situation = "TenSeconds" Then
            ' Dead-ball events put a referee signal picture into #imgref and play a whistle before
            ' any crowd sound; this one uses the ten-second picture. The picture replaces whatever
            ' #imgref held, so only the latest signal is visible.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/10sec.png'>", False)
            PlayGameSound("whistle")
            ' A ten-second violation gives the defence momentum 1 and then plays the crowd sound
            ' chosen by the defending index.
            Call ChangeMomentum(mWorking.Defenders, 1)
            If mWorking.Defenders = 0 Then
                PlayGameSound("cheer")
            Else
                PlayGameSound("ohh")
            End If
            If v = 1 Then sGamePBP = sGamePBP & "<br>The referee calls a ten second violation!"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Defenders).SchoolName & " forces a ten second violation!"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Possession).SchoolName & " is whistled for a ten second violation!"
            ' v = 4 phrases the call as a backcourt violation, while the label and the log row
            ' still say ten seconds.
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Possession).SchoolName & " is whistled for a backcourt violation!"
            If v > 4 Then sGamePBP = sGamePBP & "<br>The referee calls a ten second violation!"
            ' This label is a plain black label without team colour or logo, unlike most others in
            ' the routine.
            str1 = "<div class='ui large black label'>Ten Second violation </div>"
            ' The row charges the violation to PlayerWithBall and shows the offence's logo.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " ten second violation", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
        ElseIf Situation = "BadPass" Then
            ' A bad pass is shown with the dead-ball picture, and the turnover is charged to
            ' PotentialAssistBy.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/deadball.png'>", False)
            PlayGameSound("whistle")
            ' The momentum weight is 1, lower than a steal, because nothing here credits a
            ' defender.
            Call ChangeMomentum(mWorking.Defenders, 1)
            If mWorking.Defenders = 0 Then
                PlayGameSound("cheer")
            Else
                PlayGameSound("ohh")
            End If
            ' Only v = 1 words the error as a failed catch by PlayerWithBall. The label and the
            ' row still name PotentialAssistBy as the player who threw the ball away, so both
            ' indexes must be valid.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " can't handle the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " throws a terrible pass over the head of " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            If v = 3 Then sGamePBP = sGamePBP & "<br>Whoa! That was a horrible pass out of bounds by " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " sails out of bounds"
            ' The v > 4 line names nobody, so it reads correctly even if the passer slot were
            ' unset. The label and row below still read PotentialAssistBy.
            If v > 4 Then sGamePBP = sGamePBP & "<br>That pass is in the seats, folks!"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " throws the pass away </div>"
            ' The row writes only "turnover" after the passer's full name and does not say what
            ' kind.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " turnover", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
        ElseIf Situation = "BadDribble" Then
            ' Traveling on the dribble uses the travel picture. It follows the same order as other
            ' dead-ball turnovers: picture, whistle, momentum 1 to the defence, then crowd sound.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/travel.png'>", False)
            PlayGameSound("whistle")
            Call ChangeMomentum(mWorking.Defenders, 1)
            If mWorking.Defenders = 0 Then
                PlayGameSound("cheer")
            Else
                PlayGameSound("ohh")
            End If
            ' All five travel texts name PlayerWithBall, who is also charged in the row.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is whistled for traveling!"
            If v = 2 Then sGamePBP = sGamePBP & "<br>Traveling violation called on " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " has been called for traveling!"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " took too many steps there!"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " traveled!"
            ' The label says "turns it over" without naming the violation. BadShotDribble reuses
            ' the same wording.
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " turns it over </div>"
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " turnover", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
        ElseIf Situation = "BadShotDribble" Then
            ' A shot waved off by a traveling call. It is logged as a turnover, not as a missed or
            ' made shot, so the shooter's row reads exactly like BadDribble's.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/travel.png'>", False)
            PlayGameSound("whistle")
            Call ChangeMomentum(mWorking.Defenders, 1)
            If mWorking.Defenders = 0 Then
                PlayGameSound("cheer")
            Else
                PlayGameSound("ohh")
            End If
            ' Several phrasings describe the shot as going up or even going in, but nothing in
            ' this branch changes the score.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the shot...but there's a whistle. The ref says he traveled!"
            If v = 2 Then sGamePBP = sGamePBP & "<br>The ref blows the whistle. He says " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " moved his pivot foot!"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & "'s shot goes up...but its not going to count - traveling has been called!"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts one in....NO! The ref is waiving off the basket and calling a travel."
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is called for a traveling violation!"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " turns it over </div>"
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " turnover", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
        ElseIf Situation = "HeldBall" Then
            ' A held ball uses the jump-ball picture and always plays a whistle. Whether anything
            ' else happens depends on the possession arrow.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/jumpball.png'>", False)
            PlayGameSound("whistle")
            ' Momentum and crowd sound change only when the arrow points at the defending team,
            ' which is when the held ball costs the offence the ball. An arrow in the offence's
            ' favour leaves momentum untouched.
            If mWorking.PossessionArrow = mWorking.Defenders Then
                Call ChangeMomentum(mWorking.Defenders, 1)
                If mWorking.Defenders = 0 Then
                    PlayGameSound("cheer")
                Else
                    PlayGameSound("ohh")
                End If
            End If
            ' v = 1 and v = 4 name nobody. The other texts name PlayerWithBall as the player who
            ' lost the handle.
            If v = 1 Then sGamePBP = sGamePBP & "<br> The ball is poked loose and there's a scramble. Looks like a held ball!"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has it knocked loose. Players on the floor....held ball called!"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " loses the handle and bodies are on the floor. Going to the possession arrow!"
            If v = 4 Then sGamePBP = sGamePBP & "<br> The ball is on the floor and we've got a pile up. A held ball is called!"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " lost control and players are diving for it...going to be a held ball!"
            ' The outcome depends only on the arrow. If it equals Possession, the offence keeps
            ' the ball and the row reads "held ball". Otherwise the row reads "held ball
            ' turnover". In both rows the logo is the offence's and the named player is
            ' PlayerWithBall. This routine only reads PossessionArrow and never changes it.
            If mWorking.Possession = mWorking.PossessionArrow Then
                str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> Held Ball - Possession Arrow To Offense</div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " held ball", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
            Else
                ' When the defence gets the ball, the label switches to the defending team's
                ' colour and logo, while the row stays on the offence.
                str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> Held Ball - Possession Arrow To Defense</div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " held ball turnover", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
            End If
        ElseIf Situation = "Foul" Then
            ' A defensive foul shows the defensive-foul picture. It plays boo when the fouling
            ' team index is 0 and cheer otherwise, the reverse of the steal sounds, and it changes
            ' no momentum.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/def_foul.png'>", False)
            PlayGameSound("whistle")
            If mWorking.Defenders = 0 Then
                PlayGameSound("boo")
            Else
                PlayGameSound("cheer")
            End If
            ' The foul count is read from mInGameStats for intDefender and printed as "foul number
            ' N", using the count as it stands at call time. For the text to name this foul, the
            ' caller must update Fouls first; a player on his third foul then reads "foul number
            ' 3". All five texts append a second line break before the count.
            If v = 1 Then sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " is whistled for the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intDefender).Fouls) & " on him"
            If v = 2 Then sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " commits the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intDefender).Fouls) & " on him"
            If v = 3 Then sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).PlayerName & " is whistled for the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intDefender).Fouls) & " on him"
            If v = 4 Then sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).PlayerName & " commits the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intDefender).Fouls) & " on him"
            If v > 4 Then sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " is going to be charged with that foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intDefender).Fouls) & " on him"
            ' The label repeats the same count in brackets after the fouler's full name.
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " is called for a foul (" & CStr(mInGameStats(mWorking.Defenders, intDefender).Fouls) & ") </div>"
            ' The row is filed under the defending team's logo as a personal foul, without the
            ' count.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">", mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " personal foul", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
        ElseIf Situation = "And1" Then
            ' And1 produces the same texts, sounds, label and row as Foul. Only the signal picture
            ' differs, and no basket is mentioned in this branch.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/and1.png'>", False)
            PlayGameSound("whistle")
            If mWorking.Defenders = 0 Then
                PlayGameSound("boo")
            Else
                PlayGameSound("cheer")
            End If
            If v = 1 Then sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " is whistled for the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intDefender).Fouls) & " on him"
            If v = 2 Then sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " commits the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intDefender).Fouls) & " on him"
            If v = 3 Then sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).PlayerName & " is whistled for the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intDefender).Fouls) & " on him"
            If v = 4 Then sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).PlayerName & " commits the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intDefender).Fouls) & " on him"
            If v > 4 Then sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " is going to be charged with that foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intDefender).Fouls) & " on him"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " is called for a foul (" & CStr(mInGameStats(mWorking.Defenders, intDefender).Fouls) & ") </div>"
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">", mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " personal foul", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
        ElseIf Situation = "OffFoul" Then
            ' An offensive foul favours the defence: momentum 1 to Defenders, and cheer when
            ' Defenders is 0, boo otherwise. The foul count comes from the ball handler's stats,
            ' not from intDefender's.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/off_foul.png'>", False)
            PlayGameSound("whistle")
            Call ChangeMomentum(mWorking.Defenders, 1)
            If mWorking.Defenders = 0 Then
                PlayGameSound("cheer")
            Else
                PlayGameSound("boo")
            End If
            If v = 1 Then sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is whistled for the offensive foul! " & "<br>That is foul number " & CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls) & " on him"
            ' v = 2 names intDefender as the player drawing the charge, so that index must also be
            ' valid for this situation. The foul is still charged to PlayerWithBall.
            If v = 2 Then sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " draws the charge! " & "<br>That is foul number " & CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls) & " on " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            If v = 3 Then sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is whistled for the charge! " & "<br>That is foul number " & CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls) & " on him"
            If v = 4 Then sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " commits the offensive foul! " & "<br>That is foul number " & CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls) & " on him"
            If v > 4 Then sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is called for a charge! " & "<br>That is foul number " & CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls) & " on him"
            ' The label and the row both use the offence's colour and logo, because the offending
            ' player belongs to the team in possession.
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is called for a charge (" & CStr(mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls) & ") </div>"
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " offensive foul", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
        ElseIf Situation = "Injury" Then
            ' Every roll gives the same line. No player is named, and the label is a fixed red
            ' label with no team colour. No row, sound or momentum change follows.
            If v = 1 Then sGamePBP = sGamePBP & "<br>There is an injury on the play!"
            If v = 2 Then sGamePBP = sGamePBP & "<br>There is an injury on the play!"
            If v = 3 Then sGamePBP = sGamePBP & "<br>There is an injury on the play!"
            If v = 4 Then sGamePBP = sGamePBP & "<br>There is an injury on the play!"
            If v > 4 Then sGamePBP = sGamePBP & "<br>There is an injury on the play!"
            str1 = "<div class='ui large red label'> Injured Player </div>"
        ElseIf Situation = "PassNormal" Then
            ' PassNormal has twenty rolls. Values 5 to 10, 12, 13 and 15 name a receiver taken
            ' from mPossession.PassTarget, a different structure from mWorking, while
            ' PlayerWithBall still holds the passer. The target must therefore be chosen before
            ' this call and the ball moved only afterwards. Values 1 to 4, 11 and 14 describe the
            ' passer alone.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is looking to make a pass"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " surveys the defense"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " fires off a pass"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looks for an open man"
            If v = 5 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " swings it over to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            If v = 6 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " kicks it to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            If v = 7 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " looking to send it to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            If v = 8 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " over to " & mInGame(mWorking.Possession, mPossession.PassTarget).PlayerName
            If v = 9 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " shoots it to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            If v = 10 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " delivers a pass to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            If v = 11 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " holds and looks"
            If v = 12 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " dishes to " & mInGame(mWorking.Possession, mPossession.PassTarget).PlayerName
            If v = 13 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looking for " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            If v = 14 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets ready to fire off a pass"
            If v = 15 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " dumps it off to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            ' With RandomRange(1, 20), values 16 to 20 all repeat the v = 1 sentence, so that line
            ' is the most frequent PassNormal text.
            If v > 15 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is looking to make a pass"
            ' The label names only the passer, never PassTarget, and no game-log row is written.
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes a pass </div>"
        ElseIf Situation = "PassDef" Then
            ' PassDef, PassHt, PassWt and PassDoubled explain why the ball handler passed up a
            ' shot: tight defence, a height gap, a weight gap or a double team. None of them
            ' writes a row or changes momentum.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " to shoot...no, he can't get enough separation. Great hustle by the D!"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " wants the shot but can't lose his man"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is forced to look for a pass"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looks like he wanted that shot but couldn't get free"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is being smothered. What great ball pressure by his defender!"
            ' PassDef, PassHt and PassWt share the label "can't get his shot off".
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " can't get his shot off </div>"
        ElseIf Situation = "PassHt" Then
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is trying to get a shot off but that height disadvantage is too much"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't seem to get a shot over his taller defender"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " wants to shoot but he's got a big hand in his face"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is having difficulty adjusting to his taller defender"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has to give it up, his defender is just too tall for him"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " can't get his shot off </div>"
        ElseIf Situation = "PassWt" Then
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is really getting shoved around by his defender"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " just can't match strength with his man"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is trying to back his man down but can't do it"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is giving up alot of weight in this matchup"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is forced to give it up, he just can't match size with his man"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " can't get his shot off </div>"
        ElseIf Situation = "PassDoubled" Then
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is swamped by the double team and can't get a shot off"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't seem to get a shot with the double team on him"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " struggling to put up a shot with the double team on him"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is really bothered by the double team"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has to give it up, the double team shut him down"
            ' PassDoubled is the one situation of the four with its own label, "is double teamed".
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is double teamed </div>"
        ElseIf Situation = "ShotNormal" Then
            ' ShotNormal, ShotDef, ShotHt, ShotWt and ShotOpen only announce the attempt. They
            ' change no score, momentum or game log, so the outcome has to be reported by another
            ' call.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts up a shot"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " takes a shot"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts up a shot"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " lets one go"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " shoots"
            ' ShotNormal's label reads "takes the shot". The other four shot announcements share
            ' "takes the open shot".
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes the shot </div>"
        ElseIf Situation = "ShotDef" Then
            ' ShotDef is phrased as a poorly guarded shooter, the reverse of PassDef, where the
            ' defence wins the matchup.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has got a lot of space to put one up"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " easily puts one up over his lazy defender"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is poorly guarded...and he's going to take it"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets great separation and puts one up"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " fires a shot and his defender doesn't even raise an arm"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes the open shot </div>"
        ElseIf Situation = "ShotHt" Then
            ' ShotHt and ShotWt mirror PassHt and PassWt, with the matchup now favouring the
            ' shooter.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " exploits the height advantage and puts up a shot"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is tempted to take advantage of this height mismatch"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " shoots easily over his shorter defender"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s man has no chance of stopping this shot"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " uses the height mismatch to his advantage and puts up a shot"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes the open shot </div>"
        ElseIf Situation = "ShotWt" Then
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is having his way with his man down low"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " out muscles his defender and puts up a shot"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is enjoying a big weight size advantage over his man"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looks to shoot - he's a beast in the post tonight!"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets little resistance from his smaller defender on this shot"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes the open shot </div>"
        ElseIf Situation = "ShotOpen" Then
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is wide open and puts up a shot"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " with no defender and he's going to shoot"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " left alone and puts up a shot"
            ' v = 4 explains the open look by the shooter's man leaving to double another player.
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s man went to double and he's got a wide open look"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is wide open and shoots"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes the open shot </div>"
        ElseIf Situation = "DriveNormal" Then
            ' Rerolling on 10 makes the showy texts rarer. A first roll of 10 is replaced by a new
            ' roll over RandomRange(1, 10), and only a second 10 moves to RandomRange(10, 14),
            ' which picks among texts 10 to 13 and the v > 13 line. Trace: a first roll of 10 and
            ' a second of 3 gives "puts it on the floor"; rolls of 10, 10 and 12 give the
            ' ankle-breaking crossover.
            If v = 10 Then
                v = RandomRange(1, 10)
                If v = 10 Then v = RandomRange(10, 14)
            End If
            ' Texts 1 to 9 describe ordinary drives. Only the reroll path above reaches 10 and
            ' beyond.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is looking to take his man to the basket"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is getting ready to make his move off the dribble"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts it on the floor"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " attempts to drive to the basket"
            If v = 5 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is trying to go to the hole"
            If v = 6 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a nice crossover"
            If v = 7 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " shows some fancy dribbling and is going to the rim"
            If v = 8 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " works the defense with some nice ball handling"
            If v = 9 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is going to attack the rim"
            If v = 10 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " just shook the defense with a nasty cross"
            If v = 11 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " went behind the back and left the defense stunned"
            If v = 12 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " might have just broken the defender's ankle with that crossover"
            If v = 13 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " just put on a dribbling clinic and is going to the hole"
            If v > 13 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts a beautiful move on the defense"
            ' Every drive gets the same label whatever text was chosen. The drive's result is not
            ' part of this branch.
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " drives to the basket </div>"
        ElseIf Situation = "Dribble" Then
            ' Dribble is a filler event. It has no sound, row or momentum change, and its label
            ' keeps the same wording as the v = 1 text.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " keeps his dribble"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is setting up a play"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts it on the floor"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes a couple of dribbles"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " still with the ball"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " keeps his dribble </div>"
        ElseIf Situation = "PassOK" Then
            ' PassOK reports a completed catch. PlayerWithBall must already be the receiver, and
            ' the passer is not named anywhere in this branch.
            If v = 1 Then sGamePBP = sGamePBP & "<br>The pass is taken by " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " catches the pass"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives the pass"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with the ball"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " gets a pass"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with the ball </div>"
        ElseIf Situation = "PassHelp" Then
            ' PassHelp names the drive-and-kick passer PotentialAssistBy and the receiver
            ' PlayerWithBall. Text 2 names only the passer and text 3 only the receiver; the
            ' others name both.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " draws the help and makes a nice pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " drives, sees the help coming....finds the open man and hits him "
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives a sweet pass"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " draws an extra defender and kicks it to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " with the drive and the dish to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ' The label credits the receiver with getting a great pass and leaves out the passer.
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets a great pass </div>"
        ElseIf Situation = "Made3" Then
            ' A made three gives the scoring team momentum 3 before the text is picked. Texts 1 to
            ' 19 are fixed. A roll above 19 rolls again: only a second roll of 1 gives the
            ' bank-shot line, and every other second roll repeats the v = 18 swish sentence.
            Call ChangeMomentum(mWorking.Possession, 3)
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " knocks it down for three!"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts it through from downtown!"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot hits nothing but the bottom of the net!"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts it through from downtown!"
            If v = 5 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " drills the trifecta!"
            If v = 6 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " from way downtown....BANG!"
            If v = 7 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sticks it from deep for three!"
            If v = 8 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sinks the triple try!"
            If v = 9 Then sGamePBP = sGamePBP & "<br>There's a three pointer for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            If v = 10 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " shows off his range and hits the three"
            If v = 11 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sinks the long one"
            If v = 12 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rattles home the three ball"
            If v = 13 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a beautiful looking three pointer"
            If v = 14 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " fills it up from long range"
            If v = 15 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " drains the triple"
            If v = 16 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " buries it from behind the arc!"
            If v = 17 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " drops in a triple off the glass! Oh My!"
            If v = 18 Then sGamePBP = sGamePBP & "<br>SWISH! It's good for three!"
            If v = 19 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " hits a three ball from DEEP!"
            If v > 19 Then
                v = RandomRange(1, 20)
                ' This is a single-line If with Else, so the Else part runs for every second roll
                ' other than 1.
                If v = 1 Then sGamePBP = sGamePBP & "<br>Did " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " call the bank on that triple?" Else sGamePBP = sGamePBP & "<br>SWISH! It's good for three!"
            End If
            ' The label always says "hits a three pointer", whichever text was chosen.
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits a three pointer </div>"
            ' An assist is shown only when PotentialAssistBy is above 0, so 0 there means no
            ' passer. Scoring rows are bolded in both the description and the score. The score is
            ' read from mWorking at call time and includes this basket only if the caller has
            ' already added the points.
            If mWorking.PotentialAssistBy > 0 Then
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes three point jump shot (" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>", "<b>" & CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome) & "</b>")
            Else
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes three point jump shot</b>", "<b>" & CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome) & "</b>")
            End If
        ElseIf Situation = "Made2" Then
            ' bDunkMade and bLayupMade are class-level flags. They are cleared on every Made2 call
            ' so that a dunk or layup from an earlier basket cannot carry over. Only the position
            ' 16 path sets one of them; a jump shot leaves both False when the routine returns.
            bDunkMade = False
            bLayupMade = False
            ' Ball position 16 is the value treated as being at the rim. The fast-break branches
            ' set it, and Missed reports any position outside its jump-shot groups, 16 included,
            ' as a miss at the rim. Here it switches from jump-shot texts to layup and dunk texts
            ' and discards the first roll.
            If mWorking.BallPosition = 16 Then
                ' Rating_PrefDunk works as a percentage chance to dunk. At 0 the player never
                ' dunks and gets momentum 1. A fresh roll over RandomRange(1, 20) equal to 1 gives
                ' the reverse layup (v = 5); any other value gives one of layups 1 to 4.
                If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk = 0 Then
                    Call ChangeMomentum(mWorking.Possession, 1)
                    v = RandomRange(1, 20)
                    ' With a rating of 0, the reverse layup shows only when that one-in-twenty
                    ' roll hits 1, so it is the rarest layup text.
                    If v = 1 Then v = 5 Else v = RandomRange(1, 4)
                ElseIf RandomRange(1, 100) <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk Then
                    v = RandomRange(6, 9)
                    Call ChangeMomentum(mWorking.Possession, 3)
                Else
                    ' A failed dunk roll gives a plain layup 1 to 4 with momentum 1. The reverse
                    ' layup v = 5 is reachable only through the zero-rating path.
                    v = RandomRange(1, 4)
                    Call ChangeMomentum(mWorking.Possession, 1)
                End If
                ' v values 1 to 5 are layups and set bLayupMade. Values 6 to 8 are named dunks,
                ' and anything else, in practice 9, gets the bare SLAM DUNK text. Every dunk
                ' branch sets bDunkMade, which then chooses "makes dunk" or "makes layup" for the
                ' row below.
                If v = 1 Then
                    bLayupMade = True
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " lays it in for an easy bucket"
                    str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                ElseIf v = 2 Then
                    bLayupMade = True
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " finishes with the soft touch around the rim"
                    str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                ElseIf v = 3 Then
                    bLayupMade = True
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a beautiful finger roll there for the bucket"
                    str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                ElseIf v = 4 Then
                    bLayupMade = True
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with the soft kiss off the square for two"
                    str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                ElseIf v = 5 Then
                    bLayupMade = True
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a gorgeous reverse layup there"
                    str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                ElseIf v = 6 Then
                    bDunkMade = True
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " throws down a monster dunk!!!"
                    str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes a slam dunk </div>"
                ElseIf v = 7 Then
                    bDunkMade = True
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sends it down with a strong jam!!!"
                    str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes a slam dunk </div>"
                ElseIf v = 8 Then
                    bDunkMade = True
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " flushes it home with a huge dunk!!!"
                    str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes a slam dunk </div>"
                Else
                    bDunkMade = True
                    sGamePBP = sGamePBP & "<br>SLAM DUNK!!!"
                    str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes a slam dunk </div>"
                End If
                ' Four rows cover dunk or layup, each with or without an assist. Only the
                ' description changes, with the passer's full name in brackets when
                ' PotentialAssistBy is above 0.
                If bDunkMade Then
                    If mWorking.PotentialAssistBy > 0 Then
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes dunk (" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>", "<b>" & CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome) & "</b>")
                    Else
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes dunk</b>", "<b>" & CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome) & "</b>")
                    End If
                Else
                    If mWorking.PotentialAssistBy > 0 Then
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes layup (" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>", "<b>" & CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome) & "</b>")
                    Else
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes layup</b>", "<b>" & CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome) & "</b>")
                    End If
                End If
            Else
                ' A two from any position other than 16 is reported as a shot: momentum 1 and one
                ' of twenty texts. Values above 19 give "It's Good!".
                Call ChangeMomentum(mWorking.Possession, 1)
                If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits the shot"
                If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rattles one home"
                If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot hits nothing but the bottom of the net"
                If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " knocks the shot down"
                If v = 5 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits the deuce"
                If v = 6 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a great looking bucket there"
                If v = 7 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits a tough shot in traffic"
                If v = 8 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " with the kiss off the glass!"
                If v = 9 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " fills it up"
                If v = 10 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " drains the bucket"
                If v = 11 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " scores. How in the world did he get that one to fall?"
                If v = 12 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " buries the J"
                If v = 13 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot is good"
                If v = 14 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & "'s shot hits the iron, bounces up and in!"
                If v = 15 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a textbook jumper"
                If v = 16 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets it to fall"
                If v = 17 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " got a great look there and knocked it down"
                If v = 18 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " made it look easy there"
                If v = 19 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " playing some sweet string music tonight"
                If v > 19 Then sGamePBP = sGamePBP & "<br>It's Good!"
                ' Every non-rim two gets the label "makes the shot", whatever text was chosen.
                str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the shot </div>"
                ' The row gives a distance drawn fresh from a range tied to the ball position.
                ' Positions up to 9 give 16 to 20 feet, 10, 11 and 14 give 12 to 15 feet, and 12,
                ' 13 and 15 give 5 to 10 feet. A basket from position 11 might read "13-foot jump
                ' shot". The distance is not stored, and a position in none of these groups writes
                ' no row.
                If mWorking.PotentialAssistBy > 0 Then
                    If mWorking.BallPosition <= 9 Then
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes " & RandomRange(16, 20) & "-foot jump shot (" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>", "<b>" & CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome) & "</b>")
                    ElseIf mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Or mWorking.BallPosition = 14 Then
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes " & RandomRange(12, 15) & "-foot jump shot (" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>", "<b>" & CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome) & "</b>")
                    ElseIf mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition = 15 Then
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes " & RandomRange(5, 10) & "-foot jump shot (" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>", "<b>" & CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome) & "</b>")
                    End If
                Else
                    ' The no-assist rows use the same three position groups and distance ranges.
                    ' Positions up to 5 land in the 16 to 20 foot group here, because this branch
                    ' has no three-point test of its own.
                    If mWorking.BallPosition <= 9 Then
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes " & RandomRange(16, 20) & "-foot jump shot</b>", "<b>" & CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome) & "</b>")
                    ElseIf mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Or mWorking.BallPosition = 14 Then
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes " & RandomRange(12, 15) & "-foot jump shot</b>", "<b>" & CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome) & "</b>")
                    ElseIf mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition = 15 Then
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes " & RandomRange(5, 10) & "-foot jump shot</b>", "<b>" & CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome) & "</b>")
                    End If
                End If
            End If
        ElseIf Situation = "Missed" Then
            ' Missed changes no momentum and plays no sound. The text comes from twenty rolls, and
            ' values above 19 give "It's off the mark!".
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " missed that one"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " missed that one badly"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot is off the iron"
            If v = 4 Then sGamePBP = sGamePBP & "<br>BRICK!"
            If v = 5 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't find the mark"
            If v = 6 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " comes up short"
            If v = 7 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot rattles in and out"
            If v = 8 Then sGamePBP = sGamePBP & "<br>The shot is off the mark"
            If v = 9 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " had a good look but couldn't convert"
            If v = 10 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot is off the glass and bounces away"
            If v = 11 Then sGamePBP = sGamePBP & "<br>The shot rattles out"
            If v = 12 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " was a little too strong on that one"
            If v = 13 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot hits the iron and bounces off"
            If v = 14 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " clangs one off the rim"
            If v = 15 Then sGamePBP = sGamePBP & "<br>No good. That one barely grazed the rim"
            If v = 16 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't get the shot to fall"
            If v = 17 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " didn't get a real good look at that one"
            If v = 18 Then sGamePBP = sGamePBP & "<br>I bet " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " wishes he could have that one back"
            If v = 19 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a good look but can't get it to fall"
            If v > 19 Then sGamePBP = sGamePBP & "<br>It's off the mark!"
            ' The label is the same for every miss, whatever the shot type or distance.
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the shot </div>"
            ' The row is chosen from the ball position alone. Positions up to 5 are logged as a
            ' three-point miss, 6 to 9 as a 16 to 20 foot jumper, 10, 11 and 14 as 12 to 15 feet,
            ' 12, 13 and 15 as 5 to 10 feet, and anything else, such as 16, as a miss at the rim.
            ' So position 3 gives "misses three point shot" and position 7 something like "misses
            ' 18-foot jump shot".
            If mWorking.BallPosition <= 5 Then
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses three point shot", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
            ElseIf mWorking.BallPosition <= 9 Then
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses " & RandomRange(16, 20) & "-foot jump shot", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
            ElseIf mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Or mWorking.BallPosition = 14 Then
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses " & RandomRange(12, 15) & "-foot jump shot", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
            ElseIf mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition = 15 Then
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses " & RandomRange(5, 10) & "-foot jump shot", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
            Else
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses shot at the rim", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
            End If
        ElseIf Situation = "Blocked" Then
            ' A block gives the defence momentum 2 with the same sounds as a steal. The row is
            ' written from the shooter's side, with the offence's logo and PlayerWithBall missing
            ' the shot, and the blocker in brackets.
            Call ChangeMomentum(mWorking.Defenders, 2)
            If mWorking.Defenders = 0 Then
                PlayGameSound("cheer")
            Else
                PlayGameSound("ohh")
            End If
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " with the block!"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " got a piece of that shot!"
            If v = 3 Then sGamePBP = sGamePBP & "<br>The shot is rejected by " & mInGame(mWorking.Defenders, intDefender).PlayerName
            If v = 4 Then sGamePBP = sGamePBP & "<br>What a fantastic block by " & mInGame(mWorking.Defenders, intDefender).PlayerName & "!"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " says get that stuff outta here!"
            ' The label uses the blocking team's colour, while the row below keeps the shooter's
            ' team logo.
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " blocks the shot </div>"
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses shot (" & mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " blocks)", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
        ElseIf Situation = "Blocked2" Then
            ' Blocked2 repeats Blocked exactly, except that the blocker is intDefender2. That
            ' index must be set whenever this situation is used.
            Call ChangeMomentum(mWorking.Defenders, 2)
            If mWorking.Defenders = 0 Then
                PlayGameSound("cheer")
            Else
                PlayGameSound("ohh")
            End If
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender2).PlayerName & " with the block!"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender2).LastName & " got a piece of that shot!"
            If v = 3 Then sGamePBP = sGamePBP & "<br>The shot is rejected by " & mInGame(mWorking.Defenders, intDefender2).PlayerName
            If v = 4 Then sGamePBP = sGamePBP & "<br>What a fantastic block by " & mInGame(mWorking.Defenders, intDefender2).PlayerName & "!"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender2).LastName & " says get that stuff outta here!"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intDefender2).FirstName & " " & mInGame(mWorking.Defenders, intDefender2).LastName & " blocks the shot </div>"
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses shot (" & mInGame(mWorking.Defenders, intDefender2).FirstName & " " & mInGame(mWorking.Defenders, intDefender2).LastName & " blocks)", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
        ElseIf Situation = "DefRebound" Then
            ' For a defensive rebound, Possession and PlayerWithBall must already name the
            ' rebounder and his team, because the texts and the row read them from the possession
            ' fields. No momentum change or sound is attached.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " pulls down the board"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " grabs the defensive rebound"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rebounds the ball"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " grabs the board"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " comes away with the rebound"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " grabs the rebound </div>"
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " defensive rebound", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
        ElseIf Situation = "OffRebound" Then
            ' An offensive rebound reads the same fields. Only the words "offensive rebound" in
            ' the texts, label and row tell the two apart.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " pulls down the board"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " grabs the offensive rebound"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rebounds the ball"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " grabs the board"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " comes away with an offensive rebound"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " grabs the offensive rebound </div>"
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " offensive rebound", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
        ElseIf Situation = "TeamReb1" Then
            ' The three team-rebound situations differ only in who is said to have knocked the
            ' ball out. None of them uses the roll or writes a row. Each label gives the ball to
            ' mWorking.Possession, so Possession must already be the team that inbounds next.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/deadball.png'>", False)
            PlayGameSound("whistle")
            sGamePBP = sGamePBP & "<br>The ball is knocked out of bounds by the offense"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> Out of bounds - " & mTeam(mWorking.Possession).SchoolName & " ball </div>"
        ElseIf Situation = "TeamReb2" Then
            ' TeamReb2 is the neutral case: the ball bounces out with no team blamed. The picture,
            ' whistle and label are the same as in the other two.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/deadball.png'>", False)
            PlayGameSound("whistle")
            sGamePBP = sGamePBP & "<br>The ball bounces out of bounds"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> Out of bounds - " & mTeam(mWorking.Possession).SchoolName & " ball </div>"
        ElseIf Situation = "TeamReb3" Then
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/deadball.png'>", False)
            PlayGameSound("whistle")
            sGamePBP = sGamePBP & "<br>The ball is knocked out of bounds by the defense"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> Out of bounds - " & mTeam(mWorking.Possession).SchoolName & " ball </div>"
        ElseIf Situation = "FBMake" Then
            ' Fast-break plays remap v so that the dunk or layup choice follows the finisher's
            ' dunk rating. Below 2, rolls 1 and 2 become 4 and roll 3 becomes 5, so every result
            ' is a layup text. At 2 or more, 4 becomes 1 and 5 becomes 2, so every result is a
            ' dunk: texts 1 and 2 are each reached by two roll values and text 3 by one.
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
                ' This is a nested single-line If: the Else If runs only when v <= 2 is false, and
                ' values 4 and 5 pass through unchanged.
                If v <= 2 Then v = 4 Else If v = 3 Then v = 5
            Else
                If v = 4 Then v = 1 Else If v = 5 Then v = 2
            End If
            ' BallPosition is set to 16 to mark the break as a play at the rim, the value Made2
            ' treats as a layup or dunk. Any later read of the ball position sees 16 rather than
            ' the position before the break.
            mWorking.BallPosition = 16
            ' Dunks (v 1 to 3) give momentum 3 and the dunk sound; layups (v 4 and above) give
            ' momentum 1 and the layup sound. Unlike Made2, the fast-break branches play the shot
            ' sound themselves.
            If v = 1 Then
                Call ChangeMomentum(mWorking.Possession, 3)
                PlayGameSound("dunk")
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " slams it home on the fast break!"
            ElseIf v = 2 Then
                Call ChangeMomentum(mWorking.Possession, 3)
                PlayGameSound("dunk")
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a thunderous dunk on the break!!"
            ElseIf v = 3 Then
                Call ChangeMomentum(mWorking.Possession, 3)
                PlayGameSound("dunk")
                sGamePBP = sGamePBP & "<br>WOW! What a jam on the break by " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ElseIf v = 4 Then
                Call ChangeMomentum(mWorking.Possession, 1)
                PlayGameSound("layup")
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " lays one in on the break"
            Else
                Call ChangeMomentum(mWorking.Possession, 1)
                PlayGameSound("layup")
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " with an easy bucket on the fast break"
            End If
            ' v of 3 or less picks the dunk label and row. An unassisted fast break never names a
            ' passer, whatever PotentialAssistBy holds.
            If v <= 3 Then
                str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " throws down a dunk </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes dunk</b>", "<b>" & CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome) & "</b>")
            Else
                str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes layup</b>", "<b>" & CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome) & "</b>")
            End If
            ' FoulOnPlay adds an and-one after the basket, and the fouler is intBack of the
            ' defending team, not intDefender. The foul text is appended after the basket text,
            ' and the foul label then overwrites str1, so #labpbp shows the foul while the log
            ' keeps both lines. A second row follows the basket row.
            If mWorking.FoulOnPlay = True Then
                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/and1.png'>", False)
                PlayGameSound("whistle")
                ' The foul count is printed as it stands, so the fouler's Fouls must already
                ' include this foul for the number to match.
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intBack).Fouls) & " on him"
                Call PSDoevents()
                str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " is called for a foul (" & CStr(mInGameStats(mWorking.Defenders, intBack).Fouls) & ") </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">", mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " personal foul", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
            End If
        ElseIf Situation = "FBMiss" Then
            ' A missed break plays the miss sound first and changes no momentum. Its remap and
            ' position 16 match FBMake, so a player rated below 2 only ever misses layups.
            PlayGameSound("miss")
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
                If v <= 2 Then v = 4 Else If v = 3 Then v = 5
            Else
                If v = 4 Then v = 1 Else If v = 5 Then v = 2
            End If
            mWorking.BallPosition = 16
            If v = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the breakaway dunk!!"
            ElseIf v = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " goes for a dunk on the break but misses!"
            ElseIf v = 3 Then
                sGamePBP = sGamePBP & "<br>Oh My! I can't believe " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " missed the wide open dunk on the break!"
            ElseIf v = 4 Then
                sGamePBP = sGamePBP & "<br>How embarassing, " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " had a wide open layup on the break and choked!"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " blows a breakaway layup!"
            End If
            ' Dunk and layup misses get separate labels and rows, chosen by the same v <= 3 test
            ' as the made version.
            If v <= 3 Then
                str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the dunk </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses dunk", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
            Else
                str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the layup </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses layup", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
            End If
            ' A foul on a missed break uses the defensive-foul picture rather than the and-one
            ' picture, and it still charges intBack. The foul label again replaces the miss label
            ' in str1.
            If mWorking.FoulOnPlay = True Then
                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/def_foul.png'>", False)
                PlayGameSound("whistle")
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intBack).Fouls) & " on him"
                Call PSDoevents()
                str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " is called for a foul (" & CStr(mInGameStats(mWorking.Defenders, intBack).Fouls) & ") </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">", mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " personal foul", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
            End If
        ElseIf Situation = "FBMakewPass" Then
            ' The assisted version reuses the remap but names PotentialAssistBy in every text. Its
            ' row always lists an assist without the > 0 check that other scoring rows use, so the
            ' caller must set a passer before choosing this situation.
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
                If v <= 2 Then v = 4 Else If v = 3 Then v = 5
            Else
                If v = 4 Then v = 1 Else If v = 5 Then v = 2
            End If
            mWorking.BallPosition = 16
            ' Momentum weights and sounds match FBMake: 3 with the dunk sound for v 1 to 3, and 1
            ' with the layup sound otherwise.
            If v = 1 Then
                Call ChangeMomentum(mWorking.Possession, 3)
                PlayGameSound("dunk")
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " pushes it up to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " who throws down a jam!"
            ElseIf v = 2 Then
                Call ChangeMomentum(mWorking.Possession, 3)
                PlayGameSound("dunk")
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " passes to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " who slams it down on the break"
            ElseIf v = 3 Then
                Call ChangeMomentum(mWorking.Possession, 3)
                PlayGameSound("dunk")
                sGamePBP = sGamePBP & "<br>WOW!! A sweet alley-oop pass by " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " for a jam on the break!"
            ElseIf v = 4 Then
                Call ChangeMomentum(mWorking.Possession, 1)
                PlayGameSound("layup")
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets a great pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " and lays it in on the break"
            Else
                Call ChangeMomentum(mWorking.Possession, 1)
                PlayGameSound("layup")
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " lobs it ahead to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " who scores on the break"
            End If
            If v <= 3 Then
                str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " throws down a dunk </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes dunk (" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>", "<b>" & CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome) & "</b>")
            Else
                str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes layup (" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>", "<b>" & CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome) & "</b>")
            End If
            ' The and-one handling is the same as in FBMake: intBack is charged, the and-one
            ' picture is shown, and the foul label replaces the basket label.
            If mWorking.FoulOnPlay = True Then
                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/and1.png'>", False)
                PlayGameSound("whistle")
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intBack).Fouls) & " on him"
                Call PSDoevents()
                str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " is called for a foul (" & CStr(mInGameStats(mWorking.Defenders, intBack).Fouls) & ") </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">", mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " personal foul", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
            End If
        ElseIf Situation = "FBMisswPass" Then
            ' The assisted miss combines the FBMiss flow with passer texts. Its rows name only the
            ' shooter, so nothing credits the passer on a miss.
            PlayGameSound("miss")
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
                If v <= 2 Then v = 4 Else If v = 3 Then v = 5
            Else
                If v = 4 Then v = 1 Else If v = 5 Then v = 2
            End If
            mWorking.BallPosition = 16
            If v = 1 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " lobs it ahead to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " but he misses the easy score!"
            ElseIf v = 2 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " passes to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " who chokes on a wide open dunk!"
            ElseIf v = 3 Then
                sGamePBP = sGamePBP & "<br>WOW!! A sweet alley-oop pass by " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " but he bricks the jam!!"
            ElseIf v = 4 Then
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets a great pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " but can't convert on the layup!"
            Else
                sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " pushes it up to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " who misses the layup on the break!"
            End If
            If v <= 3 Then
                str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the dunk </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses dunk", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
            Else
                str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the layup </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses layup", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
            End If
            ' A foul here uses the defensive-foul picture, as in FBMiss.
            If mWorking.FoulOnPlay = True Then
                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/def_foul.png'>", False)
                PlayGameSound("whistle")
                sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul" & "<br>That is foul number " & CStr(mInGameStats(mWorking.Defenders, intBack).Fouls) & " on him"
                Call PSDoevents()
                str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " is called for a foul (" & CStr(mInGameStats(mWorking.Defenders, intBack).Fouls) & ") </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">", mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " personal foul", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
            End If
        ElseIf Situation = "PassStop" Then
            ' The ball position decides the call. At positions 1, 6, 7, 10, 11, 14 or 15 the
            ' stopped pass is a kicked ball; at any other position it is deflected out of bounds.
            ' Only the kicked-ball path changes the shot clock, and neither path writes a row or
            ' changes momentum.
            If mWorking.BallPosition = 1 Or mWorking.BallPosition = 6 Or mWorking.BallPosition = 7 Or mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Or mWorking.BallPosition = 14 Or mWorking.BallPosition = 15 Then
                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/kickedball.png'>", False)
                PlayGameSound("whistle")
                If v = 1 Then
                    sGamePBP = sGamePBP & "<br>The pass intended for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " was kicked by his defender."
                ElseIf v = 2 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & "'s pass is kicked by the defense - it may be illegal but still effective at stopping the pass!"
                ElseIf v = 3 Then
                    sGamePBP = sGamePBP & "<br>The pass is stopped but it was off the defender's foot - a kicked ball"
                ElseIf v = 4 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass is off the defender's foot and whistled dead"
                Else
                    sGamePBP = sGamePBP & "<br>The pass is knocked away...but the ref calls a kicked ball"
                End If
                ' A kicked ball raises the shot clock to 14 if it is lower, but never above the
                ' time left in the period. With any minutes left it becomes 14. With no minutes
                ' left it becomes 14 only if at least 14 seconds remain, otherwise the seconds
                ' remaining. Examples: at 0:09 with a shot clock of 5 it becomes 9; at 2:30 with a
                ' shot clock of 20 it stays 20.
                If mWorking.ShotClock < 14 Then
                    ' This is a nested single-line If: the test on Seconds runs only when Minutes
                    ' is 0.
                    If mWorking.Minutes > 0 Then mWorking.ShotClock = 14 Else If mWorking.Seconds >= 14 Then mWorking.ShotClock = 14 Else mWorking.ShotClock = mWorking.Seconds
                End If
                ' Both PassStop labels use the defending team's colour, even though no change of
                ' possession is written here.
                str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> Pass kicked by defense - dead ball </div>"
            Else
                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/deadball.png'>", False)
                PlayGameSound("whistle")
                If v = 1 Then
                    sGamePBP = sGamePBP & "<br>The pass intended for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " was knocked out of bounds"
                ElseIf v = 2 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " has his pass deflected out of bounds"
                ElseIf v = 3 Then
                    sGamePBP = sGamePBP & "<br>The pass goes out of bounds but the ref says it was last touched by the defense"
                ElseIf v = 4 Then
                    sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " was deflected out of bounds"
                Else
                    sGamePBP = sGamePBP & "<br>The pass was deflected out of bounds"
                End If
                str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> Pass deflected out of bounds </div>"
            End If
        ElseIf Situation = "BallUpH" Then
            ' A hurried variant of BallUp with its own texts. It plays no chant sound, and its
            ' label matches BallUp's.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " brings the ball up"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " pushes the ball"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " quickly heads upcourt"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " in a hurry"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " advances it quickly"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " brings it up </div>"
        ElseIf Situation = "HeaveMiss" Then
            ' A missed heave changes no momentum. Its row says "misses heave" instead of giving a
            ' distance or shot type.
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " launches one.....but it's no good"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " heaves one at the buzzer but it's way off"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts up a desperation shot but misses"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets it off before the horn and just misses"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " from very deep but he can't connect"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses heave attempt </div>"
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses heave", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
        ElseIf Situation = "HeaveMake" Then
            ' A made heave gives momentum 5, the largest weight passed to ChangeMomentum in this
            ' routine. Unlike the other scoring rows, its row is not bolded.
            Call ChangeMomentum(mWorking.Possession, 5)
            If v = 1 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " launches one.....IT'S GOOD!!!!"
            If v = 2 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " heaves one at the buzzer AND NAILS IT FROM WAY DOWNTOWN!!!"
            If v = 3 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts up a desperation shot AND HE DRAINS IT!!!"
            If v = 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets it off before the horn AND SCORES!!!!"
            If v > 4 Then sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a prayer and it's answered! I CAN'T BELIEVE IT!!!"
            str1 = "<div class='ui big label' style='background-color:" & System.Drawing.ColorTranslator.ToHtml(System.Drawing.ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes heave attempt </div>"
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes heave", CStr(mWorking.ScoreAway) & " - " & CStr(mWorking.ScoreHome))
        End If
        ' Both page updates run on every call, whatever the branch. #pbptxt receives the entire
        ' accumulated log, not just the new line, so the element always mirrors sGamePBP and the
        ' text sent grows with each event.
        g_webUI.html("#pbptxt", sGamePBP, False)
        ' #labpbp receives the last value assigned to str1 in the branch, which is the foul label
        ' whenever a fast-break foul was added.
        g_webUI.html("#labpbp", str1, False)
    End Sub
#End Region

End Class
