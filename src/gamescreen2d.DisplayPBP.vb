Imports System.Configuration
Imports ElectricUI
Imports System.Media
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports Steamworks

Partial Public Class gamescreen2d
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' Narrates one game event named by Situation. It picks text by a random roll, may shift
    ''' momentum and play crowd, whistle or shot sounds, appends the sentence to sGamePBP, may add a
    ''' game clock entry through DisplayGC, and finally pushes the captions to the page. It never
    ''' changes the score or possession. The score shown is whatever the caller has already set, so
    ''' scoring must happen before the call. Situation is only read, so passing it ByRef has no
    ''' effect on the caller.
    ''' </summary>
    Private Sub DisplayPBP(ByRef Situation As String)
        ' Write any Play-By-Play desctiptions for ongoing game situations here
        ' Please be sure to add in a Game Clock entry as well for major events
        ' Major Events = pretty much anythign with the refs blowing a whistle or a highlight shot that scored

        Dim PRoll As Integer
        ' The roll range sets how many variants a situation can pick from. Made2, Made3, Missed
        ' and PassNormal roll 1 to 20, DriveNormal 1 to 10, and every other situation 1 to 5. Each
        ' branch ends with a "greater than" catch-all, so a roll above its last numbered line
        ' still gets text. New variants for a situation are only picked if its range here is
        ' widened too. Fast-break remaps and the DriveNormal reroll assume the 1-to-5 and 1-to-10
        ' ranges.
        If Situation = "Made2" Or Situation = "Made3" Or Situation = "Missed" Or Situation = "PassNormal" Then PRoll = RandomRange(1, 20) Else If Situation = "DriveNormal" Then PRoll = RandomRange(1, 10) Else PRoll = RandomRange(1, 5)
        ' sPBPRadio is the short board caption, sPBPRadio2 the full-width banner holding the
        ' story, and sPBPStory the sentence for the log. All start empty, so a Situation that
        ' matches no branch blanks both captions at the end and adds nothing to the log.
        Dim sPBPRadio As String = ""
        ' The banner is filled only after a branch has settled its sentence, because it embeds
        ' sPBPStory. Building it any earlier would put an empty or half-built story on screen.
        Dim sPBPRadio2 As String = ""
        ' Of these three strings, only sPBPStory is appended to sGamePBP. Fixed caption wording
        ' such as "wins the jump" or "brings it up" therefore never reaches the running log.
        Dim sPBPStory As String = ""

        ' ************* STRINGS FOR PLAYS WHERE THERE IS NO DEFENDER INVOLVED
        If Situation = "JumpBall" Then
            ' The jump is taken by slot 5 of each team, and the first variant has slot 1 receiving
            ' the tip. The winning side is whatever mWorking.Possession already holds, so the tip
            ' must be decided before this call.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, 5).LastName & " tips the ball back to " & mInGame(mWorking.Possession, 1).LastName & " for " & mTeam(mWorking.Possession).SchoolName
            ' Rolls 2 and 4 name the slot-5 jumper by PlayerName, while roll 1 uses LastName. The
            ' same player can be announced in either form, depending only on the roll.
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, 5).PlayerName & " wins the jump for " & mTeam(mWorking.Possession).SchoolName
            ' Roll 3 reads only team data. So does the catch-all below, so those two variants name
            ' no player and do not read mInGame at all.
            If PRoll = 3 Then sPBPStory = mTeam(mWorking.Possession).SchoolName & " wins the jump ball"
            ' mWorking.Defenders is used as the losing side's index for the other jumper.
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, 5).PlayerName & " outjumps " & mInGame(mWorking.Defenders, 5).PlayerName & " to win the tip off"
            ' With the 1-to-5 roll, only a 5 reaches this catch-all. It is therefore exactly as
            ' likely as each numbered line above it, one chance in five.
            If PRoll > 4 Then sPBPStory = "The ball goes up...and " & mTeam(mWorking.Possession).SchoolName & " gets control of the ball"
            ' PrimeColor is stored as an OLE colour integer in blue-green-red byte order. FromOle
            ' turns it into a Color and ToHtml into a CSS value; 255 (&H0000FF) becomes "#FF0000",
            ' red. The img src is unquoted, so LogoPath must not contain a space or ">" or the tag
            ' ends early. The same holds for every logo tag below.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mTeam(mWorking.Possession).SchoolName & " wins the jump </div>"
            ' The banner repeats the caption's team colour and logo. It replaces the fixed "wins
            ' the jump" wording with the rolled sentence, so the two can read quite differently
            ' for the same tip.
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            ' Each entry is prefixed with <br>, so the log starts with a blank line. sGamePBP only
            ' grows; nothing in this method trims or resets it.
            sGamePBP = sGamePBP & "<br>" & sPBPStory

        ElseIf Situation = "Inbound" Then
            ' Inbound and BallUp play the chant sound but change no momentum and add no game clock
            ' entry.
            PlayGameSound("chant")
            ' PlayerWithBall must already name the player receiving the inbound pass.
            If PRoll = 1 Then sPBPStory = "The ball Is inbounded To " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ' Roll 2 names the receiver by PlayerName, while roll 4 below reads LastName of the
            ' same slot. Both read the team in Possession, so Possession must already be the
            ' inbounding side.
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " gets the inbounds pass"
            ' Roll 3 reads only the school name. It is the one Inbound variant that does not
            ' depend on PlayerWithBall being set.
            If PRoll = 3 Then sPBPStory = mTeam(mWorking.Possession).SchoolName & " inbounds the ball"
            If PRoll = 4 Then sPBPStory = "The ball Is passed in to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " takes the inbounds pass"
            ' The caption joins FirstName and LastName instead of using PlayerName. Its wording
            ' stays the same whichever roll picked the story, and it always reads the
            ' PlayerWithBall slot, even on roll 3.
            sPBPRadio = "<div Class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> Ball inbounded to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " </div>"
            ' Caption and banner both take the colours of Possession, because that team is the one
            ' receiving the inbound pass.
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            ' The log entry is appended after the banner is built, and both read the same final
            ' sPBPStory. Banner and log therefore always carry the same sentence for this branch.
            sGamePBP = sGamePBP & "<br>" & sPBPStory

        ElseIf Situation = "BallUp" Then
            ' Sounds are triggered at the start of a branch, before any text is chosen or written
            ' to the page. The audio therefore starts ahead of the caption change made at the end
            ' of the method.
            PlayGameSound("chant")
            ' Reads only the offense. Bringing the ball up is never logged to the game clock.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " brings the ball over half court"
            ' Rolls 1, 2 and 5 use PlayerName, and rolls 3 and 4 use LastName. All five read only
            ' the offense's ball handler; no defender slot is touched in BallUp.
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " dribbles the ball over half court"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " brings it across the timeline"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " dribbles it up to the top of the key"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " advances the ball past midcourt"
            ' The caption is fixed "brings it up" text built from the full name. Only the banner
            ' varies with the roll.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " brings it up </div>"
            ' The banner takes the offense's colours here, the same team as the caption.
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory

        ElseIf Situation = "Outlet" Then
            ' Outlet text treats PotentialAssistBy as the passer and PlayerWithBall as the
            ' receiver, so the ball must already have moved when this is called.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " sends the outlet pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ' Roll 2 mixes name forms, LastName for the passer and PlayerName for the receiver.
            ' Each form is read separately from its own slot.
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " outlets the ball to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " passes it over to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ' Roll 4 reverses the sentence order and names the receiver first. The slot roles are
            ' kept: PlayerWithBall receives and PotentialAssistBy passes.
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives the outlet pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " sends the outlet pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ' The caption shortens the passer to LastName and gives the receiver's full name. Both
            ' PotentialAssistBy and PlayerWithBall are therefore read on every Outlet call,
            ' whatever the roll.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " outlets to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            ' Outlet changes no momentum and plays no sound. Appending the sentence is its last
            ' step before the shared display code at the end.
            sGamePBP = sGamePBP & "<br>" & sPBPStory

        ElseIf Situation = "PressPass" Then
            ' Same passer and receiver roles as Outlet. Neither adds a game clock entry, so
            ' ordinary passes appear only in the running log.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " sends the pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ' Roll 2 reads the passer's LastName and the receiver's PlayerName, the same mix as
            ' Outlet roll 2 but with "passes the ball to".
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " passes the ball to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " passes it over to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            ' As in Outlet roll 4, the receiver comes first in the sentence while the slot roles
            ' stay the same.
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " sends the pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ' Only the words "passes to" set this caption apart from the Outlet one. Colours, logo
            ' and name layout are identical, so a change to one layout is not picked up by the
            ' other.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " passes to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            ' PressPass changes no momentum and plays no sound, the same as Outlet.
            sGamePBP = sGamePBP & "<br>" & sPBPStory

        ElseIf Situation = "DribbleStolen" Then
            ' A steal gives the defense one point of momentum.
            ChangeMomentum(mWorking.Defenders, 1)
            ' The crowd sound depends on which team index is defending. Index 0 gets a cheer and
            ' any other index an "ohh". Every steal, violation and block uses this rule.
            If mWorking.Defenders = 0 Then PlayGameSound("cheer") Else PlayGameSound("ohh")
            ' intDefender is not set here. The caller must point it at the stealing defender's
            ' slot before the call.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Defenders, intDefender).LastName & " rips the ball from " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & "!"
            ' Roll 2 names only the defender. It is the one steal variant that does not read the
            ' ball handler.
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Defenders, intDefender).PlayerName & " steals the dribble!"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Defenders, intDefender).LastName & " makes a great defensive play and takes the ball from " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "!"
            ' Roll 4 puts the ball handler first in the sentence. The defender's name is still
            ' read from the Defenders side using intDefender.
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has the ball stripped by " & mInGame(mWorking.Defenders, intDefender).PlayerName & "!"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Defenders, intDefender).LastName & " steals the ball from " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "!"
            ' From here the caption and banner switch to the defense's colours and logo, because
            ' the stealing team is the subject. The player is read with the pair (Defenders,
            ' intDefender).
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " steals the dribble </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & sPBPStory & "</div>"
            ' The steal reaches the running log before the game clock entry below is added. Both
            ' records come from the same call and see the same mWorking values.
            sGamePBP = sGamePBP & "<br>" & sPBPStory
            ' A game clock entry is built from the time as minutes plus zero-padded seconds (4 and
            ' 7 give "4:07"), the logo, the text, and the score in away-home order. The score is
            ' read now, so it reflects only changes made before this call.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">", mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " steals ball (" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " turnover)", mWorking.ScoreAway & " - " & mWorking.ScoreHome)

        ElseIf Situation = "PassStolen" Then
            ' Momentum and the crowd sound follow the same rule as DribbleStolen. Only the blamed
            ' player and the wording differ.
            ChangeMomentum(mWorking.Defenders, 1)
            If mWorking.Defenders = 0 Then PlayGameSound("cheer") Else PlayGameSound("ohh")
            ' The turnover is charged to PotentialAssistBy, the passer, not to PlayerWithBall.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Defenders, intDefender).LastName & " steals the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & "!"
            ' Roll 2 names only the defender, and so does the catch-all. Those two variants do not
            ' read PotentialAssistBy.
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Defenders, intDefender).PlayerName & " intercepts the pass!"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Defenders, intDefender).PlayerName & " steps in and picks off the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "!"
            ' The possessive is built by appending "'s" to LastName. A name that already ends in s
            ' is shown with the same suffix added.
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass was stolen by " & mInGame(mWorking.Defenders, intDefender).LastName & "!"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Defenders, intDefender).PlayerName & " picks off the bad pass!"
            ' The caption reads "steals the pass" in the defense's colours. It has the same layout
            ' as the DribbleStolen caption with different wording.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " steals the pass </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & sPBPStory & "</div>"
            ' The running log gets the rolled sentence, while the game clock entry below always
            ' uses the fixed "steals pass" wording.
            sGamePBP = sGamePBP & "<br>" & sPBPStory
            ' The log also names the passer as the player who turned it over.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">", mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " steals pass (" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " turnover)", mWorking.ScoreAway & " - " & mWorking.ScoreHome)

        ElseIf Situation = "TenSeconds" Then
            ' #imgref holds the referee signal image. Each whistle situation overwrites it, and
            ' nothing here clears it afterwards.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/10sec.png'>", False)
            ' The whistle plays here, after the image swap and before the momentum change and the
            ' crowd reaction. The calls are made in the order whistle, then cheer or ohh.
            PlayGameSound("whistle")
            ' A violation on the offense gives the defense one point of momentum, the same as a
            ' steal.
            ChangeMomentum(mWorking.Defenders, 1)
            If mWorking.Defenders = 0 Then PlayGameSound("cheer") Else PlayGameSound("ohh")
            ' Rolls 1 and 5 give the same sentence. With the 1-to-5 roll, this wording is picked
            ' two times in five, twice as often as each of the other three.
            If PRoll = 1 Then sPBPStory = "The referee calls a ten second violation!"
            If PRoll = 2 Then sPBPStory = mTeam(mWorking.Defenders).SchoolName & " forces a ten second violation!"
            If PRoll = 3 Then sPBPStory = mTeam(mWorking.Possession).SchoolName & " is whistled for a ten second violation!"
            ' Roll 4 words the call as a backcourt violation. The caption and the game clock entry
            ' still say ten second violation whatever the roll.
            If PRoll = 4 Then sPBPStory = mTeam(mWorking.Possession).SchoolName & " is whistled for a backcourt violation!"
            If PRoll > 4 Then sPBPStory = "The referee calls a ten second violation!"
            ' This caption and banner use a plain black label rather than a team colour.
            sPBPRadio = "<div class='ui large black label'>Ten Second violation </div>"
            ' Unlike the team-coloured banners, this one carries no logo. Only the story text
            ' tells which team was called.
            sPBPRadio2 = "<div class='ui fluid black label' style='text-align:center; border: 2px solid #FFFFFF'> " & sPBPStory & "</div>"
            ' The story is logged before the game clock entry, the same order as every other
            ' branch that adds one.
            sGamePBP = sGamePBP & "<br>" & sPBPStory
            ' Logged under the offense's logo and the ball handler's name.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " ten second violation", mWorking.ScoreAway & " - " & mWorking.ScoreHome)

        ElseIf Situation = "BadPass" Then
            ' Uses the dead-ball turnover image. The log charges the turnover to
            ' PotentialAssistBy, the passer.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/deadball_to.png'>", False)
            ' The whistle plays after the image swap and before the defense's momentum gain. This
            ' is the same order as the other dead-ball turnovers.
            PlayGameSound("whistle")
            ChangeMomentum(mWorking.Defenders, 1)
            If mWorking.Defenders = 0 Then PlayGameSound("cheer") Else PlayGameSound("ohh")
            ' PotentialAssistBy is the passer and PlayerWithBall the intended receiver, the same
            ' roles as in Outlet.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " can't handle the pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName
            ' Roll 2 names the passer by PlayerName and the intended receiver by LastName.
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " throws a terrible pass over the head of " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ' Roll 3 names only the passer. The receiver is not read in this variant.
            If PRoll = 3 Then sPBPStory = "Whoa! That was a horrible pass out of bounds by " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " sails out of bounds"
            ' Roll 5 names nobody, so that variant reads no player slot at all.
            If PRoll > 4 Then sPBPStory = "That pass is in the seats, folks!"
            ' The caption blames the passer by full name, in the offense's colours, because the
            ' offense committed the turnover.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " throws the pass away </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
            ' The entry is logged under the offense's logo with no defender named, since nobody on
            ' the defense touched the ball.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " turnover", mWorking.ScoreAway & " - " & mWorking.ScoreHome)

        ElseIf Situation = "BadDribble" Then
            ' Uses the travel image, shared with BadShotDribble.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/travel.png'>", False)
            ' The sound and momentum order is the same as BadPass: whistle, then one momentum
            ' point for the defense, then the crowd reaction chosen by the defending index.
            PlayGameSound("whistle")
            ChangeMomentum(mWorking.Defenders, 1)
            If mWorking.Defenders = 0 Then PlayGameSound("cheer") Else PlayGameSound("ohh")
            ' Every variant blames PlayerWithBall, and the log records a plain turnover.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is whistled for traveling!"
            ' Rolls 1, 2, 4 and 5 use LastName; only roll 3 reads PlayerName.
            If PRoll = 2 Then sPBPStory = "Traveling violation called on " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " has been called for traveling!"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " took too many steps there!"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " traveled!"
            ' The caption says "turns it over" rather than naming the travel. The violation itself
            ' shows only in the image and the story.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " turns it over </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
            ' The game clock entry charges the turnover to PlayerWithBall under the offense's
            ' logo. Unlike the steal entries, it carries no defender name.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " turnover", mWorking.ScoreAway & " - " & mWorking.ScoreHome)

        ElseIf Situation = "BadShotDribble" Then
            ' Same signal, momentum and sound as BadDribble. Some variants mention a shot going
            ' in, but no score is touched here and the log records a turnover.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/travel.png'>", False)
            ' This repeats the BadDribble image, whistle, momentum and crowd steps line for line.
            ' A change to one branch is not picked up by the other.
            PlayGameSound("whistle")
            ChangeMomentum(mWorking.Defenders, 1)
            If mWorking.Defenders = 0 Then PlayGameSound("cheer") Else PlayGameSound("ohh")
            ' Roll 1 says the shot was missed, and roll 4 says it went in and was waived off. Both
            ' end as the same plain turnover in the game clock.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the shot...but there's a whistle. The ref says he traveled!"
            If PRoll = 2 Then sPBPStory = "The ref blows the whistle. He says " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " moved his pivot foot!"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & "'s shot goes up...but its not going to count - traveling has been called!"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts one in....NO! The ref is waiving off the basket and calling a travel."
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is called for a traveling violation!"
            ' The caption and the log wording match BadDribble exactly. The two situations can
            ' only be told apart by the story text.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " turns it over </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " turnover", mWorking.ScoreAway & " - " & mWorking.ScoreHome)

        ElseIf Situation = "HeldBall" Then
            ' The jump ball image is shown whichever team the arrow favours.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/jumpball.png'>", False)
            ' The whistle plays before the arrow test, so it sounds whichever way the held ball
            ' goes.
            PlayGameSound("whistle")
            ' Momentum and the crowd reaction go to the defense only when the possession arrow
            ' points to them, that is, when the held ball costs the offense the ball. An arrow for
            ' the offense changes nothing.
            If mWorking.PossessionArrow = mWorking.Defenders Then
                ' With the arrow to the defense, the defense gains one point, the same as a steal.
                ' For example, with Possession 0, Defenders 1 and PossessionArrow 1, team 1 gets
                ' +1 and "ohh" plays, because the defending index is not 0.
                ChangeMomentum(mWorking.Defenders, 1)
                If mWorking.Defenders = 0 Then PlayGameSound("cheer") Else PlayGameSound("ohh")
            End If

            ' Rolls 1 and 4 name no player. Rolls 2, 3 and 5 read the offense's ball handler.
            If PRoll = 1 Then sPBPStory = "The ball is poked loose and there's a scramble. Looks like a held ball!"
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has it knocked loose. Players on the floor....held ball called!"
            ' Only roll 3 mentions the possession arrow by name; the others just call the held
            ' ball.
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " loses the handle and bodies are on the floor. Going to the possession arrow!"
            If PRoll = 4 Then sPBPStory = "The ball is on the floor and we've got a pile up. A held ball is called!"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " lost control and players are diving for it...going to be a held ball!"
            ' The caption colours follow the arrow: the offense's colours when the arrow is
            ' theirs, the defense's otherwise.
            If mWorking.Possession = mWorking.PossessionArrow Then
                ' This arm runs when PossessionArrow equals Possession, so the offense keeps the
                ' ball. Caption and banner use the offense's colours, and the log records a plain
                ' held ball with no turnover.
                sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> Held Ball - Possession Arrow To Offense</div>"
                sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
                ' The story is appended inside each arm rather than once after the If. Each arm
                ' keeps its own log and game clock steps, so a change must be made in both arms.
                sGamePBP = sGamePBP & "<br>" & sPBPStory
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " held ball", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            Else
                ' This arm runs whenever PossessionArrow differs from Possession. If the arrow
                ' matches neither team index, the momentum test above also fails, so this
                ' defense-coloured arm runs with no momentum change and no crowd sound.
                sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> Held Ball - Possession Arrow To Defense</div>"
                sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & sPBPStory & "</div>"
                ' The log gets the rolled sentence. The arrow outcome appears only in the caption
                ' and in the "turnover" wording of the entry below.
                sGamePBP = sGamePBP & "<br>" & sPBPStory
                ' Even when the defense gets the ball, this entry is logged under the offense's
                ' logo and ball handler, with "turnover" added.
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " held ball turnover", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            End If

        ElseIf Situation = "Foul" Then
            ' A defensive foul changes no momentum, unlike the offensive foul below.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/def_foul.png'>", False)
            ' Every foul branch plays the whistle before the crowd sound, so the whistle is always
            ' heard first.
            PlayGameSound("whistle")
            ' The crowd reaction is reversed from the turnover branches: a defense at index 0
            ' brings boos, any other index cheers.
            If mWorking.Defenders = 0 Then PlayGameSound("boo") Else PlayGameSound("cheer")
            ' The foul count is read from mInGameStats at this moment, so it shows the new total
            ' only if the caller has already added this foul.
            If PRoll = 1 Then sPBPStory = "FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " is whistled for the foul. That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            ' Rolls 1 to 4 read the foul count from mInGameStats with the same (Defenders,
            ' intDefender) pair used for the name. intDefender must point at the fouler in both
            ' arrays.
            If PRoll = 2 Then sPBPStory = "FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " commits the foul. That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            If PRoll = 3 Then sPBPStory = "FOUL! " & mInGame(mWorking.Defenders, intDefender).PlayerName & " is whistled for the foul. That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            If PRoll = 4 Then sPBPStory = "FOUL! " & mInGame(mWorking.Defenders, intDefender).PlayerName & " commits the foul. That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            ' Roll 5 is the only Foul sentence without the "FOUL!" prefix that rolls 1 to 4 carry.
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Defenders, intDefender).LastName & " is going to be charged with that foul. That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            ' Both captions take the fouling team's colours and logo.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " is called for a foul (" & mInGameStats(mWorking.Defenders, intDefender).Fouls & ") </div>"
            ' The banner wraps whichever of the five sentences was rolled, in the fouling team's
            ' colours.
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
            ' The game clock entry says "personal foul" with the full name and no count. The foul
            ' number appears only in the story and the caption.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">", mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " personal foul", mWorking.ScoreAway & " - " & mWorking.ScoreHome)

        ElseIf Situation = "And1" Then
            ' Same as the Foul expert above EXCEPT it uses the AND 1 icon
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/and1.png'>", False)
            ' Same whistle and crowd rule as Foul, and no momentum change.
            PlayGameSound("whistle")
            If mWorking.Defenders = 0 Then PlayGameSound("boo") Else PlayGameSound("cheer")
            ' For example, if the caller has already raised Fouls to 3, this reads "That is foul
            ' number 3 on him". If it has not, the previous total is shown.
            If PRoll = 1 Then sPBPStory = "FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " is whistled for the foul. That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            If PRoll = 2 Then sPBPStory = "FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " commits the foul. That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            If PRoll = 3 Then sPBPStory = "FOUL! " & mInGame(mWorking.Defenders, intDefender).PlayerName & " is whistled for the foul. That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            If PRoll = 4 Then sPBPStory = "FOUL! " & mInGame(mWorking.Defenders, intDefender).PlayerName & " commits the foul. That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            ' Unlike Foul, roll 5 here keeps the "FOUL!" prefix, so every And1 sentence starts
            ' with it.
            If PRoll > 4 Then sPBPStory = "FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " is going to be charged with that foul. That is foul number " & mInGameStats(mWorking.Defenders, intDefender).Fouls & " on him"
            ' The caption shows the foul count in brackets and says nothing of the basket. The
            ' made shot has to be narrated by a separate call.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " is called for a foul (" & mInGameStats(mWorking.Defenders, intDefender).Fouls & ") </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & sPBPStory & "</div>"
            ' Only the foul sentence is appended here; the And1 branch adds no scoring text of its
            ' own.
            sGamePBP = sGamePBP & "<br>" & sPBPStory
            ' As with Foul, this entry records only the foul, under the defense's logo.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">", mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " personal foul", mWorking.ScoreAway & " - " & mWorking.ScoreHome)

        ElseIf Situation = "OffFoul" Then
            ' The offensive foul image is set first, and the momentum point and the whistle
            ' follow.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/off_foul.png'>", False)
            ' An offensive foul gives the defense one point of momentum.
            ChangeMomentum(mWorking.Defenders, 1)
            ' Here the whistle comes after ChangeMomentum, the reverse of the turnover branches.
            ' Both calls still happen before any text is built.
            PlayGameSound("whistle")
            ' A defense at index 0 cheers; any other index boos.
            If mWorking.Defenders = 0 Then PlayGameSound("cheer") Else PlayGameSound("boo")
            ' The foul count is read from the offense side using PlayerWithBall, the ball handler
            ' who is charged with the foul.
            If PRoll = 1 Then sPBPStory = "FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is whistled for the offensive foul! That is foul number " & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " on him"
            ' The charge is drawn by intDefender, but the foul and its count belong to the ball
            ' handler.
            If PRoll = 2 Then sPBPStory = "FOUL! " & mInGame(mWorking.Defenders, intDefender).LastName & " draws the charge! That is foul number " & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " on " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ' Rolls 3 and 4 use PlayerName; rolls 1, 2 and 5 use LastName.
            If PRoll = 3 Then sPBPStory = "FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is whistled for the charge! That is foul number " & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " on him"
            If PRoll = 4 Then sPBPStory = "FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " commits the offensive foul! That is foul number " & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " on him"
            If PRoll > 4 Then sPBPStory = "FOUL! " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is called for a charge! That is foul number " & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & " on him"
            ' The captions use the offense's colours, since the foul is on their player.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is called for a charge (" & mInGameStats(mWorking.Possession, mWorking.PlayerWithBall).Fouls & ") </div>"
            ' The banner uses the offense's colours, matching the caption. This is the reverse of
            ' Foul and And1, where the defense's colours are used.
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
            ' The game clock entry is logged under the offense's logo as "offensive foul". The
            ' defender who drew the charge is not recorded there.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " offensive foul", mWorking.ScoreAway & " - " & mWorking.ScoreHome)

            ' *****************************
        ElseIf Situation = "Injury" Then
            ' All five rolls give the same sentence. There is no momentum change, sound or game
            ' clock entry.
            If PRoll = 1 Then sPBPStory = "There is an injury on the play!"
            If PRoll = 2 Then sPBPStory = "There is an injury on the play!"
            If PRoll = 3 Then sPBPStory = "There is an injury on the play!"
            If PRoll = 4 Then sPBPStory = "There is an injury on the play!"
            If PRoll > 4 Then sPBPStory = "There is an injury on the play!"
            ' The captions here are plain red labels with no team colour or logo.
            sPBPRadio = "<div class='ui large red label'> Injured Player </div>"
            ' Both the caption and this banner use the "large red" label without the fluid class
            ' or white border, so the banner has the caption's styling with the full sentence.
            sPBPRadio2 = "<div class='ui large red label'> " & sPBPStory & " </div>"
            ' Only the injury sentence is logged. No player is named anywhere in this branch, so
            ' which player was hurt is not recorded here.
            sGamePBP = sGamePBP & "<br>" & sPBPStory

            ' ************* STRINGS FOR PLAYS WHERE THE DEFENSE DOES NOTHING OR IS NOT COVERED
        ElseIf Situation = "PassNormal" Then
            ' Rolls 1 to 4 read only the ball handler, so they never touch mPossession.PassTarget.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is looking to make a pass"
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " surveys the defense"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " fires off a pass"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looks for an open man"
            ' Rolls 5 to 10, 12, 13 and 15 name mPossession.PassTarget, read from mPossession
            ' rather than mWorking. That target must be set before the call, while PlayerWithBall
            ' is still the passer.
            If PRoll = 5 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " swings it over to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            ' For example, with PlayerWithBall at slot 2 and PassTarget at 4, roll 6 reads "<slot
            ' 2 last name> kicks it to <slot 4 last name>". Both names come from the team in
            ' Possession.
            If PRoll = 6 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " kicks it to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            If PRoll = 7 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " looking to send it to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            If PRoll = 8 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " over to " & mInGame(mWorking.Possession, mPossession.PassTarget).PlayerName
            If PRoll = 9 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " shoots it to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            If PRoll = 10 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " delivers a pass to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            ' Rolls 11 and 14 read only the ball handler, like rolls 1 to 4. The other rolls from
            ' 5 to 15 also read PassTarget.
            If PRoll = 11 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " holds and looks"
            If PRoll = 12 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " dishes to " & mInGame(mWorking.Possession, mPossession.PassTarget).PlayerName
            If PRoll = 13 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looking for " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            If PRoll = 14 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets ready to fire off a pass"
            ' Worked odds: 16 to 20 give five chances in twenty for the catch-all, plus roll 1
            ' with the same words, so that sentence appears 6 times in 20.
            If PRoll = 15 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " dumps it off to " & mInGame(mWorking.Possession, mPossession.PassTarget).LastName
            ' Every roll of 16 or more lands here, so this line, the same wording as roll 1, comes
            ' up most often.
            If PRoll > 15 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is looking to make a pass"
            ' The caption says "makes a pass" for every roll, including the ones where the story
            ' only says he is looking.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes a pass </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            ' PassNormal changes no momentum and plays no sound; appending is its last step.
            sGamePBP = sGamePBP & "<br>" & sPBPStory

        ElseIf Situation = "PassDef" Then
            ' PassDef, PassHt, PassWt and PassDoubled narrate a shot that was not taken. None of
            ' them moves momentum, plays a sound or logs to the game clock.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " to shoot...no, he can't get enough separation. Great hustle by the D!"
            ' Rolls 2 and 3 use PlayerName; the others use LastName.
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " wants the shot but can't lose his man"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is forced to look for a pass"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looks like he wanted that shot but couldn't get free"
            ' The catch-all praises the defender without naming him, so no defender slot is read
            ' in PassDef.
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is being smothered. What great ball pressure by his defender!"
            ' PassDef, PassHt and PassWt share the "can't get his shot off" caption. Only
            ' PassDoubled has its own.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " can't get his shot off </div>"
            ' The banner uses the offense's colours even though the story credits the defense.
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
        ElseIf Situation = "PassHt" Then
            ' The height wording is fixed text. No height values are read here, so the caller
            ' alone decides when PassHt applies.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is trying to get a shot off but that height disadvantage is too much"
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't seem to get a shot over his taller defender"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " wants to shoot but he's got a big hand in his face"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is having difficulty adjusting to his taller defender"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has to give it up, his defender is just too tall for him"
            ' The caption is the shared "can't get his shot off" wording; only the banner carries
            ' the height text.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " can't get his shot off </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
        ElseIf Situation = "PassWt" Then
            ' As with PassHt, no weight value is read. The wording alone reflects the matchup the
            ' caller chose.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is really getting shoved around by his defender"
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " just can't match strength with his man"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is trying to back his man down but can't do it"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is giving up alot of weight in this matchup"
            ' Roll 5 and roll 3 are the only variants that say he gives the ball up or cannot back
            ' his man down.
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is forced to give it up, he just can't match size with his man"
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " can't get his shot off </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
        ElseIf Situation = "PassDoubled" Then
            ' Every PassDoubled sentence names only the ball handler; neither of the two defenders
            ' is read.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is swamped by the double team and can't get a shot off"
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't seem to get a shot with the double team on him"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " struggling to put up a shot with the double team on him"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is really bothered by the double team"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has to give it up, the double team shut him down"
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is double teamed </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            ' Like the other pass-refused branches, PassDoubled ends after appending, with no
            ' sound or game clock entry.
            sGamePBP = sGamePBP & "<br>" & sPBPStory

        ElseIf Situation = "ShotNormal" Then
            ' Shot situations only announce the attempt. No score, momentum, sound or game clock
            ' entry is touched.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts up a shot"
            ' Rolls 1 and 3 differ only in LastName versus PlayerName.
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " takes a shot"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts up a shot"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " lets one go"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " shoots"
            ' This caption is the plain "takes the shot" form. ShotDef, ShotHt, ShotWt and
            ' ShotOpen use the "open shot" form instead.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes the shot </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            ' A shot attempt is logged to the running log but not to the game clock. The make or
            ' miss entry comes from a later call.
            sGamePBP = sGamePBP & "<br>" & sPBPStory

        ElseIf Situation = "ShotDef" Then
            ' ShotDef narrates a loosely guarded shot, the reverse of PassDef. Its caption is the
            ' "open shot" text shared with ShotHt, ShotWt and ShotOpen.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " has got a lot of space to put one up"
            ' Roll 2 calls the defender lazy, but no defender slot is read in this branch.
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " easily puts one up over his lazy defender"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is poorly guarded...and he's going to take it"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets great separation and puts one up"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " fires a shot and his defender doesn't even raise an arm"
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes the open shot </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
        ElseIf Situation = "ShotHt" Then
            ' Like PassHt, no height is read here; the wording only reflects what the caller
            ' chose.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " exploits the height advantage and puts up a shot"
            ' Roll 2 says he is tempted rather than that he shoots, yet the caption still reports
            ' the open shot.
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is tempted to take advantage of this height mismatch"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " shoots easily over his shorter defender"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s man has no chance of stopping this shot"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " uses the height mismatch to his advantage and puts up a shot"
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes the open shot </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
        ElseIf Situation = "ShotWt" Then
            ' No weight is read. Roll 3 mentions a weight advantage purely as text.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is having his way with his man down low"
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " out muscles his defender and puts up a shot"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is enjoying a big weight size advantage over his man"
            ' Roll 4 is the only ShotWt line that names the post; the others describe the
            ' defender.
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " looks to shoot - he's a beast in the post tonight!"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets little resistance from his smaller defender on this shot"
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes the open shot </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
        ElseIf Situation = "ShotOpen" Then
            ' ShotOpen names no defender in any roll.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is wide open and puts up a shot"
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " with no defender and he's going to shoot"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " left alone and puts up a shot"
            ' Roll 4 says the defender left to double. This is narration only, and no defender
            ' slot is read.
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s man went to double and he's got a wide open look"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is wide open and shoots"
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes the open shot </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory

            ' ************* STRINGS FOR DRIVE PLAYS
        ElseIf Situation = "DriveNormal" Then
            ' Only a first roll of 10 can reach the flashy move lines. That 10 is thrown away and
            ' rolled again from 1 to 10.
            If PRoll = 10 Then
                PRoll = RandomRange(1, 10)
                ' A second 10 moves into 10 to 14, where 14 uses the catch-all line. A second roll
                ' of 1 to 9 falls back to a common line. So the flashy texts need two 10s in a
                ' row.
                If PRoll = 10 Then PRoll = RandomRange(10, 14)
            End If
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is looking to take his man to the basket"
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is getting ready to make his move off the dribble"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts it on the floor"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " attempts to drive to the basket"
            If PRoll = 5 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is trying to go to the hole"
            ' Rolls 6 to 8 already describe dribble moves, so fancy wording is not limited to the
            ' 10-to-14 tier.
            If PRoll = 6 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a nice crossover"
            If PRoll = 7 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " shows some fancy dribbling and is going to the rim"
            If PRoll = 8 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " works the defense with some nice ball handling"
            If PRoll = 9 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " is going to attack the rim"
            If PRoll = 10 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " just shook the defense with a nasty cross"
            If PRoll = 11 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " went behind the back and left the defense stunned"
            If PRoll = 12 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " might have just broken the defender's ankle with that crossover"
            If PRoll = 13 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " just put on a dribbling clinic and is going to the hole"
            ' Reached only when the second reroll gives 14.
            If PRoll > 13 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts a beautiful move on the defense"
            ' The caption is fixed "drives to the basket" text for every roll, including the
            ' flashy ones.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " drives to the basket </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            ' DriveNormal, like the other narration branches, adds no game clock entry and changes
            ' no momentum.
            sGamePBP = sGamePBP & "<br>" & sPBPStory

        ElseIf Situation = "Dribble" Then
            ' Narration only; nothing changes state.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " keeps his dribble"
            ' Dribble uses the plain 1-to-5 roll, and rolls 1 to 5 each have their own line.
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " is setting up a play"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts it on the floor"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " takes a couple of dribbles"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " still with the ball"
            ' The caption says "keeps his dribble", the same words as roll 1.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " keeps his dribble </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory

            ' ************* STRINGS FOR SUCCESSFUL PASS PLAYS
        ElseIf Situation = "PassOK" Then
            ' PlayerWithBall is already the receiver when this runs.
            If PRoll = 1 Then sPBPStory = "The pass is taken by " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ' Rolls 1, 2 and 4 use LastName; rolls 3 and 5 use PlayerName.
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " catches the pass"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives the pass"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with the ball"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " gets a pass"
            ' The caption "with the ball" names PlayerWithBall. If that slot is not updated before
            ' the call, the passer is shown instead of the receiver.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with the ball </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
        ElseIf Situation = "PassHelp" Then
            ' PotentialAssistBy is the player who drew the help and passed, and PlayerWithBall the
            ' receiver. The caption credits the receiver.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " draws the help and makes a nice pass to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ' Roll 2 names only the passer and says he hits the open man, so the receiver is not
            ' read.
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " drives, sees the help coming....finds the open man and hits him "
            ' Roll 3 names only the receiver, so PotentialAssistBy is not read in this variant.
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " receives a sweet pass"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " draws an extra defender and kicks it to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " with the drive and the dish to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ' The caption credits the receiver with "gets a great pass" for every roll, so
            ' PlayerWithBall is read on each call.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets a great pass </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            ' PassHelp changes no momentum, so the assist only pays off if the caller later
            ' reports a make.
            sGamePBP = sGamePBP & "<br>" & sPBPStory
            ' ************ STRINGS FOR ALL MADE SHOTS 

        ElseIf Situation = "Made3" Then
            ' Added 3pt surge
            ' 25% chance of 3 pts
            If RandomRange(1, 100) <= 25 Then
                ' The surge gives three momentum and a normal three gives two. Both are more than
                ' the one point a made two away from the rim gives.
                ChangeMomentum(mWorking.Possession, 3)
            Else
                ' A normal made three gives two points of momentum. With the 25-in-100 surge
                ' above, the expected gain is 0.25 × 3 + 0.75 × 2 = 2.25 points per made three.
                ChangeMomentum(mWorking.Possession, 2)
            End If

            ' Rolls 1 to 19 each have their own line.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " knocks it down for three!"
            ' The momentum roll and the text roll are independent, so any of these lines can
            ' follow either momentum amount.
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " puts it through from downtown!"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot hits nothing but the bottom of the net!"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts it through from downtown!"
            If PRoll = 5 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " drills the trifecta!"
            If PRoll = 6 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " from way downtown....BANG!"
            If PRoll = 7 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sticks it from deep for three!"
            If PRoll = 8 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sinks the triple try!"
            If PRoll = 9 Then sPBPStory = "There's a three pointer for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName
            If PRoll = 10 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " shows off his range and hits the three"
            If PRoll = 11 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sinks the long one"
            If PRoll = 12 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rattles home the three ball"
            If PRoll = 13 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a beautiful looking three pointer"
            If PRoll = 14 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " fills it up from long range"
            If PRoll = 15 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " drains the triple"
            If PRoll = 16 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " buries it from behind the arc!"
            ' Roll 17 describes a bank shot like the rare reroll line below, but it is an ordinary
            ' 1-in-20 pick.
            If PRoll = 17 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " drops in a triple off the glass! Oh My!"
            ' This same text is also the fallback for most rolls above 19.
            If PRoll = 18 Then sPBPStory = "SWISH! It's good for three!"
            ' Roll 19 is the last numbered line, so only a 20 reaches the reroll below.
            If PRoll = 19 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " hits a three ball from DEEP!"
            ' Rolls above 19 are rolled again from 1 to 20. A 1 gives the bank-shot line and every
            ' other value the "SWISH" line. This makes the bank line the rarest and "SWISH" the
            ' most common.
            If PRoll > 19 Then
                ' Worked odds: the bank line needs a 20 and then a 1, 1/20 × 1/20 = 1/400. SWISH
                ' gets roll 18 plus a 20 followed by 2 to 20, 1/20 + 19/400 = 39/400.
                PRoll = RandomRange(1, 20)
                If PRoll = 1 Then
                    sPBPStory = "Did " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " call the bank on that triple?"
                Else
                    sPBPStory = "SWISH! It's good for three!"
                End If
            End If
            ' The caption is the same for every variant: the full name and "hits a three pointer".
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits a three pointer </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
            ' A PotentialAssistBy of 0 means no assist. Any positive slot is named as the assister
            ' in the log.
            If mWorking.PotentialAssistBy > 0 Then
                ' Scoring entries wrap both the text and the score in <b>, which is how made
                ' baskets stand out in the game clock log.
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes three point jump shot (" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
            Else
                ' Without an assister, the text drops the bracket. The bold styling and the score
                ' column are the same as with an assist.
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes three point jump shot</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
            End If
        ElseIf Situation = "Made2" Then
            ' These flags are not local to this method, so they are cleared first. Outside the rim
            ' branch both stay False.
            bDunkMade = False
            ' Both flags are reset even when the shot is away from the rim, so a value from an
            ' earlier call never carries into this one.
            bLayupMade = False
            ' BallPosition 16 is the only spot where Made2 picks layup or dunk text. Every other
            ' position uses the jump shot lines and distance wording below.
            If mWorking.BallPosition = 16 Then
                ' check prefdunk rating
                If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk = 0 Then
                    ' A non-dunker at the rim always gains one momentum point, whichever layup
                    ' line is picked.
                    ChangeMomentum(mWorking.Possession, 1)
                    ' This replaces the 1-to-20 roll from the top. For a rating of 0 the odds are
                    ' 1/20 for the reverse layup and 19/80 for each plain layup line.
                    PRoll = RandomRange(1, 20)
                    ' The reverse layup is the rare pick. A fresh 1-to-20 roll of 1 selects it.
                    ' Anything else rerolls 1 to 4 for an ordinary layup.
                    If PRoll = 1 Then PRoll = 5 Else PRoll = RandomRange(1, 4)
                Else
                    ' If a dunker, roll to see if they hit a dunk
                    If RandomRange(1, 100) <= mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk Then
                        ' For example, a rating of 30 dunks when the 1-to-100 roll is 30 or less,
                        ' about 30 times in 100. A roll of 42 falls to the layup arm below.
                        PRoll = RandomRange(6, 9)
                        ' A dunk gives three points of momentum, the same as the made-three surge
                        ' and three times a layup.
                        ChangeMomentum(mWorking.Possession, 3)
                    Else
                        ' A dunker who misses the dunk roll gets a plain layup, 1 to 4. The
                        ' reverse layup, roll 5, can only be reached by a player rated 0.
                        PRoll = RandomRange(1, 4)
                        ' The layup arm reached by a missed dunk roll gives the same single point
                        ' as the rating-0 path.
                        ChangeMomentum(mWorking.Possession, 1)
                    End If
                End If
                ' Each arm sets the story, the flag and the short caption together, so all three
                ' stay consistent for the chosen shot.
                If PRoll = 1 Then
                    bLayupMade = True
                    sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " lays it in for an easy bucket"
                    sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                ElseIf PRoll = 2 Then
                    bLayupMade = True
                    sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " finishes with the soft touch around the rim"
                    sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                ElseIf PRoll = 3 Then
                    bLayupMade = True
                    sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a beautiful finger roll there for the bucket"
                    sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                ElseIf PRoll = 4 Then
                    bLayupMade = True
                    sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with the soft kiss off the square for two"
                    sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                ElseIf PRoll = 5 Then
                    bLayupMade = True
                    ' Roll 5 is reached only from the rating-0 path above.
                    sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a gorgeous reverse layup there"
                    sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                ElseIf PRoll = 6 Then
                    ' Rolls 6 to 9 come only from the dunk path, and each of them sets bDunkMade.
                    bDunkMade = True
                    sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " throws down a monster dunk!!!"
                    sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes a slam dunk </div>"
                ElseIf PRoll = 7 Then
                    bDunkMade = True
                    sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " sends it down with a strong jam!!!"
                    sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes a slam dunk </div>"
                ElseIf PRoll = 8 Then
                    bDunkMade = True
                    sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " flushes it home with a huge dunk!!!"
                    sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes a slam dunk </div>"
                Else
                    ' The Else covers roll 9 from the dunk range and any value outside 1 to 8. It
                    ' still counts as a dunk.
                    bDunkMade = True
                    sPBPStory = "SLAM DUNK!!!"
                    sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes a slam dunk </div>"
                End If
                ' The banner is built after the If chain so it carries whichever story was chosen.
                ' The short caption was already set inside each arm.
                sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
                ' The rim branch logs the story once, after the If chain, and then picks the game
                ' clock wording from the flag.
                sGamePBP = sGamePBP & "<br>" & sPBPStory
                ' The flag, not the roll, decides whether the log says dunk or layup. Setting the
                ' text without the matching flag would log the wrong shot type.
                If bDunkMade Then
                    ' The assist test uses the same greater-than-zero rule as Made3.
                    If mWorking.PotentialAssistBy > 0 Then
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes dunk (" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    Else
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes dunk</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    End If
                Else
                    If mWorking.PotentialAssistBy > 0 Then
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes layup (" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    Else
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes layup</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    End If
                End If
            Else
                ' Away from the rim, every made two moves momentum by one. The 1-to-20 roll from
                ' the top picks the text.
                ChangeMomentum(mWorking.Possession, 1)
                ' The jump shot text uses the 1-to-20 roll from the top of the method, unlike the
                ' rim branch, which rerolls.
                If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits the shot"
                If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rattles one home"
                If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot hits nothing but the bottom of the net"
                If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " knocks the shot down"
                If PRoll = 5 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits the deuce"
                If PRoll = 6 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a great looking bucket there"
                If PRoll = 7 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " hits a tough shot in traffic"
                If PRoll = 8 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " with the kiss off the glass!"
                If PRoll = 9 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " fills it up"
                If PRoll = 10 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " drains the bucket"
                ' Roll 11 is the only Made2 line that reads as a lucky make. Every line is equally
                ' likely.
                If PRoll = 11 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " scores. How in the world did he get that one to fall?"
                If PRoll = 12 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " buries the J"
                If PRoll = 13 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot is good"
                If PRoll = 14 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & "'s shot hits the iron, bounces up and in!"
                If PRoll = 15 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a textbook jumper"
                If PRoll = 16 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets it to fall"
                If PRoll = 17 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " got a great look there and knocked it down"
                If PRoll = 18 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " made it look easy there"
                ' Roll 19 is the last numbered line; only a 20 reaches the "It's Good!" line
                ' below.
                If PRoll = 19 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " playing some sweet string music tonight"
                ' Roll 20 and any higher value.
                If PRoll > 19 Then sPBPStory = "It's Good!"
                ' The caption "makes the shot" is used for every made two outside position 16.
                sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the shot </div>"
                sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
                sGamePBP = sGamePBP & "<br>" & sPBPStory
                ' With an assister the entry names both players. The distance comes from the same
                ' position tiers either way.
                If mWorking.PotentialAssistBy > 0 Then
                    ' Made two-pointer distances in the log come from BallPosition. Up to 9 reads
                    ' 16 to 20 feet. Positions 10, 11 and 14 read 12 to 15 feet. Positions 12, 13
                    ' and 15 read 5 to 10 feet. Any other position adds no game clock entry at
                    ' all.
                    If mWorking.BallPosition <= 9 Then
                        ' The distance is rolled fresh for each entry. Two shots from position 3
                        ' may log as 16 and 20 feet.
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes " & RandomRange(16, 20) & "-foot jump shot (" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    ElseIf mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Or mWorking.BallPosition = 14 Then
                        ' For example, BallPosition 11 with a distance roll of 13 logs "makes
                        ' 13-foot jump shot" with the assister in brackets.
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes " & RandomRange(12, 15) & "-foot jump shot (" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    ElseIf mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition = 15 Then
                        ' 5 to 10 feet is the shortest tier. Position 16 never reaches here,
                        ' because the rim branch above takes it first.
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes " & RandomRange(5, 10) & "-foot jump shot (" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    End If
                Else
                    ' Unlike Missed, this test has no three-point tier. A made two from positions
                    ' 1 to 5 therefore logs as a 16-to-20-foot jump shot.
                    If mWorking.BallPosition <= 9 Then
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes " & RandomRange(16, 20) & "-foot jump shot</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    ElseIf mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Or mWorking.BallPosition = 14 Then
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes " & RandomRange(12, 15) & "-foot jump shot</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    ElseIf mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition = 15 Then
                        ' As in the assisted case, a BallPosition outside all three tiers adds no
                        ' game clock entry.
                        DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes " & RandomRange(5, 10) & "-foot jump shot</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
                    End If
                End If
            End If

            ' ************ STRINGS FOR MISSED SHOTS

        ElseIf Situation = "Missed" Then
            ' A miss changes no momentum and plays no sound here.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " missed that one"
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " missed that one badly"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot is off the iron"
            ' Roll 4 names no player. Rolls 8, 11 and 15 and the catch-all also read no name.
            If PRoll = 4 Then sPBPStory = "BRICK!"
            If PRoll = 5 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't find the mark"
            If PRoll = 6 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " comes up short"
            If PRoll = 7 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot rattles in and out"
            If PRoll = 8 Then sPBPStory = "The shot is off the mark"
            If PRoll = 9 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " had a good look but couldn't convert"
            If PRoll = 10 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot is off the glass and bounces away"
            If PRoll = 11 Then sPBPStory = "The shot rattles out"
            If PRoll = 12 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " was a little too strong on that one"
            If PRoll = 13 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & "'s shot hits the iron and bounces off"
            If PRoll = 14 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " clangs one off the rim"
            If PRoll = 15 Then sPBPStory = "No good. That one barely grazed the rim"
            If PRoll = 16 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " can't get the shot to fall"
            If PRoll = 17 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " didn't get a real good look at that one"
            If PRoll = 18 Then sPBPStory = "I bet " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " wishes he could have that one back"
            If PRoll = 19 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a good look but can't get it to fall"
            ' Only a roll of 20 lands here, one time in 20.
            If PRoll > 19 Then sPBPStory = "It's off the mark!"
            ' The caption says "misses the shot" whatever the position; only the game clock entry
            ' varies with distance.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the shot </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
            ' Missed shots add a three-point tier, so the test order matters. Positions up to 5
            ' are threes and must be checked before the test for up to 9 catches them. Position 16
            ' and any unlisted value fall through to "at the rim".
            If mWorking.BallPosition <= 5 Then
                ' Three-point misses log no distance, while the jump shot tiers below roll a fresh
                ' distance, as in Made2.
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses three point shot", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            ElseIf mWorking.BallPosition <= 9 Then
                ' Positions 6 to 9 reach this tier, because 5 and below were taken by the
                ' three-point test.
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses " & RandomRange(16, 20) & "-foot jump shot", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            ElseIf mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Or mWorking.BallPosition = 14 Then
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses " & RandomRange(12, 15) & "-foot jump shot", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            ElseIf mWorking.BallPosition = 12 Or mWorking.BallPosition = 13 Or mWorking.BallPosition = 15 Then
                ' Positions 12, 13 and 15 log a 5-to-10-foot miss, the same range as the made
                ' tier.
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses " & RandomRange(5, 10) & "-foot jump shot", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            Else
                ' For example, BallPosition 16 skips every tier above and logs "misses shot at the
                ' rim". So does a position of 17 or more.
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses shot at the rim", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            End If
        ElseIf Situation = "Blocked" Then
            ' A block gives the defense two points of momentum, twice a steal.
            ChangeMomentum(mWorking.Defenders, 2)
            If mWorking.Defenders = 0 Then PlayGameSound("cheer") Else PlayGameSound("ohh")
            ' Rolls 1, 3 and 4 name the blocker by PlayerName; rolls 2 and 5 use LastName.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Defenders, intDefender).PlayerName & " with the block!"
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Defenders, intDefender).LastName & " got a piece of that shot!"
            If PRoll = 3 Then sPBPStory = "The shot is rejected by " & mInGame(mWorking.Defenders, intDefender).PlayerName
            If PRoll = 4 Then sPBPStory = "What a fantastic block by " & mInGame(mWorking.Defenders, intDefender).PlayerName & "!"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Defenders, intDefender).LastName & " says get that stuff outta here!"
            ' The caption and banner use the blocking team's colours, while the game clock entry
            ' below uses the shooter's logo.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " blocks the shot </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & sPBPStory & "</div>"
            ' The block sentence is logged once. The missed shot is recorded only in the game
            ' clock entry that follows.
            sGamePBP = sGamePBP & "<br>" & sPBPStory
            ' Logged as the shooter's miss with the blocker in brackets, under the offense's logo.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses shot (" & mInGame(mWorking.Defenders, intDefender).FirstName & " " & mInGame(mWorking.Defenders, intDefender).LastName & " blocks)", mWorking.ScoreAway & " - " & mWorking.ScoreHome)

        ElseIf Situation = "Blocked2" Then
            ' Same as Blocked, but intDefender2 is credited everywhere instead of intDefender.
            ChangeMomentum(mWorking.Defenders, 2)
            ' Everything except the defender index matches Blocked, so any text change has to be
            ' made in both branches.
            If mWorking.Defenders = 0 Then PlayGameSound("cheer") Else PlayGameSound("ohh")
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Defenders, intDefender2).PlayerName & " with the block!"
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Defenders, intDefender2).LastName & " got a piece of that shot!"
            If PRoll = 3 Then sPBPStory = "The shot is rejected by " & mInGame(mWorking.Defenders, intDefender2).PlayerName
            If PRoll = 4 Then sPBPStory = "What a fantastic block by " & mInGame(mWorking.Defenders, intDefender2).PlayerName & "!"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Defenders, intDefender2).LastName & " says get that stuff outta here!"
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intDefender2).FirstName & " " & mInGame(mWorking.Defenders, intDefender2).LastName & " blocks the shot </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
            ' The entry wording matches Blocked, with the blocker read through intDefender2.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses shot (" & mInGame(mWorking.Defenders, intDefender2).FirstName & " " & mInGame(mWorking.Defenders, intDefender2).LastName & " blocks)", mWorking.ScoreAway & " - " & mWorking.ScoreHome)

        ElseIf Situation = "DefRebound" Then
            ' Possession must already have changed: the rebounder is read from
            ' mWorking.Possession, not Defenders.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " pulls down the board"
            ' Rolls 1, 3 and 4 share wording with OffRebound; only rolls 2 and 5 say defensive.
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " grabs the defensive rebound"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rebounds the ball"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " grabs the board"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " comes away with the rebound"
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " grabs the rebound </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
            ' The entry is logged under the team now in Possession, the team that rebounded.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " defensive rebound", mWorking.ScoreAway & " - " & mWorking.ScoreHome)

        ElseIf Situation = "OffRebound" Then
            ' Same index roles as DefRebound, with the offense keeping possession.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " pulls down the board"
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " grabs the offensive rebound"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " rebounds the ball"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " grabs the board"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " comes away with an offensive rebound"
            ' Besides the game clock wording, this caption is the only fixed text that sets
            ' OffRebound apart from DefRebound.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " grabs the offensive rebound </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
            ' Rebounds are logged without bold, as they change no score.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " offensive rebound", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            ' ********** STRING FOR OUT OF BOUNDS

        ElseIf Situation = "TeamReb1" Then
            ' TeamReb1 to TeamReb3 use fixed text with no roll. The caption names
            ' mTeam(Possession) as the team getting the ball, so possession must already be set to
            ' the inbounding team.
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/deadball.png'>", False)
            ' The TeamReb branches play the whistle but change no momentum and add no game clock
            ' entry.
            PlayGameSound("whistle")
            ' The text is fixed, so the PRoll rolled at the top is not used in this branch.
            sPBPStory = "The ball is knocked out of bounds by the offense"
            ' For example, if Possession has already switched to team 1, the caption reads "Out of
            ' bounds - <team 1 school> ball" in team 1's colours.
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> Out of bounds - " & mTeam(mWorking.Possession).SchoolName & " ball </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
        ElseIf Situation = "TeamReb2" Then
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/deadball.png'>", False)
            PlayGameSound("whistle")
            ' This wording names neither team as the last to touch the ball.
            sPBPStory = "The ball bounces out of bounds"
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> Out of bounds - " & mTeam(mWorking.Possession).SchoolName & " ball </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
        ElseIf Situation = "TeamReb3" Then
            g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/deadball.png'>", False)
            PlayGameSound("whistle")
            ' The sentence blames the defense, while the caption still names mTeam(Possession) as
            ' the team with the ball.
            sPBPStory = "The ball is knocked out of bounds by the defense"
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> Out of bounds - " & mTeam(mWorking.Possession).SchoolName & " ball </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory

            ' *************** STRINGS FOR FAST BREAK MADE  

        ElseIf Situation = "FBMake" Then
            ' A rating of 1 also takes this path. Worked odds for a non-dunker: "lays one in" gets
            ' rolls 1, 2 and 4, three in five, and "easy bucket" gets 3 and 5, two in five.
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
                ' Non-dunkers are pushed onto layup text. Rolls 1 and 2 become 4 and roll 3
                ' becomes 5, so only rolls 4 and 5 are used. On the break a rating of 0 or 1
                ' counts as a non-dunker. In Made2 only a rating of exactly 0 does.
                If PRoll <= 2 Then PRoll = 4 Else If PRoll = 3 Then PRoll = 5 ' Can't dunk - push to a layup
            Else
                ' Dunkers are pushed onto dunk text. Roll 4 becomes 1 and roll 5 becomes 2, so
                ' only rolls 1 to 3 are used and a dunker never gets a layup line on the break.
                If PRoll = 4 Then PRoll = 1 ' Can dunk - count the layups as dunks
                ' Dunker odds after the remap: rolls 1 and 2 each two in five, roll 3 one in five.
                If PRoll = 5 Then PRoll = 2
            End If
            ' This writes shared state: after any fast-break situation mWorking.BallPosition is
            ' 16. Anything that reads it later sees a rim position, the same value Made2 treats as
            ' a layup or dunk spot.
            mWorking.BallPosition = 16
            ' Determine which type of fast break shot this is
            If PRoll = 1 Then
                ' Dunks on the break give three momentum and play the dunk sound. Layups give one
                ' and play the layup sound.
                ChangeMomentum(mWorking.Possession, 3)
                ' The dunk sound plays right after the momentum change. The page itself is only
                ' updated at the end of the method.
                PlayGameSound("dunk")
                sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " slams it home on the fast break!"
            ElseIf PRoll = 2 Then
                ChangeMomentum(mWorking.Possession, 3)
                PlayGameSound("dunk")
                sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a thunderous dunk on the break!!"
            ElseIf PRoll = 3 Then
                ChangeMomentum(mWorking.Possession, 3)
                PlayGameSound("dunk")
                sPBPStory = "WOW! What a jam on the break by " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName
            ElseIf PRoll = 4 Then
                ' The layup arms give one point of momentum, a third of what a dunk gives.
                ChangeMomentum(mWorking.Possession, 1)
                PlayGameSound("layup")
                sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " lays one in on the break"
            Else
                ChangeMomentum(mWorking.Possession, 1)
                PlayGameSound("layup")
                sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " with an easy bucket on the fast break"
            End If
            ' After the remap the roll is 1 to 5, so rolls up to 3 mean a dunk and 4 or 5 a layup.
            ' The same split picks both the caption and the game clock wording.
            If PRoll <= 3 Then
                ' Made fast-break entries here carry no assister; FBMakewPass is the branch that
                ' records one.
                sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " throws down a dunk </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes dunk</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
            Else
                sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes layup</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
            End If
            ' FoulOnPlay adds a second game clock entry, after the basket entry, so the log shows
            ' the score first and the foul second. The and1 image replaces whatever signal was
            ' shown.
            If mWorking.FoulOnPlay Then
                ' This replaces whatever referee image was shown before. With no foul on the play,
                ' #imgref is left as it was.
                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/and1.png'>", False)
                PlayGameSound("whistle")
                ' intBack names the fouling defender on the break and is read, not set, here. The
                ' foul count comes from mInGameStats as it stands now, so it includes this foul
                ' only if the caller has already added it.
                sPBPStory = sPBPStory & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul. That is foul number " & mInGameStats(mWorking.Defenders, intBack).Fouls & " on him"
                ' PSDoevents is called after the foul sentence is appended and before the short
                ' caption is rebuilt.
                PSDoevents()
                ' With a foul, sPBPRadio is overwritten and the short caption shows only the foul,
                ' in the defense's colours. The made shot then appears only in the banner and the
                ' log.
                sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " is called for a foul (" & mInGameStats(mWorking.Defenders, intBack).Fouls & ") </div>"
                ' For example, a made dunk with a foul logs "makes dunk" first and then "<fouler>
                ' personal foul". Both entries show the same score, read at this moment.
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">", mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " personal foul", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            End If
            ' This banner is built after the foul block, so with a foul on the play it carries
            ' both sentences, joined by <br>. It uses the offense's colours even though the short
            ' caption above has switched to the defense.
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            ' On a foul the story already holds an inner <br>, so this one log entry spans two
            ' lines.
            sGamePBP = sGamePBP & "<br>" & sPBPStory

        ElseIf Situation = "FBMiss" Then
            ' The miss sound plays before any foul whistle. A missed break changes no momentum.
            PlayGameSound("miss")
            ' The same remap appears in all four fast-break branches. Changing the dunk threshold
            ' means editing each copy.
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
                If PRoll <= 2 Then PRoll = 4 Else If PRoll = 3 Then PRoll = 5 ' Can't dunk - push to a layup
            Else
                If PRoll = 4 Then PRoll = 1 ' Can dunk - count the layups as dunks
                If PRoll = 5 Then PRoll = 2
            End If
            ' This is set before the text is chosen. The miss narration itself does not read
            ' BallPosition.
            mWorking.BallPosition = 16
            ' Determine which type of fast break shot this is
            If PRoll = 1 Then
                sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the breakaway dunk!!"
            ElseIf PRoll = 2 Then
                sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " goes for a dunk on the break but misses!"
            ElseIf PRoll = 3 Then
                sPBPStory = "Oh My! I can't believe " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " missed the wide open dunk on the break!"
            ElseIf PRoll = 4 Then
                ' Roll 4 is a layup line and is reached by non-dunkers from rolls 1, 2 and 4.
                sPBPStory = "How embarassing, " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " had a wide open layup on the break and choked!"
            Else
                sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " blows a breakaway layup!"
            End If
            ' Missed fast-break entries are not bold, because no score changed.
            If PRoll <= 3 Then
                sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the dunk </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses dunk", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            Else
                sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the layup </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses layup", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            End If
            ' The foul arm runs after the miss entry, so the log shows the miss before the foul.
            If mWorking.FoulOnPlay Then
                ' A missed break with a foul shows the plain defensive foul image, not and1.
                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/def_foul.png'>", False)
                PlayGameSound("whistle")
                sPBPStory = sPBPStory & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul. That is foul number " & mInGameStats(mWorking.Defenders, intBack).Fouls & " on him"
                PSDoevents()
                ' The short caption is overwritten with the foul in the defense's colours, the
                ' same as on a made break.
                sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " is called for a foul (" & mInGameStats(mWorking.Defenders, intBack).Fouls & ") </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">", mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " personal foul", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            End If
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            ' With a foul, this single log entry holds both the miss and the foul sentence.
            sGamePBP = sGamePBP & "<br>" & sPBPStory

        ElseIf Situation = "FBMakewPass" Then
            ' This branch always names PotentialAssistBy as the assister, with no test against 0,
            ' so the caller must supply a real passer slot.
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
                If PRoll <= 2 Then PRoll = 4 Else If PRoll = 3 Then PRoll = 5 ' Can't dunk - push to a layup
            Else
                If PRoll = 4 Then PRoll = 1 ' Can dunk - count the layups as dunks
                If PRoll = 5 Then PRoll = 2
            End If
            mWorking.BallPosition = 16
            ' Determine which type of fast break shot this is
            If PRoll = 1 Then
                ' The momentum and sound rules match FBMake; only the wording names the passer.
                ChangeMomentum(mWorking.Possession, 3)
                PlayGameSound("dunk")
                sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " pushes it up to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " who throws down a jam!"
            ElseIf PRoll = 2 Then
                ChangeMomentum(mWorking.Possession, 3)
                PlayGameSound("dunk")
                sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " passes to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " who slams it down on the break"
            ElseIf PRoll = 3 Then
                ChangeMomentum(mWorking.Possession, 3)
                PlayGameSound("dunk")
                ' Roll 3 is the alley-oop line. It is reachable only for players rated 2 or more,
                ' because non-dunkers have roll 3 remapped to 5.
                sPBPStory = "WOW!! A sweet alley-oop pass by " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " for a jam on the break!"
            ElseIf PRoll = 4 Then
                ChangeMomentum(mWorking.Possession, 1)
                PlayGameSound("layup")
                sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets a great pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " and lays it in on the break"
            Else
                ChangeMomentum(mWorking.Possession, 1)
                PlayGameSound("layup")
                sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " lobs it ahead to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " who scores on the break"
            End If
            If PRoll <= 3 Then
                sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " throws down a dunk </div>"
                ' Every made break with a pass logs the assist, unlike Made2 and Made3, which test
                ' PotentialAssistBy first.
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes dunk (" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
            Else
                sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes the layup </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", "<b>" & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes layup (" & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).FirstName & " " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " assists)</b>", "<b>" & mWorking.ScoreAway & " - " & mWorking.ScoreHome & "</b>")
            End If
            If mWorking.FoulOnPlay Then
                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/and1.png'>", False)
                PlayGameSound("whistle")
                sPBPStory = sPBPStory & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul. That is foul number " & mInGameStats(mWorking.Defenders, intBack).Fouls & " on him"
                PSDoevents()
                sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " is called for a foul (" & mInGameStats(mWorking.Defenders, intBack).Fouls & ") </div>"
                ' The foul entry follows the assisted basket entry and is logged under the
                ' defense's logo.
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">", mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " personal foul", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            End If
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory

        ElseIf Situation = "FBMisswPass" Then
            ' Same remap and roll split as FBMiss, with PotentialAssistBy named as the passer in
            ' every variant.
            PlayGameSound("miss")
            ' The miss sound plays before the remap and before any foul whistle, as in FBMiss.
            If mInGame(mWorking.Possession, mWorking.PlayerWithBall).Rating_PrefDunk < 2 Then
                If PRoll <= 2 Then PRoll = 4 Else If PRoll = 3 Then PRoll = 5 ' Can't dunk - push to a layup
            Else
                If PRoll = 4 Then PRoll = 1 ' Can dunk - count the layups as dunks
                If PRoll = 5 Then PRoll = 2
            End If
            mWorking.BallPosition = 16
            ' Determine which type of fast break shot this is
            If PRoll = 1 Then
                ' Roll 1 does not say dunk, but the split below logs it as a missed dunk because
                ' PRoll is 3 or less.
                sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " lobs it ahead to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " but he misses the easy score!"
            ElseIf PRoll = 2 Then
                sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " passes to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " who chokes on a wide open dunk!"
            ElseIf PRoll = 3 Then
                sPBPStory = "WOW!! A sweet alley-oop pass by " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " but he bricks the jam!!"
            ElseIf PRoll = 4 Then
                sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets a great pass from " & mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " but can't convert on the layup!"
            Else
                sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & " pushes it up to " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " who misses the layup on the break!"
            End If
            If PRoll <= 3 Then
                sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the dunk </div>"
                ' The assister is not named in the missed-break entries, only in the story text.
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses dunk", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            Else
                sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses the layup </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses layup", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            End If
            If mWorking.FoulOnPlay Then
                ' A missed shot with a foul uses the def_foul image, as in FBMiss.
                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/def_foul.png'>", False)
                PlayGameSound("whistle")
                sPBPStory = sPBPStory & "<br>FOUL! " & mInGame(mWorking.Defenders, intBack).LastName & " is whistled for the foul. That is foul number " & mInGameStats(mWorking.Defenders, intBack).Fouls & " on him"
                PSDoevents()
                sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " is called for a foul (" & mInGameStats(mWorking.Defenders, intBack).Fouls & ") </div>"
                DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & ">", mInGame(mWorking.Defenders, intBack).FirstName & " " & mInGame(mWorking.Defenders, intBack).LastName & " personal foul", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
            End If
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory

            ' ************ STRING FOR (KICKED) PASS STOPPED BY DEFENSE

        ElseIf Situation = "PassStop" Then
            ' Positions 1, 6, 7, 10, 11, 14 and 15 are treated as kicked-ball spots. Every other
            ' BallPosition, including 16, is narrated as a deflection out of bounds. The two paths
            ' differ in image, text, caption and shot clock handling, so moving a position between
            ' the sets changes all four.
            If mWorking.BallPosition = 1 Or mWorking.BallPosition = 6 Or mWorking.BallPosition = 7 Or mWorking.BallPosition = 10 Or mWorking.BallPosition = 11 Or mWorking.BallPosition = 14 Or mWorking.BallPosition = 15 Then
                ' For example, BallPosition 6 takes this kicked-ball path, while 8 takes the
                ' deflection path.
                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/kickedball.png'>", False)
                PlayGameSound("whistle")
                If PRoll = 1 Then sPBPStory = "The pass intended for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " was kicked by his defender."
                ' Rolls 2 and 4 name the passer from PotentialAssistBy; roll 1 names the intended
                ' receiver.
                If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & "'s pass is kicked by the defense - it may be illegal but still effective at stopping the pass!"
                If PRoll = 3 Then sPBPStory = "The pass is stopped but it was off the defender's foot - a kicked ball"
                If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass is off the defender's foot and whistled dead"
                If PRoll > 4 Then sPBPStory = "The pass is knocked away...but the ref calls a kicked ball"
                ' Only the kicked-ball path touches the shot clock. A pass deflected out of bounds
                ' leaves mWorking.ShotClock as it was.
                If mWorking.ShotClock < 20 Then
                    ' When the shot clock is below 20 it is raised, but never past the game clock
                    ' in the final minute. With minutes left it becomes 20. With under a minute it
                    ' becomes 20 only if at least 20 seconds remain, otherwise it takes the
                    ' remaining seconds. Example: at 0:12 with 8 on the shot clock it becomes 12.
                    ' At 1:05 with 8 it becomes 20. A shot clock already at 20 or more is not
                    ' touched.
                    If mWorking.Minutes > 0 Then mWorking.ShotClock = 20 Else If mWorking.Seconds >= 20 Then mWorking.ShotClock = 20 Else mWorking.ShotClock = mWorking.Seconds
                End If
                ' Neither path changes momentum, plays a crowd sound or adds a game clock entry.
                sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> Pass kicked by defense - dead ball </div>"
            Else
                ' A deflection out of bounds shows the dead-ball image instead of the kicked-ball
                ' one.
                g_webUI.html("#imgref", "<image src='app://html/images/gamescreen/deadball.png'>", False)
                PlayGameSound("whistle")
                If PRoll = 1 Then sPBPStory = "The pass intended for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " was knocked out of bounds"
                If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).PlayerName & " has his pass deflected out of bounds"
                ' Roll 3 names no player.
                If PRoll = 3 Then sPBPStory = "The pass goes out of bounds but the ref says it was last touched by the defense"
                If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PotentialAssistBy).LastName & "'s pass for " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " was deflected out of bounds"
                If PRoll > 4 Then sPBPStory = "The pass was deflected out of bounds"
                sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> Pass deflected out of bounds </div>"
            End If
            ' The banner takes the defense's colours on both paths, since they stopped the pass.
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory

        ElseIf Situation = "BallUpH" Then
            ' BallUpH plays no sound, unlike BallUp, and also adds no game clock entry.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " brings the ball up"
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " pushes the ball"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " quickly heads upcourt"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " in a hurry"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " advances it quickly"
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " brings it up </div>"
            ' The banner uses the defense's colours and logo, while the caption above uses the
            ' offense's.
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory

        ElseIf Situation = "HeaveMiss" Then
            ' A missed heave changes no momentum and plays no sound.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " launches one.....but it's no good"
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " heaves one at the buzzer but it's way off"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts up a desperation shot but misses"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets it off before the horn and just misses"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " from very deep but he can't connect"
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses heave attempt </div>"
            ' As in BallUpH, the banner takes the defense's colours while the caption takes the
            ' offense's.
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
            ' The missed heave is logged under the offense's logo with no distance.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " misses heave", mWorking.ScoreAway & " - " & mWorking.ScoreHome)

        ElseIf Situation = "HeaveMake" Then
            ' A made heave gives five momentum, the largest swing in this method. The score itself
            ' is not changed here.
            ChangeMomentum(mWorking.Possession, 5)
            ' The five-point swing is applied before the text is chosen, and it happens whether or
            ' not FastForward later skips redrawing the log.
            If PRoll = 1 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " launches one.....IT'S GOOD!!!!"
            If PRoll = 2 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " heaves one at the buzzer AND NAILS IT FROM WAY DOWNTOWN!!!"
            If PRoll = 3 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).PlayerName & " puts up a desperation shot AND HE DRAINS IT!!!"
            If PRoll = 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " gets it off before the horn AND SCORES!!!!"
            If PRoll > 4 Then sPBPStory = mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " with a prayer and it's answered! I CAN'T BELIEVE IT!!!"
            sPBPRadio = "<div class='ui label' style='background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Possession).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & "> " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes heave attempt </div>"
            sPBPRadio2 = "<div class='ui fluid label' style='text-align:center; border: 2px solid #FFFFFF; background-color:" & ColorTranslator.ToHtml(ColorTranslator.FromOle(mTeam(mWorking.Defenders).PrimeColor)) & "; color:white'>" & "<img style='height:20px; width:20px; margin-top:-4px' src=disk://graphics/logos/" & mTeam(mWorking.Defenders).LogoPath & "> " & sPBPStory & "</div>"
            sGamePBP = sGamePBP & "<br>" & sPBPStory
            ' Unlike made baskets, the heave entry is not bold.
            DisplayGC(mWorking.Minutes & ":" & Format(mWorking.Seconds, "00"), "<img style='height:20px; width:20px' src=disk://graphics/logos/" & mTeam(mWorking.Possession).LogoPath & ">", mInGame(mWorking.Possession, mWorking.PlayerWithBall).FirstName & " " & mInGame(mWorking.Possession, mWorking.PlayerWithBall).LastName & " makes heave", mWorking.ScoreAway & " - " & mWorking.ScoreHome)
        End If


        ' ******************************
        ' Display the play-by-play
        ' ******************************

        If Not FastForward Then
            ' Fast-forward skips rewriting the full log and scrolling it. The log text still grows
            ' in sGamePBP, so the whole backlog appears at the next normal update.
            g_webUI.html("#pbptxt", If(sGamePBP, ""), False)
            ' Calls the page function vbUpdateScroll after the log has been replaced, so the
            ' function sees the new content.
            g_webUI.executeJavaScript("vbUpdateScroll()")
        End If
        ' The captions are written even in fast-forward. If(x, "") passes an empty string when the
        ' value is Nothing.
        g_webUI.html("#screenwidepbp", If(sPBPRadio2, ""), False) ' Large width at top of screen
        ' This is written last, after the banner, so both captions change within the same call.
        g_webUI.html("#labpbp", If(sPBPRadio, ""), False) ' smaller version at top of board
    End Sub

End Class
