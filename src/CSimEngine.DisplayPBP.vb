' Writes the play-by-play commentary for a simulated basketball game. DisplayPBP takes a situation
' keyword, draws a random variant number and appends one HTML line, starting with a <br> tag, to
' the shared sGamePBP text. Player names come from mInGame for the possessing or defending team,
' indexed by slots held in mWorking (PlayerWithBall, PotentialAssistBy) or in intDefender,
' intDefender2 and intBack, and school names come from mTeam. The method only reads those fields,
' so the simulation must already have set possession, ball handler, passer, defender and foul
' counts for the event before calling it. Some situations also change game state: they call
' ChangeMomentum for the team that benefits, the fast-break cases set mWorking.BallPosition to 16,
' and a kicked pass can raise the shot clock.
Option Strict Off
Option Explicit On
Imports ElectricUI

Partial Public Class CSimEngine
	
	''' <summary>
	''' Appends exactly one commentary sentence for Situation, plus a second foul sentence for a
	''' fast break with FoulOnPlay set. Situations are tested in a single If/ElseIf chain, so at
	''' most one branch runs per call. A Situation that matches no branch appends nothing and
	''' changes no state, but the first random draw below is still made.
	''' </summary>
	Private Sub DisplayPBP(ByVal Situation As String)
		
		' Variant selector. Each situation's ladder reads n to pick one sentence, and several
		' branches redraw or remap n before reading it, so its final value is not always the first
		' draw.
		Dim n As Integer
		
		' The draw range decides how many variants a situation can reach. Made2, Made3, Missed and
		' PassNormal have long ladders, DriveNormal has ten cases plus a rare extension, and every
		' other situation has five. The draw happens before the situation is checked, so each call
		' uses at least one random number, including the TeamReb cases that never read n.
		If Situation = "Made2" Or Situation = "Made3" Or Situation = "Missed" Or Situation = "PassNormal" Then
			n = RandomRange(1, 20)
		ElseIf Situation = "DriveNormal" Then 
			' A first draw of 10 here does not pick a sentence directly; the DriveNormal branch
			' treats it as a trigger for further redraws that lead to its rarer lines.
			n = RandomRange(1, 10)
		Else
			' Default range for the five-variant ladders. In each of them n = 1 to 4 pick explicit
			' sentences and the final Else takes 5 or any other value.
			n = RandomRange(1, 5)
		End If
		
		' The winner of the tip must already be mWorking.Possession when this runs, because every
		' variant names that team as the winner and mWorking.Defenders as the loser.
		If Situation = "JumpBall" Then
			
			' The jumpers are always slot 5 on each side and slot 1 receives the tip in the first
			' variant. These indices are fixed here and do not come from mWorking, so the lines
			' stay the same whoever holds the ball.
			If n = 1 Then
				' Slot 5 tips to slot 1 of the same team, and the school name is appended so
				' readers can tell which side gained control.
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, 5).LastName & " tips the ball back to " & mInGame(mWorking.Possession, 1).LastName & " for " & mTeam(mWorking.Possession).SchoolName
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, 5).PlayerName & " wins the jump for " & mTeam(mWorking.Possession).SchoolName
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Possession).SchoolName & " wins the jump ball"
			ElseIf n = 4 Then 
				' Only this variant names both jumpers, slot 5 of the possessing team and slot 5
				' of the defending team.
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, 5).PlayerName & " outjumps " & mInGame(mWorking.Defenders, 5).PlayerName & " to win the tip off"
			Else
				' No player is named, so this sentence does not depend on which slots are filled.
				sGamePBP = sGamePBP & "<br>The ball goes up...and " & mTeam(mWorking.Possession).SchoolName & " gets control of the ball"
			End If
			
		ElseIf Situation = "Inbound" Then 
			
			' Every named variant reads PlayerWithBall, so that slot must already hold the
			' receiver of the inbound pass. The third variant names only the school.
			If n = 1 Then
				' PlayerName is used here and LastName in the fourth variant; the ladders mix the
				' two forms on purpose so repeated events read differently.
				sGamePBP = sGamePBP & "<br>The ball is inbounded to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " gets the inbounds pass"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Possession).SchoolName & " inbounds the ball"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>The ball is passed in to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " takes the inbounds pass"
			End If
			
		ElseIf Situation = "BallUp" Then 
			
			' Describes the ball handler bringing the ball past half court. All five variants name
			' PlayerWithBall and change no state.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " brings the ball over half court"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " dribbles the ball over half court"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " brings it across the timeline"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " dribbles it up to the top of the key"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " advances the ball past midcourt"
			End If
			
		ElseIf Situation = "Outlet" Then 
			
			' Two-slot pattern: PotentialAssistBy is the passer and PlayerWithBall is the
			' receiver. The caller must therefore have moved the ball to the receiver and recorded
			' the passer before calling, or the sentence names the wrong players.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " sends the outlet pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " outlets the ball to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " passes it over to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
			ElseIf n = 4 Then 
				' Same two players with the sentence reversed, so the receiver is named first.
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives the outlet pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " sends the outlet pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
			End If
			
		ElseIf Situation = "PressPass" Then 
			' Same passer and receiver slots as Outlet, with wording for a pass against pressure
			' instead of an outlet.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " sends the pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " passes the ball to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " passes it over to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " sends the pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
			End If
		ElseIf Situation = "DribbleStolen" Then 
			
			' The defending team gains 1 momentum before any text is written. The stealer is slot
			' intDefender on mWorking.Defenders and the victim is the ball handler on
			' mWorking.Possession, so possession must not yet have switched to the stealing team
			' when this is called.
			ChangeMomentum(mWorking.Defenders, 1)
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " rips the ball from " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & "!"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " steals the dribble!"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " makes a great defensive play and takes the ball from " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "!"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has the ball stripped by " & mInGame(mWorking.Defenders, intDefender).PlayerName & "!"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " steals the ball from " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "!"
			End If
			
		ElseIf Situation = "PassStolen" Then 
			' Defense gains 1 momentum. The passer is read from PotentialAssistBy and the
			' interceptor from intDefender; the second and fifth variants name only the
			' interceptor.
			ChangeMomentum(mWorking.Defenders, 1)
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " steals the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & "!"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " intercepts the pass!"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " steps in and picks off the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "!"
			ElseIf n = 4 Then 
				' The possessive is built by appending an apostrophe-s directly to LastName.
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass was stolen by " & mInGame(mWorking.Defenders, intDefender).LastName & "!"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " picks off the bad pass!"
			End If
			
		ElseIf Situation = "TenSeconds" Then 
			
			' Defense gains 1 momentum. The first variant and the Else use the same sentence, so
			' it has two of the five slots; the fourth variant words it as a backcourt violation,
			' although the branch is the same.
			ChangeMomentum(mWorking.Defenders, 1)
			If n = 1 Then
				' Names no player, so it reads correctly whichever slots are set.
				sGamePBP = sGamePBP & "<br>The referee calls a ten second violation!"
			ElseIf n = 2 Then 
				' Credits the defending school, while the next two variants blame the possessing
				' school.
				sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Defenders).SchoolName & " forces a ten second violation!"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Possession).SchoolName & " is whistled for a ten second violation!"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mTeam(mWorking.Possession).SchoolName & " is whistled for a backcourt violation!"
			Else
				sGamePBP = sGamePBP & "<br>The referee calls a ten second violation!"
			End If
			
		ElseIf Situation = "BadPass" Then 
			' A bad pass gives the defense 1 momentum. The first variant blames the receiver
			' (PlayerWithBall), the second to fourth blame the passer (PotentialAssistBy), and the
			' Else names nobody.
			ChangeMomentum(mWorking.Defenders, 1)
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " can't handle the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " throws a terrible pass over the head of " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>Whoa! That was a horrible pass out of bounds by " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " sails out of bounds"
			Else
				sGamePBP = sGamePBP & "<br>That pass is in the seats, folks!"
			End If
			
		ElseIf Situation = "BadDribble" Then 
			' Traveling by the ball handler; the defense gains 1 momentum and every variant names
			' PlayerWithBall.
			ChangeMomentum(mWorking.Defenders, 1)
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is whistled for traveling!"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>Traveling violation called on " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " has been called for traveling!"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " took too many steps there!"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " traveled!"
			End If
			
		ElseIf Situation = "BadShotDribble" Then 
			' Traveling called during a shot attempt. The defense gains 1 momentum. The text says
			' the basket does not count, but this branch only writes commentary; it changes no
			' score and no statistics.
			ChangeMomentum(mWorking.Defenders, 1)
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the shot...but there's a whistle. The ref says he traveled!"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>The ref blows the whistle. He says " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " moved his pivot foot!"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & "'s shot goes up...but its not going to count - traveling has been called!"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts one in....NO! The ref is waiving off the basket and calling a travel."
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is called for a traveling violation!"
			End If
			
		ElseIf Situation = "Foul" Then 
			' Defensive foul by slot intDefender, with no momentum change. The foul total is read
			' from mInGameStats at call time, so the printed number includes this foul only if the
			' caller has already added it. For example, if the total is raised from 2 to 3 before
			' the call, the line reads "foul number 3".
			If n = 1 Then
				' The foul number is numeric and is joined into the string with the & operator,
				' and a second <br> puts it on its own line.
				sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " is whistled for the foul<br>That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " commits the foul<br>That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).PlayerName & " is whistled for the foul<br>That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).PlayerName & " commits the foul<br>That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
			Else
				sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " is going to be charged with that foul<br>That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
			End If
			
		ElseIf Situation = "OffFoul" Then 
			' Offensive foul: the defense gains 1 momentum, and every variant reports the foul
			' total of the ball handler on the possessing team, not a defender's total.
			ChangeMomentum(mWorking.Defenders, 1)
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is whistled for the offensive foul! <br>That is foul number " & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " on him"
			ElseIf n = 2 Then 
				' Only this variant names the defender who drew the charge (intDefender). It still
				' prints the ball handler's foul total and names him at the end.
				sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " draws the charge! <br>That is foul number " & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " on " & mInGame(mWorking.Possession, mWorking. _
				PlayerWithBall).LastName
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is whistled for the charge! <br>That is foul number " & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " on him"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " commits the offensive foul! <br>That is foul number " & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " on him"
			Else
				sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is called for a charge! <br>That is foul number " & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " on him"
			End If
			
		ElseIf Situation = "Injury" Then 
			' All five branches produce the same sentence, so n has no effect here, and no player
			' is named.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>There is an injury on the play!"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>There is an injury on the play!"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>There is an injury on the play!"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>There is an injury on the play!"
			Else
				sGamePBP = sGamePBP & "<br>There is an injury on the play!"
			End If
			
		ElseIf Situation = "PassNormal" Then 
			' Unlike the pass-result branches, PlayerWithBall is still the passer here. The
			' intended receiver is read from mPossession.PassTarget and indexed into the
			' possessing team. The variants for n = 1 to 4, 11 and 14 and the Else never name a
			' receiver, so they read correctly even before a target is chosen.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is looking to make a pass"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " surveys the defense"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " fires off a pass"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looks for an open man"
			ElseIf n = 5 Then 
				' First variant that reads mPossession.PassTarget; the later receiver-naming
				' variants use the same lookup.
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " swings it over to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
			ElseIf n = 6 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " kicks it to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
			ElseIf n = 7 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " looking to send it to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
			ElseIf n = 8 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " over to " & mInGame(mWorking.Possession, mPossession.PassTarget).PlayerName
			ElseIf n = 9 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " shoots it to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
			ElseIf n = 10 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " delivers a pass to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
			ElseIf n = 11 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " holds and looks"
			ElseIf n = 12 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " dishes to " & mInGame(mWorking.Possession, mPossession.PassTarget).PlayerName
			ElseIf n = 13 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looking for " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
			ElseIf n = 14 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets ready to fire off a pass"
			ElseIf n = 15 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " dumps it off to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
			Else
				' Any draw above 15 lands here and repeats the n = 1 sentence, so that sentence
				' covers the rest of the 1 to 20 range.
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is looking to make a pass"
			End If
			
		ElseIf Situation = "PassDef" Then 
			' The ball handler is denied a shot by his defender; all variants name only
			' PlayerWithBall, and no momentum changes.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " to shoot...no, he can't get enough separation. Great hustle by the D!"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " wants the shot but can't lose his man"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is forced to look for a pass"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looks like he wanted that shot but couldn't get free"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is being smothered. What great ball pressure by his defender!"
			End If
			
		ElseIf Situation = "PassHt" Then 
			' Same pattern as PassDef, but the wording credits a height difference. The heights
			' are not checked here, so choosing this situation is up to the caller.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is trying to get a shot off but that height disadvantage is too much"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't seem to get a shot over his taller defender"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " wants to shoot but he's got a big hand in his face"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is having difficulty adjusting to his taller defender"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has to give it up, his defender is just too tall for him"
			End If
			
		ElseIf Situation = "PassWt" Then 
			' Weight-mismatch version of the pass-instead-of-shoot commentary; only the ball
			' handler is named.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is really getting shoved around by his defender"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " just can't match strength with his man"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is trying to back his man down but can't do it"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is giving up alot of weight in this matchup"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is forced to give it up, he just can't match size with his man"
			End If
			
		ElseIf Situation = "PassDoubled" Then 
			' Double-team version. Only the ball handler is named, and the second defender is not
			' read.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is swamped by the double team and can't get a shot off"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't seem to get a shot with the double team on him"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " struggling to put up a shot with the double team on him"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is really bothered by the double team"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has to give it up, the double team shut him down"
			End If
			
		ElseIf Situation = "ShotNormal" Then 
			' Neutral shot attempt. Only the ball handler is named, and the result of the shot is
			' written by a later call such as Made2, Made3, Missed or Blocked.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts up a shot"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " takes a shot"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts up a shot"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " lets one go"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " shoots"
			End If
			
		ElseIf Situation = "ShotDef" Then 
			' Shot attempt whose wording blames weak defense; the defender's slot is not read, so
			' no defender is named.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has got a lot of space to put one up"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " easily puts one up over his lazy defender"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is poorly guarded...and he's going to take it"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets great separation and puts one up"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " fires a shot and his defender doesn't even raise an arm"
			End If
			
		ElseIf Situation = "ShotHt" Then 
			' Shot attempt worded for a height advantage for the shooter, the mirror of PassHt.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " exploits the height advantage and puts up a shot"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is tempted to take advantage of this height mismatch"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " shoots easily over his shorter defender"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s man has no chance of stopping this shot"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " uses the height mismatch to his advantage and puts up a shot"
			End If
			
		ElseIf Situation = "ShotWt" Then 
			' Shot attempt worded for a strength advantage in the post, the mirror of PassWt.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is having his way with his man down low"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " out muscles his defender and puts up a shot"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is enjoying a big weight size advantage over his man"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looks to shoot - he's a beast in the post tonight!"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets little resistance from his smaller defender on this shot"
			End If
			
		ElseIf Situation = "ShotOpen" Then 
			' Open-shot wording. The fourth variant says the shooter's man left to double-team,
			' which this method does not check.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is wide open and puts up a shot"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " with no defender and he's going to shoot"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " left alone and puts up a shot"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s man went to double and he's got a wide open look"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is wide open and shoots"
			End If
			
		ElseIf Situation = "DriveNormal" Then 
			' A first draw of 10 is never used directly. A second draw of 1 to 9 picks an ordinary
			' line, and only a second 10 leads to a third draw from 10 to 14 for the flashy lines.
			' For example, draws of 10, 10 and 12 give the ankle-breaking crossover line, while
			' draws of 10 and 4 give "attempts to drive to the basket".
			If n = 10 Then
				n = RandomRange(1, 10)
				If n = 10 Then n = RandomRange(10, 14)
			End If
			' Variants 1 to 9 are the common drive descriptions. Variants 10 to 13 and the Else
			' are reachable only through the double-10 path above.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is looking to take his man to the basket"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is getting ready to make his move off the dribble"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts it on the floor"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " attempts to drive to the basket"
			ElseIf n = 5 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is trying to go to the hole"
			ElseIf n = 6 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a nice crossover"
			ElseIf n = 7 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " shows some fancy dribbling and is going to the rim"
			ElseIf n = 8 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " works the defense with some nice ball handling"
			ElseIf n = 9 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is going to attack the rim"
			ElseIf n = 10 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " just shook the defense with a nasty cross"
			ElseIf n = 11 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " went behind the back and left the defense stunned"
			ElseIf n = 12 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " might have just broken the defender's ankle with that crossover"
			ElseIf n = 13 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " just put on a dribbling clinic and is going to the hole"
			Else
				' Reached by a third draw of 14, or by any other value outside 1 to 13.
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts a beautiful move on the defense"
			End If
			
		ElseIf Situation = "Dribble" Then 
			' Ball handler keeps the ball without passing or shooting; five neutral variants and
			' no state change.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " keeps his dribble"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is setting up a play"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts it on the floor"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes a couple of dribbles"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " still with the ball"
			End If
			
		ElseIf Situation = "PassOK" Then 
			' Completed pass. PlayerWithBall must already be the receiver, since every variant
			' names that slot.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>The pass is taken by " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " catches the pass"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives the pass"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with the ball"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " gets a pass"
			End If
			
		ElseIf Situation = "PassHelp" Then 
			' Pass after a drive drew help defense. PotentialAssistBy is the driver and passer,
			' and PlayerWithBall is the receiver. The second variant names only the passer and the
			' third only the receiver.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " draws the help and makes a nice pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " drives, sees the help coming....finds the open man and hits him "
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives a sweet pass"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " draws an extra defender and kicks it to " & mInGame(mWorking.Possession, mWorking. _
				PlayerWithBall).PlayerName
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " with the drive and the dish to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
			End If
			
		ElseIf Situation = "Made3" Then 
			' Momentum for a made three is chosen by its own draw. A draw of 25 or less gives the
			' possessing team 3, anything higher gives 2; for example, a draw of 25 gives 3 and 26
			' gives 2. It is applied before the sentence is written.
			If RandomRange(1, 100) <= 25 Then
				ChangeMomentum(mWorking.Possession, 3)
			Else
				ChangeMomentum(mWorking.Possession, 2)
			End If
			' Variants 1 to 19 are read straight from the first 1 to 20 draw, and the Else handles
			' the remaining value with a second draw.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " knocks it down for three!"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts it through from downtown!"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot hits nothing but the bottom of the net!"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts it through from downtown!"
			ElseIf n = 5 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " drills the trifecta!"
			ElseIf n = 6 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " from way downtown....BANG!"
			ElseIf n = 7 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sticks it from deep for three!"
			ElseIf n = 8 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sinks the triple try!"
			ElseIf n = 9 Then 
				sGamePBP = sGamePBP & "<br>There's a three pointer for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
			ElseIf n = 10 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " shows off his range and hits the three"
			ElseIf n = 11 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sinks the long one"
			ElseIf n = 12 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rattles home the three ball"
			ElseIf n = 13 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a beautiful looking three pointer"
			ElseIf n = 14 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " fills it up from long range"
			ElseIf n = 15 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " drains the triple"
			ElseIf n = 16 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " buries it from behind the arc!"
			ElseIf n = 17 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " drops in a triple off the glass! Oh My!"
			ElseIf n = 18 Then 
				' This is the same sentence the Else branch usually produces, so it can come from
				' two paths.
				sGamePBP = sGamePBP & "<br>SWISH! It's good for three!"
			ElseIf n = 19 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " hits a three ball from DEEP!"
			Else
				' Fresh 1 to 20 draw. Only a 1 gives the bank-shot question, and every other value
				' falls back to the SWISH line, which makes the bank line rare.
				n = RandomRange(1, 20)
				If n = 1 Then
					sGamePBP = sGamePBP & "<br>Did " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " call the bank on that triple?"
				Else
					sGamePBP = sGamePBP & "<br>SWISH! It's good for three!"
				End If
			End If
			
		ElseIf Situation = "Made2" Then 
			' Position 16 is also the value the fast-break branches below assign. Here it selects
			' layup and dunk wording instead of the general made-shot list. It also decides how
			' momentum is awarded, because this path sets n from its own draws and not from the
			' first draw.
			If mWorking.BallPosition = 16 Then
				' A dunk preference of exactly 0 never gives dunk wording. The team gets 1
				' momentum and n is redrawn.
				If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk = 0 Then
					ChangeMomentum(mWorking.Possession, 1)
					n = RandomRange(1, 20)
					' A 1 in this new 1 to 20 draw maps to variant 5, the reverse layup, and
					' anything else maps to an ordinary layup from 1 to 4. This makes variant 5
					' reachable only for players with zero dunk preference.
					If n = 1 Then
						n = 5
					Else
						n = RandomRange(1, 4)
					End If
				Else
					' Rating_PrefDunk works as a percentage threshold. With a rating of 30, a draw
					' from 1 to 30 gives a dunk line (n from 6 to 9) and 3 momentum, and a draw
					' from 31 to 100 gives a layup line (n from 1 to 4) and 1 momentum.
					If RandomRange(1, 100) <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk Then
						n = RandomRange(6, 9)
						ChangeMomentum(mWorking.Possession, 3)
					Else
						n = RandomRange(1, 4)
						ChangeMomentum(mWorking.Possession, 1)
					End If
				End If
				' Inner ladder: 1 to 4 are layups, 5 is the reverse layup, 6 to 8 are named dunks,
				' and the Else (normally 9) is the unnamed SLAM DUNK line.
				If n = 1 Then
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " lays it in for an easy bucket"
				ElseIf n = 2 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " finishes with the soft touch around the rim"
				ElseIf n = 3 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a beautiful finger roll there for the bucket"
				ElseIf n = 4 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with the soft kiss off the square for two"
				ElseIf n = 5 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a gorgeous reverse layup there"
				ElseIf n = 6 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " throws down a monster dunk!!!"
				ElseIf n = 7 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sends it down with a strong jam!!!"
				ElseIf n = 8 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " flushes it home with a huge dunk!!!"
				Else
					sGamePBP = sGamePBP & "<br>SLAM DUNK!!!"
				End If
			Else
				' Made two away from position 16: always 1 momentum, and the sentence comes from
				' the first 1 to 20 draw without redrawing.
				ChangeMomentum(mWorking.Possession, 1)
				If n = 1 Then
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits the shot"
				ElseIf n = 2 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rattles one home"
				ElseIf n = 3 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot hits nothing but the bottom of the net"
				ElseIf n = 4 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " knocks the shot down"
				ElseIf n = 5 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits the deuce"
				ElseIf n = 6 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a great looking bucket there"
				ElseIf n = 7 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits a tough shot in traffic"
				ElseIf n = 8 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " with the kiss off the glass!"
				ElseIf n = 9 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " fills it up"
				ElseIf n = 10 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " drains the bucket"
				ElseIf n = 11 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " scores. How in the world did he get that one to fall?"
				ElseIf n = 12 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " buries the J"
				ElseIf n = 13 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot is good"
				ElseIf n = 14 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & "'s shot hits the iron, bounces up and in!"
				ElseIf n = 15 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a textbook jumper"
				ElseIf n = 16 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets it to fall"
				ElseIf n = 17 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " got a great look there and knocked it down"
				ElseIf n = 18 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " made it look easy there"
				ElseIf n = 19 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " playing some sweet string music tonight"
				Else
					' Variant 20 and any other value outside 1 to 19 give a generic line that
					' names no player.
					sGamePBP = sGamePBP & "<br>It's Good!"
				End If
				
			End If
			
		ElseIf Situation = "Missed" Then 
			' Missed shot with twenty variants and no momentum change; only the shooter in
			' PlayerWithBall is named, and some variants name nobody.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " missed that one"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " missed that one badly"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot is off the iron"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>BRICK!"
			ElseIf n = 5 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't find the mark"
			ElseIf n = 6 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " comes up short"
			ElseIf n = 7 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot rattles in and out"
			ElseIf n = 8 Then 
				sGamePBP = sGamePBP & "<br>The shot is off the mark"
			ElseIf n = 9 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " had a good look but couldn't convert"
			ElseIf n = 10 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot is off the glass and bounces away"
			ElseIf n = 11 Then 
				sGamePBP = sGamePBP & "<br>The shot rattles out"
			ElseIf n = 12 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " was a little too strong on that one"
			ElseIf n = 13 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot hits the iron and bounces off"
			ElseIf n = 14 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " clangs one off the rim"
			ElseIf n = 15 Then 
				sGamePBP = sGamePBP & "<br>No good. That one barely grazed the rim"
			ElseIf n = 16 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't get the shot to fall"
			ElseIf n = 17 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " didn't get a real good look at that one"
			ElseIf n = 18 Then 
				sGamePBP = sGamePBP & "<br>I bet " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " wishes he could have that one back"
			ElseIf n = 19 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a good look but can't get it to fall"
			Else
				sGamePBP = sGamePBP & "<br>It's off the mark!"
			End If
			
		ElseIf Situation = "Blocked" Then 
			' A block gives the defending team 2 momentum, more than a steal or a forced
			' violation. The blocker is slot intDefender.
			ChangeMomentum(mWorking.Defenders, 2)
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).PlayerName & " with the block!"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " got a piece of that shot!"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>The shot is rejected by " & mInGame(mWorking.Defenders, intDefender).PlayerName
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>What a fantastic block by " & mInGame(mWorking.Defenders, intDefender).PlayerName & "!"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender).LastName & " says get that stuff outta here!"
			End If
			
		ElseIf Situation = "Blocked2" Then 
			' Same sentences and the same 2 momentum as Blocked, but the blocker is slot
			' intDefender2. The caller picks Blocked or Blocked2 according to which defender made
			' the block.
			ChangeMomentum(mWorking.Defenders, 2)
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender2).PlayerName & " with the block!"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender2).LastName & " got a piece of that shot!"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>The shot is rejected by " & mInGame(mWorking.Defenders, intDefender2).PlayerName
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>What a fantastic block by " & mInGame(mWorking.Defenders, intDefender2).PlayerName & "!"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Defenders, intDefender2).LastName & " says get that stuff outta here!"
			End If
			
		ElseIf Situation = "DefRebound" Then 
			' The rebounder is named from mWorking.Possession and PlayerWithBall. For a defensive
			' rebound, possession must therefore already have been switched to the rebounding team
			' before this call.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " pulls down the board"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " grabs the defensive rebound"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rebounds the ball"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " grabs the board"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " comes away with the rebound"
			End If
			
		ElseIf Situation = "OffRebound" Then 
			' Offensive rebound. Possession stays with the shooting team, and PlayerWithBall must
			' already be the rebounder.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " pulls down the board"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " grabs the offensive rebound"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rebounds the ball"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " grabs the board"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " comes away with an offensive rebound"
			End If
			
		ElseIf Situation = "TeamReb1" Then 
			' The three team-rebound cases write a fixed sentence with no player named. They never
			' read n, although the draw at the top has already been made.
			sGamePBP = sGamePBP & "<br>The ball is knocked out of bounds by the offense"
		ElseIf Situation = "TeamReb2" Then 
			sGamePBP = sGamePBP & "<br>The ball bounces out of bounds"
		ElseIf Situation = "TeamReb3" Then 
			sGamePBP = sGamePBP & "<br>The ball is knocked out of bounds by the defense"
		ElseIf Situation = "FBMake" Then 
			' Remaps n by dunk preference before the shared ladder. A rating below 2 turns 1 and 2
			' into 4 and 3 into 5, leaving only the layup lines (4 and 5). Any higher rating turns
			' 4 into 1 and 5 into 2, leaving only the dunk lines (1 to 3). For example, rating 0
			' with n = 3 becomes 5, an easy bucket with 1 momentum, while rating 50 with n = 4
			' becomes 1, a slam with 3 momentum.
			If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
				If n <= 2 Then
					n = 4
				ElseIf n = 3 Then 
					n = 5
				End If
			Else
				If n = 4 Then
					n = 1
				ElseIf n = 5 Then 
					n = 2
				End If
			End If
			' Set before the sentence is chosen, whichever variant runs, so later code that reads
			' BallPosition sees 16, the same value Made2 tests for its layup and dunk wording.
			mWorking.BallPosition = 16
			' Dunk variants (1 to 3) give 3 momentum and layup variants (4 and the Else) give 1.
			' The momentum therefore follows the remapped n, and through it the dunk preference.
			If n = 1 Then
				ChangeMomentum(mWorking.Possession, 3)
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " slams it home on the fast break!"
			ElseIf n = 2 Then 
				ChangeMomentum(mWorking.Possession, 3)
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a thunderous dunk on the break!!"
			ElseIf n = 3 Then 
				ChangeMomentum(mWorking.Possession, 3)
				sGamePBP = sGamePBP & "<br>WOW! What a jam on the break by " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
			ElseIf n = 4 Then 
				ChangeMomentum(mWorking.Possession, 1)
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " lays one in on the break"
			Else
				ChangeMomentum(mWorking.Possession, 1)
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " with an easy bucket on the fast break"
			End If
			' When FoulOnPlay is set, a second sentence is appended after the basket line, blaming
			' slot intBack on the defending team. Its foul total is read at call time, so it
			' includes this foul only if the caller has already updated mInGameStats.
			If mWorking.FoulOnPlay Then
				sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul<br>That is foul number "
				sGamePBP = sGamePBP & mInGameStats(mWorking.Defenders, intBack).Fouls & " on him"
			End If
			
			
		ElseIf Situation = "FBMiss" Then 
			' Missed fast break: the same dunk-preference remap and the same position 16 as
			' FBMake, but no momentum change for either side.
			If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
				If n <= 2 Then
					n = 4
				ElseIf n = 3 Then 
					n = 5
				End If
			Else
				If n = 4 Then
					n = 1
				ElseIf n = 5 Then 
					n = 2
				End If
			End If
			' Set before the text, as in FBMake, so a missed break still leaves the ball at
			' position 16.
			mWorking.BallPosition = 16
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the breakaway dunk!!"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " goes for a dunk on the break but misses!"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>Oh My! I can't believe " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " missed the wide open dunk on the break!"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>How embarassing, " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " had a wide open layup on the break and choked!"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " blows a breakaway layup!"
			End If
			' Same trailing foul sentence as FBMake, using slot intBack and its current foul
			' total.
			If mWorking.FoulOnPlay Then
				sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul<br>That is foul number "
				sGamePBP = sGamePBP & mInGameStats(mWorking.Defenders, intBack).Fouls & " on him"
			End If
			
		ElseIf Situation = "FBMakewPass" Then 
			' Fast-break score after a pass. The remap is the same as FBMake, PotentialAssistBy is
			' the passer and PlayerWithBall the finisher, and dunk variants give 3 momentum while
			' layup variants give 1.
			If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
				If n <= 2 Then
					n = 4
				ElseIf n = 3 Then 
					n = 5
				End If
			Else
				If n = 4 Then
					n = 1
				ElseIf n = 5 Then 
					n = 2
				End If
			End If
			' Position is set to 16 before any variant runs, as in the other fast-break branches.
			mWorking.BallPosition = 16
			If n = 1 Then
				ChangeMomentum(mWorking.Possession, 3)
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " pushes it up to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " who throws down a jam!"
			ElseIf n = 2 Then 
				ChangeMomentum(mWorking.Possession, 3)
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " passes to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " who slams it down on the break"
			ElseIf n = 3 Then 
				ChangeMomentum(mWorking.Possession, 3)
				sGamePBP = sGamePBP & "<br>WOW!! A sweet alley-oop pass by " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " to " & mInGame(mWorking.Possession, mWorking. _
				PlayerWithBall).LastName & " for a jam on the break!"
			ElseIf n = 4 Then 
				ChangeMomentum(mWorking.Possession, 1)
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets a great pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " and lays it in on the break"
			Else
				ChangeMomentum(mWorking.Possession, 1)
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " lobs it ahead to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " who scores on the break"
			End If
			' The trailing foul sentence is added after the assisted basket when FoulOnPlay is
			' set.
			If mWorking.FoulOnPlay Then
				sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul<br>That is foul number "
				sGamePBP = sGamePBP & mInGameStats(mWorking.Defenders, intBack).Fouls & " on him"
			End If
			
		ElseIf Situation = "FBMisswPass" Then 
			' Missed fast break after a pass: the same remap and the same position 16, with no
			' momentum change. The passer and finisher come from PotentialAssistBy and
			' PlayerWithBall.
			If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
				If n <= 2 Then
					n = 4
				ElseIf n = 3 Then 
					n = 5
				End If
			Else
				If n = 4 Then
					n = 1
				ElseIf n = 5 Then 
					n = 2
				End If
			End If
			mWorking.BallPosition = 16
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " lobs it ahead to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " but he misses the easy score!"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " passes to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " who chokes on a wide open dunk!"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>WOW!! A sweet alley-oop pass by " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " to " & mInGame(mWorking.Possession, mWorking. _
				PlayerWithBall).LastName & " but he bricks the jam!!"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets a great pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " but can't convert on the layup!"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " pushes it up to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " who misses the layup on the break!"
			End If
			' The foul sentence is appended even though the shot missed, using slot intBack and
			' its current foul total.
			If mWorking.FoulOnPlay Then
				sGamePBP = sGamePBP & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul<br>That is foul number "
				sGamePBP = sGamePBP & mInGameStats(mWorking.Defenders, intBack).Fouls & " on him"
			End If
			
		ElseIf Situation = "PassStop" Then 
			' Ball positions 1, 6, 7, 10, 11, 14 and 15 get kicked-ball wording and a possible
			' shot-clock reset. Every other position gets out-of-bounds deflection wording with no
			' clock change.
			If mWorking.BallPosition = 1 Or mWorking.BallPosition = 6 Or mWorking.BallPosition = 7 Or mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Or mWorking.BallPosition = 14 Or mWorking.BallPosition = 15 Then
				If n = 1 Then
					sGamePBP = sGamePBP & "<br>The pass intended for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " was kicked by his defender."
				ElseIf n = 2 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & "'s pass is kicked by the defense - it may be illegal but still effective at stopping the pass!"
				ElseIf n = 3 Then 
					sGamePBP = sGamePBP & "<br>The pass is stopped but it was off the defender's foot - a kicked ball"
				ElseIf n = 4 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass is off the defender's foot and whistled dead"
				Else
					sGamePBP = sGamePBP & "<br>The pass is knocked away...but the ref calls a kicked ball"
				End If
				' After a kick the shot clock is raised to 20 but never above the game time left.
				' With minutes remaining it becomes 20; with no minutes left and 25 seconds
				' remaining it also becomes 20; with no minutes and 12 seconds remaining it
				' becomes 12. A shot clock already at 20 or more is left unchanged.
				If mWorking.ShotClock < 20 Then
					If mWorking.Minutes > 0 Then
						mWorking.ShotClock = 20
					ElseIf mWorking.Seconds >= 20 Then 
						mWorking.ShotClock = 20
					Else
						mWorking.ShotClock = mWorking.Seconds
					End If
				End If
			Else
				' Deflected out of bounds at any other position: text only, with no change to the
				' shot clock or possession here.
				If n = 1 Then
					sGamePBP = sGamePBP & "<br>The pass intended for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " was knocked out of bounds"
				ElseIf n = 2 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " has his pass deflected out of bounds"
				ElseIf n = 3 Then 
					sGamePBP = sGamePBP & "<br>The pass goes out of bounds but the ref says it was last touched by the defense"
				ElseIf n = 4 Then 
					sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " was deflected out of bounds"
				Else
					sGamePBP = sGamePBP & "<br>The pass was deflected out of bounds"
				End If
			End If
			
		ElseIf Situation = "BallUpH" Then 
			' Faster version of BallUp for pushing the ball; the ball handler is named in every
			' variant.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " brings the ball up"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " pushes the ball"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " quickly heads upcourt"
			ElseIf n = 4 Then 
				' These last two variants place vbCrLf between the <br> tag and the name, so the
				' raw text has a line break there as well as the tag.
				sGamePBP = sGamePBP & "<br>" & vbCrLf & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " in a hurry"
			Else
				sGamePBP = sGamePBP & "<br>" & vbCrLf & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " advances it quickly"
			End If
			
		ElseIf Situation = "HeaveMiss" Then 
			' Failed long-range heave; only the shooter is named, and neither team's momentum
			' changes.
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " launches one.....but it's no good"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " heaves one at the buzzer but it's way off"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts up a desperation shot but misses"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets it off before the horn and just misses"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " from very deep but he can't connect"
			End If
			
		ElseIf Situation = "HeaveMake" Then 
			' A made heave gives the possessing team 5 momentum, the largest amount passed to
			' ChangeMomentum anywhere in this method, and it is applied before the sentence is
			' chosen.
			ChangeMomentum(mWorking.Possession, 5)
			If n = 1 Then
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " launches one.....IT'S GOOD!!!!"
			ElseIf n = 2 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " heaves one at the buzzer AND NAILS IT FROM WAY DOWNTOWN!!!"
			ElseIf n = 3 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts up a desperation shot AND HE DRAINS IT!!!"
			ElseIf n = 4 Then 
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets it off before the horn AND SCORES!!!!"
			Else
				sGamePBP = sGamePBP & "<br>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a prayer and it's answered! I CAN'T BELIEVE IT!!!"
			End If
			
		End If
		
		
	End Sub
	
End Class
