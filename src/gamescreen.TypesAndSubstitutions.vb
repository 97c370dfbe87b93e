' Builds the in-game screen for a basketball simulation, as part of the gamescreen page class. It
' defines value-type records for game state, players, teams and box-score stats, and renders one
' side's five on-floor players as HTML with energy bars and foul counts. It also handles page
' callbacks: the motivation target list, substitutions, option toggles, and leaving the game,
' which saves settings to SQLite and navigates away. It advances a tournament bracket after a
' result and flips the possession arrow. The methods share the class-level arrays mTeam, mPlayers,
' mInGame, mInGameStats and mWorking, indexed by side, where side 0 is checked against HomeControl
' and side 1 against VisitorControl.
Imports System.Data.SQLite
Imports ElectricUI
Imports ElectricUI.Au.DataAccess
Imports System.Timers

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground
    ''' <summary>
    ''' Live state of one game: clock, scores, fouls, timeouts, possession, flow flags, court
    ''' locations and lead-change tracking. Its array fields are Nothing until Initialize runs, so
    ''' Initialize must be called before any array is indexed.
    ''' </summary>
    Private Structure typGame
        Dim Half As Integer
        Dim Minutes As Integer
        Dim Seconds As Integer
        Dim HSeconds As Integer
        Dim ShotClock As Integer
        Dim SecondsOff As Integer
        Dim ScoreHome As Integer
        Dim ScoreAway As Integer
        Dim TeamFoulsHome As Integer
        Dim TeamFoulsAway As Integer
        Dim HomeFullTimeOuts As Integer
        Dim Home30sTimeOuts As Integer
        Dim AwayFullTimeOuts As Integer
        Dim Away30sTimeOuts As Integer
        Dim MediaTimeOut As Boolean
        Dim PossessionArrow As Integer
        Dim BonusHome As Boolean
        Dim BonusAway As Boolean
        Dim Momentum As Integer
        Dim HomeScore() As Integer
        Dim VisitorScore() As Integer
        Dim Possession As Integer
        Dim Defenders As Integer
        Dim BallPosition As Integer
        Dim PlayerWithBall As Integer
        Dim PotentialAssistBy As Integer
        Dim BasketScored As Boolean
        Dim IsEndOfGame As Boolean
        Dim IsStartOfGame As Boolean
        Dim IsInbounds As Boolean
        Dim IsDeadball As Boolean
        Dim IsTimeout As Boolean
        Dim IsNewPossession As Boolean
        Dim FoulOnPlay As Boolean
        Dim EndGameCalled As Boolean
        Dim TimeOffClock As Integer
        Dim OffenseLocation() As Integer
        Dim DefenseLocation() As Integer
        Dim DefenseLocation2() As Integer
        Dim HomeTech As Boolean
        Dim VisitorTech As Boolean
        Dim FastSim As Boolean
        Dim LeadChanges As Integer
        Dim Ties As Integer
        Dim LastTime As Integer
        Dim LastHome As Integer
        Dim LastAway As Integer
        ''' <summary>
        ''' ReDim sizes are upper bounds, so HomeScore(15) holds indices 0 through 15 and each
        ''' location array holds 0 through 16.
        ''' </summary>
        Public Sub Initialize()
            ReDim HomeScore(15)
            ReDim VisitorScore(15)
            ReDim OffenseLocation(16)
            ReDim DefenseLocation(16)
            ReDim DefenseLocation2(16)
        End Sub
    End Structure
    ''' <summary>
    ''' One player's identity, ratings, energy, injury and depth flags, and current defensive
    ''' matchup. Assigning a typPlayer copies its scalar fields, but both copies point to the same
    ''' awareness arrays, because arrays are reference types.
    ''' </summary>
    Private Structure typPlayer
        Dim PlayerID As Integer
        Dim PlayerName As String
        Dim FirstName As String
        Dim LastName As String
        Dim Experience As Integer
        Dim Position As Integer
        Dim JerseyNumber As Integer
        Dim DisplayHeight As String
        Dim Height As Integer
        Dim Weight As Integer
        Dim Consistency As Integer
        Dim Durability As Integer
        Dim Attitude As Integer
        Dim Rating_PrefDunk As Integer
        Dim Rating_PrefPost As Integer
        Dim Rating_PrefDrive As Integer
        Dim Rating_PrefJumper As Integer
        Dim Rating_PrefPerim As Integer
        Dim Rating_FGD As Integer
        Dim Rating_FGI As Integer
        Dim Rating_FGJ As Integer
        Dim Rating_FT As Integer
        Dim Rating_3PT As Integer
        Dim Rating_Scoring As Integer
        Dim Rating_Passing As Integer
        Dim Rating_Handling As Integer
        Dim Rating_OReb As Integer
        Dim Rating_DReb As Integer
        Dim Rating_Block As Integer
        Dim Rating_Steal As Integer
        Dim Rating_Defender As Integer
        Dim Rating_Discipline As Integer
        Dim Rating_DrawFoul As Integer
        Dim Rating_Endurance As Integer
        Dim Rating_IQ As Integer
        Dim Rating_Athletic As Integer
        Dim Rating_CurrentEnergy As Double
        Dim Rating_MaxHealth As Integer
        ''' <summary>
        ''' Allocated by Initialize with indices 0 through 10, so they stay Nothing until that runs.
        ''' </summary>
        Dim Rating_OffenseAware() As Integer
        Dim Rating_DefenseAware() As Integer
        Dim SubOut As Integer
        Dim InjuryID As Integer
        Dim DayInjured As Integer
        Dim TimeInjured As Integer
        Dim TotalInjury As Integer
        Dim Today As Integer
        Dim IsOutOfGame As Boolean
        Dim Ejected As Boolean
        Dim bBestOption As Boolean
        Dim DepthPG As Boolean
        Dim DepthSG As Boolean
        Dim DepthSF As Boolean
        Dim DepthPF As Boolean
        Dim DepthC As Boolean
        Dim Photo As String
        ''' <summary>
        ''' DefendedBy can differ from DefendedByOrig during play, and substitutions reset both
        ''' fields to the same value.
        ''' </summary>
        Dim DefendedBy As Integer
        Dim DefendedByOrig As Integer
        Dim Doubled As Integer
        Public Sub Initialize()
            ReDim Rating_OffenseAware(10)
            ReDim Rating_DefenseAware(10)
        End Sub
    End Structure
    ''' <summary>
    ''' One team's identity, colours, strategy settings, playbook, depth chart, lineup tracking and
    ''' running team totals. PrimeColor is a string holding an OLE colour number, which
    ''' UpdateOnFloor converts with CInt.
    ''' </summary>
    Private Structure typTeam
        Dim TeamID As Integer
        Dim Rank As Integer
        Dim SchoolName As String
        Dim MascotName As String
        Dim TeamAbbrev As String
        Dim Arena As String
        Dim Capacity As Long
        Dim Facilities As Integer
        Dim TeamWins As Integer
        Dim TeamLosses As Integer
        Dim NumPlayers As Integer
        Dim GameBonus As Integer
        Dim IntFoul As Integer
        Dim ShootThrees As Integer
        Dim LastShot As Integer
        Dim TwoForOne As Integer
        Dim PlayerCalled() As Integer
        Dim PlayCalled As Integer
        Dim TOFonScore As Integer
        Dim TO30onScore As Integer
        Dim NumPlays As Integer
        Dim PlayIDs() As Integer
        Dim PlaybookUse() As Integer
        Dim MotivatesUsed() As Integer
        Dim Depth_C1 As Integer
        Dim Depth_PF1 As Integer
        Dim Depth_SF1 As Integer
        Dim Depth_SG1 As Integer
        Dim Depth_PG1 As Integer
        Dim Depth_Bench() As Integer
        Dim PressOpt As Integer
        Dim TransOff As Integer
        Dim NormalOff As Integer
        Dim OffensiveSets() As Integer
        Dim DefensiveSets() As Integer
        Dim OffFocus As Integer
        Dim OffPace As Integer
        Dim LastDefense As Integer
        Dim OffSetInUse As Integer
        Dim DefSetInUse As Integer
        Dim PressSetInUse As Integer
        Dim PrimeColor As String
        Dim SecondColor As String
        Dim LogoPath As String
        Dim JerseyPath As String
        Dim NumberColor As String
        Dim SubMatrix(,) As Integer
        Dim TeamDefense As Integer
        Dim TeamOffense As Integer
        Dim PointsInPaint As Integer
        Dim SecondChancePoints As Integer
        Dim FastBreakPoints As Integer
        Dim BiggestLead As Integer
        Dim LineupCombo(,) As Integer
        Dim LineupStat(,) As Integer
        Dim LastTmOrb As Integer
        Dim LastTmTo As Integer
        Dim LastTmFGA As Integer
        Dim LastTmFGM As Integer
        Dim LastTmFTA As Integer
        Dim LastTmFTM As Integer
        Dim LastTm3PA As Integer
        Dim LastTm3PM As Integer
        Dim LastTmDrb As Integer
        ''' <summary>
        ''' SubMatrix is sized to 6 by 23 and LineupCombo and LineupStat to 501 columns. Any code
        ''' that indexes them must stay within these bounds.
        ''' </summary>
        Public Sub Initialize()
            ReDim PlayerCalled(2)
            ReDim PlayIDs(10)
            ReDim PlaybookUse(10)
            ReDim MotivatesUsed(3)
            ReDim Depth_Bench(10)
            ReDim OffensiveSets(10)
            ReDim DefensiveSets(10)
            ReDim SubMatrix(5, 22)
            ReDim LineupCombo(5, 500)
            ReDim LineupStat(22, 500)
        End Sub
    End Structure
    ''' <summary>
    ''' Box-score counters for one player. The shot-location arrays FGLocA and FGLocM hold attempts
    ''' and makes and need Initialize before use.
    ''' </summary>
    Private Structure typStats
        Dim PlayerID As Integer
        Dim PlayerName As String
        Dim SeasonID As Integer
        Dim GamesPlayedIn As Integer
        Dim GamesStarted As Integer
        Dim StartingPosition As Integer
        Dim SecondsPlayed As Integer
        Dim FGA As Integer
        Dim FGM As Integer
        Dim FTA As Integer
        Dim FTM As Integer
        Dim FGA3 As Integer
        Dim FGM3 As Integer
        Dim Points As Integer
        Dim Fouls As Integer
        Dim Assists As Integer
        Dim ORebs As Integer
        Dim DRebs As Integer
        Dim Steals As Integer
        Dim Blocks As Integer
        Dim Turnovers As Integer
        Dim FGLocA() As Integer
        Dim FGLocM() As Integer
        Dim Touches As Integer
        Dim OnFloor As Integer
        Dim OffFloor As Integer
        Dim DrivesFaced As Integer
        Dim DrivesStopped As Integer
        Dim ShotsFaced As Integer
        Dim PointsAllowed As Integer
        Dim TOForced As Integer
        Dim Charges As Integer
        Dim Techs As Integer
        Public Sub Initialize()
            ReDim FGLocA(16)
            ReDim FGLocM(16)
        End Sub
    End Structure
    ''' <summary>
    ''' Rebuilds the on-floor panel for one side and replaces the content of #subarea with it. Slots
    ''' 1 to 5 of mInGame and mInGameStats are shown as PG, SG, SF, PF and C at fixed screen
    ''' coordinates. The method must be re-run whenever a slot changes, as loadMakeSub does, because
    ''' nothing else refreshes the panel.
    ''' </summary>
    Private Sub UpdateOnFloor(ByVal iSide As Integer)
        Dim CourtImage As String
        Dim FloorHtml As String
        Dim JerseyImages(5) As String
        Dim RatingColor As String
        Dim PrimColor As String
        Dim EnergyColor As String
        Dim x As Integer
        Dim RatingPercent As Integer
        Dim EnergyBar(5) As String
        ' Converts the stored OLE colour number into an HTML colour string, used for the name
        ' strip behind each player.
        PrimColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(CInt(mTeam(iSide).PrimeColor)))
        'Update On the Floor Display
        For x = 1 To 5
            ' A jersey overlay is drawn only when the photo is the default one or lies under the
            ' "fac/" folder. Real photos get an empty jersey source so nothing covers them.
            If mInGame(iSide, x).Photo.Substring(0, 4) = "fac/" Or mInGame(iSide, x).Photo = "default.png" Then
                ' The team jersey image is used if its file exists, otherwise the generic FA.png.
                If fileExists(My.Application.Info.DirectoryPath & "/app/disk/graphics/players/jerseys/" & mTeam(iSide).LogoPath) = True Then
                    JerseyImages(x) = "disk://graphics/players/jerseys/" & mTeam(iSide).LogoPath
                Else
                    JerseyImages(x) = "disk://graphics/players/jerseys/FA.png"
                End If
            Else
                JerseyImages(x) = ""
            End If
            ' Energy is truncated to an integer and then stretched by AdjustEN. The bar width and
            ' colour both come from that stretched value.
            RatingPercent = Int(mInGame(iSide, x).Rating_CurrentEnergy)
            RatingPercent = AdjustEN(RatingPercent)
            ' Colour bands: 99 and up, 90 to 98, 70 to 89, 50 to 69, 30 to 49, and below 30 as
            ' red. For example, raw energy 95 becomes 85 and falls in the 70 to 89 band.
            If RatingPercent >= 99 Then
                EnergyColor = "#21BA45"
            ElseIf RatingPercent < 99 And RatingPercent >= 90 Then
                EnergyColor = "#66DA81"
            ElseIf RatingPercent < 90 And RatingPercent >= 70 Then
                EnergyColor = "#B4D95D"
            ElseIf RatingPercent < 70 And RatingPercent >= 50 Then
                EnergyColor = "#DDC928"
            ElseIf RatingPercent < 50 And RatingPercent >= 30 Then
                EnergyColor = "#EFBC72"
            Else
                EnergyColor = "#D95E5E"
            End If
            EnergyBar(x) = "<div class='meter' style='height:15px'>"
            ' RatingPercent is used directly as a CSS width percentage. AdjustEN keeps it between
            ' 1 and 100, so the bar never overflows or vanishes entirely.
            EnergyBar(x) &= "<span style='background-color: " & EnergyColor & "; width: " & RatingPercent & "%'></span>"
            EnergyBar(x) &= "</div>"
        Next x
        'Players
        CourtImage = "<img src='app://html/images/gamescreen/courtbg.png'>"
        'PG
        PrimColor = ColorTranslator.ToHtml(ColorTranslator.FromOle(CInt(mTeam(iSide).PrimeColor)))
        ' The court background image comes first so the five absolutely positioned player cards
        ' render on top of it.
        FloorHtml = CourtImage
        FloorHtml &= "<div style='position:fixed; left:158px; top:899px' id='onfloorpg'>"
        FloorHtml &= "<div class='image'>"
        FloorHtml &= "<div class='parent'>"
        FloorHtml &= "<div class='imgPhoto'>"
        FloorHtml &= "<image src='disk://graphics/players/" & mInGame(iSide, 1).Photo & "' style='max-width:88px; max-height:121px';>"
        FloorHtml &= "</div>"
        FloorHtml &= "<div class='imgJersey'>"
        FloorHtml &= "<image src='" & JerseyImages(1) & "' style='max-width:88px; max-height:121px'>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "<div style='background-color:" & PrimColor & "; width:155px; margin-top:-3px'>"
        FloorHtml &= "<label style='color:white'>#" & mInGame(iSide, 1).JerseyNumber & " " & mInGame(iSide, 1).LastName & " (PG)</label>"
        FloorHtml &= "<div style='height:5px'></div>"
        FloorHtml &= "<div class='ui two column grid' style='height:33px'>"
        FloorHtml &= "<div class='ui column'>"
        FloorHtml &= EnergyBar(1)
        FloorHtml &= "</div>"
        FloorHtml &= "<div class='ui column' style='margin-top:-4px'>"
        ' PF here is the player's personal-foul count from mInGameStats, not the power-forward
        ' slot.
        FloorHtml &= "<label style='color:white'><b>PF : " & mInGameStats(iSide, 1).Fouls & "</b></label>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        'SG
        FloorHtml &= "<div style='position:fixed; left:518px; top:897px' id='onfloorsg'>"
        FloorHtml &= "<div class='image'>"
        FloorHtml &= "<div class='parent'>"
        FloorHtml &= "<div class='imgPhoto'>"
        FloorHtml &= "<image src='disk://graphics/players/" & mInGame(iSide, 2).Photo & "' style='max-width:88px; max-height:121px';>"
        FloorHtml &= "</div>"
        FloorHtml &= "<div class='imgJersey'>"
        FloorHtml &= "<image src='" & JerseyImages(2) & "' style='max-width:88px; max-height:121px'>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "<div style='background-color:" & PrimColor & "; width:155px; margin-top:-3px'>"
        FloorHtml &= "<label style='color:white'>#" & mInGame(iSide, 2).JerseyNumber & " " & mInGame(iSide, 2).LastName & " (SG)</label>"
        FloorHtml &= "<div style='height:5px'></div>"
        FloorHtml &= "<div class='ui two column grid' style='height:33px'>"
        FloorHtml &= "<div class='ui column'>"
        FloorHtml &= EnergyBar(2)
        FloorHtml &= "</div>"
        FloorHtml &= "<div class='ui column' style='margin-top:-4px'>"
        FloorHtml &= "<label style='color:white'><b>PF : " & mInGameStats(iSide, 2).Fouls & "</b></label>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        'SF
        FloorHtml &= "<div style='position:fixed; left:52px; top:726px' id='onfloorsf'>"
        FloorHtml &= "<div class='image'>"
        FloorHtml &= "<div class='parent'>"
        FloorHtml &= "<div class='imgPhoto'>"
        FloorHtml &= "<image src='disk://graphics/players/" & mInGame(iSide, 3).Photo & "' style='max-width:88px; max-height:121px';>"
        FloorHtml &= "</div>"
        FloorHtml &= "<div class='imgJersey'>"
        FloorHtml &= "<image src='" & JerseyImages(3) & "' style='max-width:88px; max-height:121px'>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "<div style='background-color:" & PrimColor & "; width:155px; margin-top:-3px'>"
        FloorHtml &= "<label style='color:white'>#" & mInGame(iSide, 3).JerseyNumber & " " & mInGame(iSide, 3).LastName & " (SF)</label>"
        FloorHtml &= "<div style='height:5px'></div>"
        FloorHtml &= "<div class='ui two column grid' style='height:33px'>"
        FloorHtml &= "<div class='ui column'>"
        FloorHtml &= EnergyBar(3)
        FloorHtml &= "</div>"
        FloorHtml &= "<div class='ui column' style='margin-top:-4px'>"
        FloorHtml &= "<label style='color:white'><b>PF : " & mInGameStats(iSide, 3).Fouls & "</b></label>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        'PF
        FloorHtml &= "<div style='position:fixed; left:492px; top:734px' id='onfloorpf'>"
        FloorHtml &= "<div class='image'>"
        FloorHtml &= "<div class='parent'>"
        FloorHtml &= "<div class='imgPhoto'>"
        FloorHtml &= "<image src='disk://graphics/players/" & mInGame(iSide, 4).Photo & "' style='max-width:88px; max-height:121px';>"
        FloorHtml &= "</div>"
        FloorHtml &= "<div class='imgJersey'>"
        FloorHtml &= "<image src='" & JerseyImages(4) & "' style='max-width:88px; max-height:121px'>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "<div style='background-color:" & PrimColor & "; width:155px; margin-top:-3px'>"
        FloorHtml &= "<label style='color:white'>#" & mInGame(iSide, 4).JerseyNumber & " " & mInGame(iSide, 4).LastName & " (PF)</label>"
        FloorHtml &= "<div style='height:5px'></div>"
        FloorHtml &= "<div class='ui two column grid' style='height:33px'>"
        FloorHtml &= "<div class='ui column'>"
        FloorHtml &= EnergyBar(4)
        FloorHtml &= "</div>"
        FloorHtml &= "<div class='ui column' style='margin-top:-4px'>"
        FloorHtml &= "<label style='color:white'><b>PF : " & mInGameStats(iSide, 4).Fouls & "</b></label>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        'C
        FloorHtml &= "<div style='position:fixed; left:276px; top:741px' id='onfloorc'>"
        FloorHtml &= "<div class='image'>"
        FloorHtml &= "<div class='parent'>"
        FloorHtml &= "<div class='imgPhoto'>"
        FloorHtml &= "<image src='disk://graphics/players/" & mInGame(iSide, 5).Photo & "' style='max-width:88px; max-height:121px';>"
        FloorHtml &= "</div>"
        FloorHtml &= "<div class='imgJersey'>"
        FloorHtml &= "<image src='" & JerseyImages(5) & "' style='max-width:88px; max-height:121px'>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "<div style='background-color:" & PrimColor & "; width:155px; margin-top:-3px'>"
        FloorHtml &= "<label style='color:white'>#" & mInGame(iSide, 5).JerseyNumber & " " & mInGame(iSide, 5).LastName & " (C)</label>"
        FloorHtml &= "<div style='height:5px'></div>"
        FloorHtml &= "<div class='ui two column grid' style='height:33px'>"
        FloorHtml &= "<div class='ui column'>"
        FloorHtml &= EnergyBar(5)
        FloorHtml &= "</div>"
        FloorHtml &= "<div class='ui column' style='margin-top:-4px'>"
        FloorHtml &= "<label style='color:white'><b>PF : " & mInGameStats(iSide, 5).Fouls & "</b></label>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        FloorHtml &= "</div>"
        ' The whole panel is written in one call, so any earlier content of #subarea is replaced
        ' rather than appended to.
        g_webUI.html("#subarea", FloorHtml & "", False)
    End Sub
    ''' <summary>
    ''' Fills the motivation target dropdown for the side named in "stratdisplayteam", using roster
    ''' entries 1 through NumPlayers. Item value 0 means no choice, -1 means the whole team, and any
    ''' other value is a PlayerID. It returns Nothing because the result goes straight into the
    ''' page.
    ''' </summary>
    Public Function loadShowMotivate(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim Side As Integer
        Dim x As Integer
        Dim PlayerSelect As New System.Text.StringBuilder()
        Side = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "stratdisplayteam"))
        PlayerSelect.Append("<div class='item' data-value='0'>Not Chosen</div>")
        PlayerSelect.Append("<div class='item' data-value='-1'>ENTIRE TEAM</div>")
        For x = 1 To mTeam(Side).NumPlayers
            PlayerSelect.Append("<div Class='item' data-value='" & CStr(mPlayers(Side, x).PlayerID) & "'> " & (mPlayers(Side, x).PlayerName) & "</div>")
        Next x
        webui.html("#ddmotivationtargetselect", PlayerSelect.ToString, False)
        loadShowMotivate = Nothing
    End Function
    ''' <summary>
    ''' Magnifies energy loss threefold and clamps the result to 1 through 100. For example, 95
    ''' gives 100 - 5*3 = 85, and 70 gives 10. Anything at or below 67 gives 1, and 100 gives 100.
    ''' </summary>
    Private Function AdjustEN(ByVal iEN As Object) As Integer
        Dim EN As Integer
        EN = Int(100 - ((100 - iEN) * 3))
        If EN <= 1 Then
            EN = 1
        ElseIf EN > 100 Then
            EN = 100
        End If
        AdjustEN = EN
    End Function
    ''' <summary>
    ''' Handles a substitution request: "pos" is the slot (1 to 5) being filled and "iPlayer" is the
    ''' incoming PlayerID. If the incoming player is already on the floor, the two slots swap and
    ''' each player keeps their own matchup. Otherwise the bench player takes the slot and inherits
    ''' the outgoing player's matchup. The reply dictionary's "makesub" key tells the page whether
    ''' anything changed.
    ''' </summary>
    Public Function loadMakeSub(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim Side As Integer
        Dim iPosition As Integer
        Dim iPlayer As Integer
        Dim bIsInGame As Boolean
        Dim iPlayerPos As Integer
        Dim bCanSub As Boolean
        Dim x As Integer
        Dim iDefender As Integer
        Dim iDefended As Integer
        Dim bCanDef(5) As Boolean
        Dim tmpInGame As typPlayer
        Dim tmpInGameStats As typStats
        Dim responseParams As New Dictionary(Of String, Object)
        Side = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "stratdisplayteam"))
        iPosition = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "pos"))
        iPlayer = CInt(HelperLib.getValueFromJSDataObject(jsonObj, "iPlayer"))
        'check to see if we can sub or not
        For x = 1 To 5
            bCanDef(x) = True
        Next x
        ' Substitutions are allowed only at a dead ball with a real player chosen. An iPlayer of 0
        ' or less, or live play, leaves bCanSub False.
        If ((mWorking.IsDeadball = True) And (iPlayer > 0)) Then
            ' While free throws remain, the shooting side cannot move its shooter (the
            ' PlayerWithBall slot), either out of the game or into a swap. The defending side is
            ' unrestricted.
            If mPossession.FoulShotsLeft > 0 Then
                'on the foul line
                If mWorking.Possession = Side Then
                    bCanDef(mWorking.PlayerWithBall) = False
                    If iPosition = mWorking.PlayerWithBall Then
                        bCanSub = False
                    Else
                        bCanSub = True
                    End If
                Else
                    bCanSub = True
                End If
            Else
                bCanSub = True
            End If
        Else
            bCanSub = False
        End If
        ' A side whose control flag is 0 can never be substituted through this callback, whatever
        ' the game state.
        If (Side = 0) And (HomeControl = 0) Then
            bCanSub = False
        ElseIf (Side = 1) And (VisitorControl = 0) Then
            bCanSub = False
        End If
        If bCanSub = True Then
            'check to see if player is already in the game
            For x = 1 To 5
                If iPlayer = mInGame(Side, x).PlayerID Then
                    bIsInGame = True
                    iPlayerPos = x
                End If
            Next x
            ' Saves the outgoing slot's original defensive assignment before any slot is
            ' overwritten. A bench player coming in takes this value.
            iDefender = mInGame(Side, iPosition).DefendedByOrig
            If bIsInGame = True Then
                'replacing one player with another take name of incoming player
                If bCanDef(iPlayerPos) = False Or bCanDef(iPosition) = False Then
                    bCanSub = False
                Else
                    iDefended = mInGame(Side, iPosition).DefendedByOrig
                    iDefender = mInGame(Side, iPlayerPos).DefendedByOrig
                    tmpInGame = mInGame(Side, iPlayerPos)
                    tmpInGameStats = mInGameStats(Side, iPlayerPos)
                    mInGame(Side, iPlayerPos) = mInGame(Side, iPosition)
                    mInGameStats(Side, iPlayerPos) = mInGameStats(Side, iPosition)
                    mInGame(Side, iPlayerPos).DefendedBy = iDefended
                    mInGame(Side, iPlayerPos).DefendedByOrig = iDefended
                End If
            End If
            If bCanSub = True Then
                ' Looks up the incoming player in the roster by PlayerID. On a swap the saved copy
                ' is used instead of the roster entry, so in-game energy and stats move with the
                ' player.
                For x = 1 To mTeam(Side).NumPlayers
                    If mPlayers(Side, x).PlayerID = iPlayer Then
                        If bIsInGame = True Then
                            mInGame(Side, iPosition) = tmpInGame
                            mInGameStats(Side, iPosition) = tmpInGameStats
                        Else
                            mInGame(Side, iPosition) = (mPlayers(Side, x))
                            ' A bench player's in-game stats line is taken from mStats at the same
                            ' roster index.
                            mInGameStats(Side, iPosition) = (mStats(Side, x))
                        End If
                        ' Both matchup fields are set to the same value, which clears any
                        ' temporary DefendedBy change for this slot.
                        mInGame(Side, iPosition).DefendedBy = iDefender
                        mInGame(Side, iPosition).DefendedByOrig = iDefender
                        ' Setting the loop variable to its upper bound ends the loop after the
                        ' first PlayerID match.
                        x = mTeam(Side).NumPlayers
                    End If
                Next x
                ' The floor panel is redrawn before the page script refreshes matchups, so both
                ' reflect the new lineup.
                UpdateOnFloor(Side)
                g_webUI.executeJavaScript("vbUpdateMatchups()")
            End If
            responseParams.Add("makesub", bCanSub)
        Else
            responseParams.Add("makesub", False)
        End If
        Return responseParams
    End Function
    ''' <summary>
    ''' Advances player movement in steps whose number grows as GameSimSpeed falls. Speed 10 gives 2
    ''' steps with threshold 53, and speed 1 gives 20 steps with threshold 80. A speed of 11 or
    ''' higher makes the loop run zero times.
    ''' </summary>
    Private Sub MoveLoop()
        Dim i As Integer
        Dim Threshold As Integer
        Threshold = 50 + ((11 - GameSimSpeed) * 3)
        For i = 1 To ((11 - GameSimSpeed) * 2)
            MessagePumpSet(Threshold)
            MovePlayers(i)
        Next i
    End Sub
    ''' <summary>
    ''' Counts halftime timer ticks. On the fifth tick it opens the halftime panel in the page with
    ''' code 'H', stops the timer and resets the counter, so the next halftime starts counting from
    ''' zero.
    ''' </summary>
    Private Sub onHalftimeTimerEvent(ByVal source As Object, ByVal e As ElapsedEventArgs)
        iHalftime = iHalftime + 1
        If iHalftime = 5 Then
            g_webUI.executeJavaScript("vbShowHalfPost('H')")
            HalftimeTimer.Enabled = False
            iHalftime = 0
        End If
    End Sub
    ''' <summary>
    ''' Copies the four option checkboxes b1 to b4 into the class flags AutoSub, PauseAtStops,
    ''' ShowHalf and GameSounds. loadKillGame later writes these flags to the settings database.
    ''' </summary>
    Public Function loadUpdateOptions(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        AutoSub = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "b1"))
        PauseAtStops = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "b2"))
        ShowHalf = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "b3"))
        GameSounds = CBool(HelperLib.getValueFromJSDataObject(jsonObj, "b4"))
        loadUpdateOptions = Nothing
    End Function
    ''' <summary>
    ''' Leaves the game screen. It first saves the sim speed and the four option flags to
    ''' gamesettings.db, then stops looping sounds, then navigates according to the game type.
    ''' </summary>
    Public Function loadKillGame(ByVal webui As WebUI, ByVal jsonObj As Object) As Object
        Dim sqlCon As SQLiteConnection
        Dim sqlComm As SQLiteCommand
        Dim Conn As String
        Conn = "Data Source=" & My.Application.Info.DirectoryPath & "/app/data/gamesettings.db"
        sqlComm = New SQLiteCommand
        sqlCon = New SQLiteConnection(Conn)
        sqlComm.Connection = sqlCon
        sqlComm.Connection.Open()
        ' None of these UPDATE statements has a WHERE clause, so each one sets the column on every
        ' row of Settings. Each value is concatenated into the SQL as its VB string form.
        sqlComm.CommandText = "UPDATE Settings SET Speed = " & GameSimSpeed
        sqlComm.ExecuteNonQuery()
        sqlComm.CommandText = "UPDATE Settings SET AutoSub = " & AutoSub
        sqlComm.ExecuteNonQuery()
        sqlComm.CommandText = "UPDATE Settings SET PauseAtStops = " & PauseAtStops
        sqlComm.ExecuteNonQuery()
        sqlComm.CommandText = "UPDATE Settings SET ShowHalf = " & ShowHalf
        sqlComm.ExecuteNonQuery()
        sqlComm.CommandText = "UPDATE Settings SET GameSounds = " & GameSounds
        sqlComm.ExecuteNonQuery()
        sqlComm.Connection.Close()
        sqlComm.Dispose()
        StopAllLoopSounds()
        ' Exhibition games with GamePlayType below 100 return to the main menu. Values of 100 and
        ' above return to the tournament maker with g_iProgress reset to 1.
        If ExhibGame = True Then
            If GamePlayType < 100 Then
                webui.GoToPage("mainmenu.html")
            Else
                g_iProgress = 1
                webui.GoToPage("tournamentmaker.html")
            End If
        Else
            ' For a scheduled game, the day-end processing in CheckEndSimDay runs before
            ' navigating to the day schedule, with DaysToSim cleared so no further days are
            ' simulated.
            EmptyBackStack = True
            g_iProgress = 1
            DaysToSim = 0
            g_webUI.executeJavaScript("showToastgood('Processing....please wait')")
            CheckEndSimDay()
            webui.GoToPage("dayschedule.html")
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Records the finished tournament game and moves its winner into the next bracket game, then
    ''' backs up the tournament database file. The region comes from iTMRegion and the game number
    ''' within the region from iTMGameNumber.
    ''' </summary>
    Private Sub UpdateTournament()
        Dim params As New List(Of insertParameterSQLite)()
        Dim param As New List(Of Dictionary(Of String, Object))()
        Dim sSQL As String
        Dim iGame As Integer
        Dim iTMWinner As Integer
        Dim iKey As Integer
        Dim iRound As Integer
        iGame = iTMGameNumber
        iRound = iTMRegion
        params = New List(Of insertParameterSQLite)()
        params.Add(New insertParameterSQLite With {.name = "@HomeScore", .Value = mWorking.ScoreHome})
        params.Add(New insertParameterSQLite With {.name = "@AwayScore", .Value = mWorking.ScoreAway})
        ' The result row is found by the two team IDs rather than by region and game number.
        sSQL = "UPDATE Scores SET HomeScore = @HomeScore, AwayScore = @AwayScore WHERE Home = " & iTMHome & " AND Away = " & iTMAway
        g_miscDB.preparedInsert(sSQL, params)
        ' The home team wins only on a strictly higher score, so a tie would send the away team
        ' forward.
        If mWorking.ScoreHome > mWorking.ScoreAway Then
            iTMWinner = iTMHome
        Else
            iTMWinner = iTMAway
        End If
        ' In regions 1 to 4, games 1 to 8 pair up as 1 and 8, 2 and 7, 3 and 6, and 4 and 5,
        ' feeding games 9 to 12. Games 9 and 12 feed 13, 10 and 11 feed 14, and 13 and 14 feed 15.
        ' Key 100 marks game 15, whose winner leaves the region.
        If iRound <= 4 Then
            If iGame = 1 Or iGame = 8 Then
                iKey = 9
            ElseIf iGame = 2 Or iGame = 7 Then
                iKey = 10
            ElseIf iGame = 3 Or iGame = 6 Then
                iKey = 11
            ElseIf iGame = 4 Or iGame = 5 Then
                iKey = 12
            ElseIf iGame = 9 Or iGame = 12 Then
                iKey = 13
            ElseIf iGame = 10 Or iGame = 11 Then
                iKey = 14
            ElseIf iGame = 13 Or iGame = 14 Then
                iKey = 15
            ElseIf iGame = 15 Then
                iKey = 100
            End If
        Else
            ' In region 5, games 1 and 2 get key 200 so their winners fill game 3. Game 3 gets key
            ' 0, and nothing is advanced after it.
            If iGame = 1 Or iGame = 2 Then
                iKey = 200 'Consolation
            Else
                iKey = 0 'Consolation - its game 3
            End If
        End If
        If iKey > 0 Then
            If iKey < 100 Then
                ' Winners of games 1, 2, 5, 6, 9, 10 and 13 take the Home side of the next game,
                ' and the rest take Away. For example, game 1's winner is home in game 9 and game
                ' 8's winner is away in game 9.
                If iGame = 1 Or iGame = 2 Or iGame = 5 Or iGame = 6 Or iGame = 9 Or iGame = 10 Or iGame = 13 Then
                    params = New List(Of insertParameterSQLite)()
                    params.Add(New insertParameterSQLite With {.name = "@Home", .Value = iTMWinner})
                    sSQL = "UPDATE Scores SET Home = @Home WHERE Region = " & iRound & " AND GameNumber = " & iKey
                Else
                    params = New List(Of insertParameterSQLite)()
                    params.Add(New insertParameterSQLite With {.name = "@Away", .Value = iTMWinner})
                    sSQL = "UPDATE Scores SET Away = @Away WHERE Region = " & iRound & " AND GameNumber = " & iKey
                End If
            ElseIf iKey = 100 Then
                ' With 64 teams, the region 1 and 3 winners meet in region-5 game 1, and the
                ' region 2 and 4 winners meet in game 2. Otherwise the region 1 and 2 winners go
                ' straight into region-5 game 3.
                If iTMTeamsUsed = 64 Then
                    If iRound = 1 Then
                        params = New List(Of insertParameterSQLite)()
                        params.Add(New insertParameterSQLite With {.name = "@Home", .Value = iTMWinner})
                        sSQL = "UPDATE Scores SET Home = @Home WHERE Region = 5 AND GameNumber = 1"
                    ElseIf iRound = 2 Then
                        params = New List(Of insertParameterSQLite)()
                        params.Add(New insertParameterSQLite With {.name = "@Home", .Value = iTMWinner})
                        sSQL = "UPDATE Scores SET Home = @Home WHERE Region = 5 AND GameNumber = 2"
                    ElseIf iRound = 3 Then
                        params = New List(Of insertParameterSQLite)()
                        params.Add(New insertParameterSQLite With {.name = "@Away", .Value = iTMWinner})
                        sSQL = "UPDATE Scores SET Away = @Away WHERE Region = 5 AND GameNumber = 1"
                    ElseIf iRound = 4 Then
                        params = New List(Of insertParameterSQLite)()
                        params.Add(New insertParameterSQLite With {.name = "@Away", .Value = iTMWinner})
                        sSQL = "UPDATE Scores SET Away = @Away WHERE Region = 5 AND GameNumber = 2"
                    End If
                Else
                    If iRound = 1 Then
                        params = New List(Of insertParameterSQLite)()
                        params.Add(New insertParameterSQLite With {.name = "@Home", .Value = iTMWinner})
                        sSQL = "UPDATE Scores SET Home = @Home WHERE Region = 5 AND GameNumber = 3"
                    ElseIf iRound = 2 Then
                        params = New List(Of insertParameterSQLite)()
                        params.Add(New insertParameterSQLite With {.name = "@Away", .Value = iTMWinner})
                        sSQL = "UPDATE Scores SET Away = @Away WHERE Region = 5 AND GameNumber = 3"
                    End If
                End If
            Else
                ' Key 200 path: the game 1 winner becomes home and the game 2 winner away in
                ' region-5 game 3.
                If iGame = 1 Then
                    params = New List(Of insertParameterSQLite)()
                    params.Add(New insertParameterSQLite With {.name = "@Home", .Value = iTMWinner})
                    sSQL = "UPDATE Scores SET Home = @Home WHERE Region = 5 AND GameNumber = 3"
                ElseIf iGame = 2 Then
                    params = New List(Of insertParameterSQLite)()
                    params.Add(New insertParameterSQLite With {.name = "@Away", .Value = iTMWinner})
                    sSQL = "UPDATE Scores SET Away = @Away WHERE Region = 5 AND GameNumber = 3"
                End If
            End If
            g_miscDB.preparedInsert(sSQL, params)
        End If
        ' The tournament file is backed up after every result, including finals where no winner is
        ' advanced.
        BackupAndClean(g_miscDB, My.Application.Info.DirectoryPath & "/app/disk/tournaments/" & TMFile)
    End Sub
    ''' <summary>
    ''' Flips the alternating-possession arrow between 0 and 1 and sets Defenders to the same new
    ''' value. Any value other than 0 is treated as 1 and becomes 0.
    ''' </summary>
    Private Sub ChangeArrow()
        If mWorking.PossessionArrow = 0 Then
            mWorking.PossessionArrow = 1
            mWorking.Defenders = 1
        Else
            mWorking.PossessionArrow = 0
            mWorking.Defenders = 0
        End If
    End Sub
End Class
