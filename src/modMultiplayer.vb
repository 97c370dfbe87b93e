''' <summary>
''' Moves a human-run team's decisions into and out of the league through small binary files, one
''' per kind of decision, kept under app\disk\Multiplayer\&lt;save name&gt;. Each Create routine
''' copies state from TeamList, CoachList, PlayerList, RecruitList or TransferList into a private
''' structure and writes it with FilePut on file number 7. It then either shows the user the file's
''' path or uploads it over FTP and deletes the local copy. Each Read routine reads the same
''' structure back for a given team with FileGet, applies it only when its team (and for some kinds
''' its game day) matches, and deletes the file. DownloadFiles fills the local folder from the FTP
''' site, so in FTP mode it must run before the Read routines, while the GameFiles routines move
''' whole save files to and from the remote save folder.
''' </summary>
Module modMultiplayer
    ''' <summary>
    ''' Facility spending record for one team, applied by the reader only when TeamID equals the
    ''' team being read. Field order and types set the on-disk layout, so writer and reader must
    ''' keep them identical.
    ''' </summary>
    Private Structure Budget_Tyoe
        Dim TeamID As Integer
        Dim FacTrain As Integer
        Dim FacAmenities As Integer
        Dim FacWellness As Integer
    End Structure
    ''' <summary>
    ''' Nine camp-visit flags for a team, used from index 1. Initialize must run before Camp is
    ''' filled, because the array is Nothing until sized.
    ''' </summary>
    Private Structure Camp_Type
        Dim TeamID As Integer
        Dim Camp() As Boolean
        Public Sub Initialize()
            ReDim Camp(9)
        End Sub
    End Structure
    ''' <summary>
    ''' Tactical, scouting and roster-player snapshot of one team, stored in the .tem file right
    ''' after an NPData_Type record. Every array is used from index 1, so Initialize sizes each one
    ''' to the largest index copied, and slot 0 stays unused.
    ''' </summary>
    Private Structure RosterTeam_Type
        Dim Day As Integer
        Dim TeamID As Integer
        Dim CurrentBudget As Long
        Dim NumPlayers As Integer
        Dim NumRedshirt As Integer
        Dim DepthChart() As Integer
        Dim CurrentPlayers() As Integer
        ''' <summary>
        ''' A 5 by 22 grid indexed from 1 on both axes and copied cell by cell, as is LockedMatrix.
        ''' </summary>
        Dim SubMatrix(,) As Integer
        Dim LockedMatrix(,) As Integer
        Dim PressOpt As Integer
        Dim TransOff As Integer
        Dim NormalOff As Integer
        Dim OffenseSets() As Integer
        Dim DefenseSets() As Integer
        Dim OffFocus As Integer
        Dim OffPace As Integer
        Dim AssignedCoach() As Integer
        Dim PracticeSet() As Integer
        Dim CallList() As Integer
        Dim WatchList() As Integer
        Dim GameTapes() As Integer
        Dim ScoutLive() As Integer
        Dim Hosting() As Integer
        Dim Visiting() As Integer
        Dim VisitPitch() As Integer
        ''' <summary>
        ''' RecruitList positions of recruits this team has offered, packed from index 1. Trailing
        ''' zero entries mean no offer.
        ''' </summary>
        Dim OfferedScholarship() As Integer
        Dim Schedule As Integer
        ''' <summary>
        ''' One entry per roster slot, parallel to CurrentPlayers. An empty slot keeps PlayerID 0.
        ''' </summary>
        Dim RosterPlayers() As RosterPlayer_Type
        Public Sub Initialize()
            ReDim DepthChart(15)
            ReDim CurrentPlayers(15)
            ReDim SubMatrix(5, 22)
            ReDim LockedMatrix(5, 22)
            ReDim OffenseSets(10)
            ReDim DefenseSets(10)
            ReDim AssignedCoach(3)
            ReDim PracticeSet(20)
            ReDim CallList(50)
            ReDim WatchList(50)
            ReDim GameTapes(10)
            ReDim ScoutLive(3)
            ReDim Hosting(3)
            ReDim Visiting(4)
            ReDim VisitPitch(4)
            ReDim OfferedScholarship(15)
            ReDim RosterPlayers(15)
        End Sub

    End Structure
    ''' <summary>
    ''' Up to four assistant-coach offers held in three parallel arrays indexed 1-4. A CoachOffering
    ''' of 0 marks an empty offer whose salary and years are also 0.
    ''' </summary>
    Private Structure AsstCoach_Type
        Dim TeamID As Integer
        Dim CoachOffering() As Integer
        Dim CoachOfferSalary() As Long
        Dim CoachOfferYears() As Integer
        Public Sub Initialize()
            ReDim CoachOffering(4)
            ReDim CoachOfferSalary(4)
            ReDim CoachOfferYears(4)
        End Sub
    End Structure
    ''' <summary>
    ''' Transfer contacts (1-40) and scholarship offers (1-15) for a team on one game day. Unlike
    ''' the roster record, OfferedScholarship holds transfer PlayerID values, which the reader has
    ''' to find by searching.
    ''' </summary>
    Private Structure Transfer_Type
        Dim Day As Integer
        Dim TeamID As Integer
        Dim TransferContact() As Integer
        Dim OfferedScholarship() As Integer
        Public Sub Initialize()
            ReDim TransferContact(40)
            ReDim OfferedScholarship(15)
        End Sub
    End Structure
    ''' <summary>
    ''' Fifteen task slots in parallel arrays, where MPTaskPlayer(x) pairs with MPTaskID(x).
    ''' </summary>
    Private Structure Pitch_Type
        Dim MPTaskPlayer() As Integer
        Dim MPTaskID() As Integer
        Public Sub Initialize()
            ReDim MPTaskPlayer(15)
            ReDim MPTaskID(15)
        End Sub
    End Structure
    ''' <summary>
    ''' A single board request value, tagged with the team that made it.
    ''' </summary>
    Private Structure Board_Type
        Dim TeamID As Integer
        Dim Request As Integer
    End Structure
    ''' <summary>
    ''' Head coach application holding the coach's ID and the team applied to. Its file is named by
    ''' coach ID rather than by team.
    ''' </summary>
    Private Structure HeadCoach_Type
        Dim CoachID As Integer
        Dim TeamID As Integer
    End Structure
    ''' <summary>
    ''' Game-plan settings of the loaded coach, written first in the .tem file. The reader applies
    ''' them to coach NPID only when Day and Team match.
    ''' </summary>
    Private Structure NPData_Type
        Dim Day As Integer
        Dim Team As Integer
        Dim NPID As Integer
        Dim Rotation As Integer
        Dim PlayerPref As Integer
        Dim FullCtD As Integer
        Dim ZoneD As Integer
        Dim DefIntensity As Integer
        Dim CrashDefReb As Integer
        Dim CrashOffReb As Integer
        Dim OffPace As Integer
    End Structure
    ''' <summary>
    ''' Depth flags, redshirt flag and SubOut value carried for the player in one roster slot.
    ''' </summary>
    Private Structure RosterPlayer_Type
        Dim PlayerID As Integer
        Dim DepthPG As Boolean
        Dim DepthSG As Boolean
        Dim DepthSF As Boolean
        Dim DepthPF As Boolean
        Dim DepthC As Boolean
        Dim Redshirt As Boolean
        Dim SubOut As Integer
    End Structure
    ''' <summary>
    ''' Field-for-field image of one suggestion. Expense and Instruction decide how
    ''' ReadMPSuggestionBinary applies it to the player.
    ''' </summary>
    Private Structure Suggestion_Type
        Dim Length As Integer
        Dim PID As Integer
        Dim SuggestedBy As Integer
        Dim SuggestedTo As Integer
        Dim SuggestionID As Integer
        Dim Team As Integer
        Dim TimeExpired As Integer
        Dim Expense As Integer
        Dim Instruction As Integer
    End Structure
    ''' <summary>
    ''' Escapes text for a single-quoted JavaScript string sent to the web UI. Backslashes are
    ''' doubled first so that the backslashes added before quotes are not doubled again: O'Neil
    ''' becomes O\'Neil and C:\x becomes C:\\x.
    ''' </summary>
    Private Function JsText(sText As String) As String
        Return Replace(Replace(sText, "\", "\\"), "'", "\'")
    End Function
    ''' <summary>
    ''' Accepts only a bare file name. It rejects null or empty, the . and .. entries, and any name
    ''' containing a character from Path.GetInvalidFileNameChars, which on Windows includes both
    ''' slash characters, so a listed name cannot place a file outside the target folder.
    ''' </summary>
    Private Function IsPlainFileName(sName As String) As Boolean
        If String.IsNullOrEmpty(sName) Then Return False
        If sName = "." OrElse sName = ".." Then Return False
        Return sName.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) < 0
    End Function
    ''' <summary>
    ''' Writes the loaded team's three facility spending values to Budget&lt;team&gt;.bdg.
    ''' </summary>
    Public Sub CreateBudgetBinary()
        Dim sFile As String
        Dim sShortFile As String
        Dim sTeam As String
        Dim iTeam As Integer
        Dim oTeam As Budget_Tyoe
        oTeam = New Budget_Tyoe
        iTeam = League.TeamLoaded
        ' Implicit Integer-to-String conversion, so team 12 gives "12" and the file Budget12.bdg.
        sTeam = iTeam

        ' Makes sure the Multiplayer folder and then this save's subfolder exist before the file
        ' is opened. Dir returns an empty string when nothing matches.
        If Dir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer", Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\")
        sFile = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName
        If Dir(sFile, Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(sFile & "\")
        sFile = sFile & "\Budget" & sTeam & ".bdg"
        ' sShortFile is the name the file takes on the FTP site, under the save's folder.
        sShortFile = "Budget" & sTeam & ".bdg"

        ' Every routine here uses file number 7, so each one must close it before another opens
        ' it.
        FileOpen(7, sFile,
            OpenMode.Binary, OpenAccess.Write)
        oTeam.TeamID = iTeam
        oTeam.FacTrain = TeamList.Item(iTeam).FacTrainSpend
        oTeam.FacAmenities = TeamList.Item(iTeam).FacAmenitySpend
        oTeam.FacWellness = TeamList.Item(iTeam).FacWellnessSpend

        FilePut(7, oTeam)
        FileClose(7)

        ' An FTP site of "none" means local-only play: the file stays on disk and the user is
        ' shown its path. Otherwise the file is uploaded and the local copy removed. If the upload
        ' throws, Kill is not reached and the local file remains.
        If League.GetFTPSite = "none" Then
            g_webUI.executeJavaScript("_e.include.msgbox2Toast('Your team multiplayer file has been saved here: " & JsText(sFile) & "')")
        Else
            UploadFile(sFile, sShortFile)
            Kill(sFile)
        End If

    End Sub
    ''' <summary>
    ''' Writes the loaded team's nine camp-visit flags to Camps&lt;team&gt;.tra.
    ''' </summary>
    Public Sub CreateTravelBinary()
        Dim sFile As String
        Dim sShortFile As String
        Dim sTeam As String
        Dim iTeam As Integer
        Dim x As Integer
        Dim oTeam As Camp_Type
        oTeam = New Camp_Type
        iTeam = League.TeamLoaded
        sTeam = iTeam

        If Dir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer", Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\")
        sFile = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName
        If Dir(sFile, Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(sFile & "\")
        sFile = sFile & "\Camps" & sTeam & ".tra"
        sShortFile = "Camps" & sTeam & ".tra"

        FileOpen(7, sFile,
            OpenMode.Binary, OpenAccess.Write)

        ' Initialize must come before the loop, since Camp is Nothing until it is sized.
        oTeam.Initialize()
        oTeam.TeamID = iTeam
        For x = 1 To 9
            oTeam.Camp(x) = TeamList.Item(iTeam).GetCampVisit(x)
        Next x

        FilePut(7, oTeam)
        FileClose(7)

        If League.GetFTPSite = "none" Then
            g_webUI.executeJavaScript("_e.include.msgbox2Toast('Your team multiplayer file has been saved here: " & JsText(sFile) & "')")
        Else
            UploadFile(sFile, sShortFile)
            Kill(sFile)
        End If
    End Sub
    ''' <summary>
    ''' Writes the loaded team's full state to Team&lt;team&gt;.tem as two records in sequence: the
    ''' coach's NPData_Type settings, then the RosterTeam_Type snapshot. ReadRosterBinary reads them
    ''' back in the same order, so neither record may be moved or dropped on one side alone.
    ''' </summary>
    Public Sub CreateRosterBinary()
        Dim sFile As String
        Dim sShortFile As String
        Dim sTeam As String
        Dim oPlayer As clsPlayer
        Dim oCoach As clsCoach
        Dim oTeam As clsTeam
        Dim iTeam As Integer
        Dim x As Integer
        Dim y As Integer
        Dim iOfferCount As Integer
        Dim oNPData As NPData_Type
        Dim oData As RosterTeam_Type

        iTeam = League.TeamLoaded
        sTeam = iTeam
        oData = New RosterTeam_Type

        If Dir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer", Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\")
        sFile = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName
        If Dir(sFile, Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(sFile & "\")
        sFile = sFile & "\Team" & sTeam & ".tem"
        sShortFile = "Team" & sTeam & ".tem"

        FileOpen(7, sFile,
            OpenMode.Binary, OpenAccess.Write)

        ' Stamps the record with the current game date. The reader ignores these settings on any
        ' other day.
        oNPData.Day = League.GameDate
        oNPData.Team = iTeam
        oNPData.NPID = League.CoachLoaded
        oCoach = CoachList.Item(League.CoachLoaded)
        oNPData.Rotation = oCoach.Rotation
        oNPData.PlayerPref = oCoach.PlayerPref
        oNPData.FullCtD = oCoach.FullCtD
        oNPData.ZoneD = oCoach.ZoneD
        oNPData.DefIntensity = oCoach.DefIntensity
        oNPData.CrashDefReb = oCoach.CrashDefReb
        oNPData.CrashOffReb = oCoach.CrashOffReb
        oNPData.OffPace = oCoach.OffPace
        oCoach = Nothing

        ' Must be written before oData so that this record sits first in the file.
        FilePut(7, oNPData)

        ' Sizes every array before any index is assigned.
        oData.Initialize()
        oData.Day = League.GameDate
        oData.TeamID = iTeam
        oTeam = TeamList.Item(iTeam)
        oData.NumPlayers = oTeam.NumPlayers
        oData.NumRedshirt = oTeam.NumRedshirt
        ' Covers slots 1-15 of the depth chart and current players; RosterPlayers below uses the
        ' same slot numbers.
        For x = 1 To 15
            oData.DepthChart(x) = oTeam.GetDepthChart(x)
            oData.CurrentPlayers(x) = oTeam.GetCurrentPlayers(x)

        Next x
        For x = 1 To 5
            For y = 1 To 22
                oData.SubMatrix(x, y) = oTeam.GetSubMatrix(x, y)
                oData.LockedMatrix(x, y) = oTeam.GetLockedMatrix(x, y)
            Next y
        Next x
        oData.PressOpt = oTeam.PressOpt
        oData.TransOff = oTeam.TransOff
        oData.NormalOff = oTeam.NormalOff
        For x = 1 To 10
            oData.OffenseSets(x) = oTeam.GetOffenseSets(x)
            oData.DefenseSets(x) = oTeam.GetDefenseSets(x)
        Next x
        oData.OffFocus = oTeam.OffFocus
        oData.OffPace = oTeam.OffPace
        For x = 1 To 3
            oData.AssignedCoach(x) = oTeam.GetAssignedCoach(x)
        Next x
        For x = 1 To 20
            oData.PracticeSet(x) = oTeam.GetPracticeSet(x)
        Next x
        For x = 1 To 50
            oData.CallList(x) = oTeam.GetCallList(x)
            oData.WatchList(x) = oTeam.GetWatchList(x)
        Next x
        For x = 1 To 10
            oData.GameTapes(x) = oTeam.GetGameTapes(x)
        Next x
        For x = 1 To 3
            oData.ScoutLive(x) = oTeam.GetScoutLive(x)
            oData.Hosting(x) = oTeam.GetHosting(x)
        Next x
        For x = 1 To 4
            oData.Visiting(x) = oTeam.GetVisiting(x)
            oData.VisitPitch(x) = oTeam.GetVisitPitch(x)
        Next x
        ' Clears the offer list, then packs the RecruitList positions of every recruit this team
        ' has offered into slots 1 onward. For example, offers to recruits 4 and 9 give 4, 9, 0, 0
        ' and so on.
        iOfferCount = 0
        For x = 1 To 15
            oData.OfferedScholarship(x) = 0
        Next x
        For x = 1 To RecruitList.Count
            ' Stores the list position x rather than a player ID, so the reader addresses
            ' RecruitList by that same position.
            If RecruitList.Item(x).GetScholarshipOffer(oTeam.TeamID) Then
                iOfferCount += 1
                oData.OfferedScholarship(iOfferCount) = x
            End If
        Next x
        oData.CurrentBudget = oTeam.CurrentBudget
        oData.Schedule = oTeam.ScheduleLevel

        ' Roster players are read through TeamList again. A slot whose current player is 0 keeps
        ' the default PlayerID 0, which the reader skips.
        oTeam = Nothing
        For x = 1 To 15
            If TeamList.Item(iTeam).GetCurrentPlayers(x) > 0 Then
                oPlayer = PlayerList.Item(TeamList.Item(iTeam).GetCurrentPlayers(x))
                oData.RosterPlayers(x).PlayerID = oPlayer.PlayerID
                oData.RosterPlayers(x).DepthPG = oPlayer.DepthPG
                oData.RosterPlayers(x).DepthSG = oPlayer.DepthSG
                oData.RosterPlayers(x).DepthSF = oPlayer.DepthSF
                oData.RosterPlayers(x).DepthPF = oPlayer.DepthPF
                oData.RosterPlayers(x).DepthC = oPlayer.DepthC
                oData.RosterPlayers(x).Redshirt = oPlayer.Redshirt
                oData.RosterPlayers(x).SubOut = oPlayer.SubOut
                oPlayer = Nothing
            End If
        Next x
        ' Second record, written right after oNPData.
        FilePut(7, oData)
        FileClose(7)

        If League.GetFTPSite = "none" Then
            g_webUI.executeJavaScript("_e.include.msgbox2Toast('Your team multiplayer file has been saved here: " & JsText(sFile) & "')")
        Else
            UploadFile(sFile, sShortFile)
            Kill(sFile)
        End If

    End Sub
    ''' <summary>
    ''' Writes a coach ID and the team it is applying to as HeadCoach&lt;coach&gt;.hco.
    ''' DownloadFiles fetches this file using each human team's GetCoachID(1).
    ''' </summary>
    Public Sub CreateHeadCoachBinary(iCoachID As Integer, iApplyTeam As Integer)
        Dim sFile As String
        Dim sShortFile As String
        Dim sCoach As String
        Dim oCoach As HeadCoach_Type
        oCoach = New HeadCoach_Type
        sCoach = iCoachID

        If Dir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer", Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\")
        sFile = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName
        If Dir(sFile, Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(sFile & "\")
        sFile = sFile & "\HeadCoach" & sCoach & ".hco"
        sShortFile = "HeadCoach" & sCoach & ".hco"

        FileOpen(7, sFile,
            OpenMode.Binary, OpenAccess.Write)
        oCoach.CoachID = iCoachID
        oCoach.TeamID = iApplyTeam
        FilePut(7, oCoach)
        FileClose(7)

        If League.GetFTPSite = "none" Then
            g_webUI.executeJavaScript("_e.include.msgbox2Toast('Your team multiplayer file has been saved here: " & JsText(sFile) & "')")
        Else
            UploadFile(sFile, sShortFile)
            Kill(sFile)
        End If
    End Sub
    ''' <summary>
    ''' Writes the loaded team's four assistant-coach offers to AsstCoach&lt;team&gt;.aco.
    ''' </summary>
    Public Sub CreateAsstCoachBinary()
        Dim sFile As String
        Dim sShortFile As String
        Dim sTeam As String
        Dim iTeam As Integer
        Dim x As Integer
        Dim oTeam As AsstCoach_Type
        oTeam = New AsstCoach_Type
        iTeam = League.TeamLoaded
        sTeam = iTeam

        If Dir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer", Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\")
        sFile = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName
        If Dir(sFile, Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(sFile & "\")
        sFile = sFile & "\AsstCoach" & sTeam & ".aco"
        sShortFile = "AsstCoach" & sTeam & ".aco"

        FileOpen(7, sFile,
            OpenMode.Binary, OpenAccess.Write)

        ' TeamID survives the Initialize call that follows, because Initialize only sizes the
        ' arrays.
        oTeam.TeamID = iTeam
        oTeam.Initialize()
        For x = 1 To 4
            ' An offer ID of 0 or less is written as three zeros, so salary and years never carry
            ' over from an empty slot.
            If TeamList.Item(iTeam).GetCoachOffering(x) > 0 Then
                oTeam.CoachOffering(x) = TeamList.Item(iTeam).GetCoachOffering(x)
                oTeam.CoachOfferSalary(x) = TeamList.Item(iTeam).GetCoachOfferSalary(x)
                oTeam.CoachOfferYears(x) = TeamList.Item(iTeam).GetCoachOfferYears(x)
            Else
                oTeam.CoachOffering(x) = 0
                oTeam.CoachOfferSalary(x) = 0
                oTeam.CoachOfferYears(x) = 0
            End If
        Next x

        FilePut(7, oTeam)
        FileClose(7)

        If League.GetFTPSite = "none" Then
            g_webUI.executeJavaScript("_e.include.msgbox2Toast('Your team multiplayer file has been saved here: " & JsText(sFile) & "')")
        Else
            UploadFile(sFile, sShortFile)
            Kill(sFile)
        End If

    End Sub
    ''' <summary>
    ''' Writes the loaded team's 40 transfer contacts, plus the PlayerIDs of transfers it has
    ''' offered scholarships, to Transfer&lt;team&gt;.tfr, stamped with the game date.
    ''' </summary>
    Public Sub CreateTransfersBinary()
        Dim sFile As String
        Dim sShortFile As String
        Dim sTeam As String
        Dim iTeam As Integer
        Dim x As Integer
        Dim z As Integer
        Dim oData As Transfer_Type
        oData = New Transfer_Type

        iTeam = League.TeamLoaded
        sTeam = iTeam

        If Dir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer", Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\")
        sFile = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName
        If Dir(sFile, Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(sFile & "\")
        sFile = sFile & "\Transfer" & sTeam & ".tfr"
        sShortFile = "Transfer" & sTeam & ".tfr"

        FileOpen(7, sFile,
            OpenMode.Binary, OpenAccess.Write)

        oData.Initialize()
        oData.Day = League.GameDate
        oData.TeamID = iTeam
        For x = 1 To 40
            oData.TransferContact(x) = TeamList.Item(iTeam).GetTransferContact(x)
        Next x
        For x = 1 To 15
            oData.OfferedScholarship(x) = 0
        Next x
        ' z counts the offers found and packs their PlayerIDs from slot 1, leaving unused slots at
        ' 0.
        z = 0
        For x = 1 To TransferList.Count
            If TransferList.Item(x).GetScholarshipOffer(iTeam) = True Then
                z += 1
                oData.OfferedScholarship(z) = TransferList.Item(x).PlayerID
            End If
        Next x

        FilePut(7, oData)
        FileClose(7)

        If League.GetFTPSite = "none" Then
            g_webUI.executeJavaScript("_e.include.msgbox2Toast('Your team multiplayer file has been saved here: " & JsText(sFile) & "')")
        Else
            UploadFile(sFile, sShortFile)
            Kill(sFile)
        End If

    End Sub
    ''' <summary>
    ''' Writes one board request code for the loaded team to Board&lt;team&gt;.brq.
    ''' </summary>
    Public Sub CreateBoardBinary(iRequest As Integer)
        Dim sFile As String
        Dim sShortFile As String
        Dim sTeam As String
        Dim iTeam As Integer
        Dim oTeam As Board_Type
        oTeam = New Board_Type
        iTeam = League.TeamLoaded
        sTeam = iTeam

        If Dir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer", Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\")
        sFile = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName
        If Dir(sFile, Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(sFile & "\")
        sFile = sFile & "\Board" & sTeam & ".brq"
        sShortFile = "Board" & sTeam & ".brq"

        FileOpen(7, sFile,
            OpenMode.Binary, OpenAccess.Write)
        oTeam.TeamID = iTeam
        oTeam.Request = iRequest

        FilePut(7, oTeam)
        FileClose(7)

        If League.GetFTPSite = "none" Then
            g_webUI.executeJavaScript("_e.include.msgbox2Toast('Your team multiplayer file has been saved here: " & JsText(sFile) & "')")
        Else
            UploadFile(sFile, sShortFile)
            Kill(sFile)
        End If
    End Sub
    ''' <summary>
    ''' Writes slots 1-15 of TaskPlayer and TaskID for the loaded team to Tasks&lt;team&gt;.tsk.
    ''' </summary>
    Public Sub CreateEndTasksBinary()
        Dim sFile As String
        Dim sShortFile As String
        Dim sTeam As String
        Dim iTeam As Integer
        Dim x As Integer
        Dim oTeam As Pitch_Type
        oTeam = New Pitch_Type
        iTeam = League.TeamLoaded
        sTeam = iTeam

        If Dir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer", Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\")
        sFile = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName
        If Dir(sFile, Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(sFile & "\")
        sFile = sFile & "\Tasks" & sTeam & ".tsk"
        sShortFile = "Tasks" & sTeam & ".tsk"

        FileOpen(7, sFile,
            OpenMode.Binary, OpenAccess.Write)
        oTeam.Initialize()

        For x = 1 To 15
            oTeam.MPTaskPlayer(x) = TaskPlayer(x)
            oTeam.MPTaskID(x) = TaskID(x)
        Next x

        FilePut(7, oTeam)
        FileClose(7)

        If League.GetFTPSite = "none" Then
            g_webUI.executeJavaScript("_e.include.msgbox2Toast('Your team multiplayer file has been saved here: " & JsText(sFile) & "')")
        Else
            UploadFile(sFile, sShortFile)
            Kill(sFile)
        End If

    End Sub
    ''' <summary>
    ''' Writes one suggestion, built from the arguments rather than from game state, to
    ''' Team&lt;team&gt;.sug. Because iTeam names the file, a second call for the same team before
    ''' the file is picked up writes to the same path.
    ''' </summary>
    Public Sub CreateMPSuggestion(iLength As Integer, iPID As Integer, iSuggestedBy As Integer, iSuggestedTo As Integer,
                                  iSuggestionID As Integer, iTeam As Integer, iExpired As Integer, iExpense As Integer,
                                  iInstruction As Integer)
        Dim sFile As String
        Dim sShortFile As String
        Dim sTeam As String
        Dim oData As Suggestion_Type
        oData = New Suggestion_Type
        sTeam = iTeam

        If Dir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer", Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\")
        sFile = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName
        If Dir(sFile, Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(sFile & "\")
        sFile = sFile & "\Team" & sTeam & ".sug"
        sShortFile = "Team" & sTeam & ".sug"

        FileOpen(7, sFile,
            OpenMode.Binary, OpenAccess.Write)
        oData.Length = iLength
        oData.PID = iPID
        oData.SuggestedBy = iSuggestedBy
        oData.SuggestedTo = iSuggestedTo
        oData.SuggestionID = iSuggestionID
        oData.Team = iTeam
        oData.TimeExpired = iExpired
        oData.Expense = iExpense
        oData.Instruction = iInstruction

        FilePut(7, oData)
        FileClose(7)

        If League.GetFTPSite = "none" Then
            g_webUI.executeJavaScript("_e.include.msgbox2Toast('Your team suggestion file has been saved here: " & JsText(sFile) & ". Remember you can only submit one suggestion file per sim.')")
        Else
            UploadFile(sFile, sShortFile)
            Kill(sFile)
        End If
    End Sub
    ''' <summary>
    ''' Applies Budget&lt;team&gt;.bdg to that team's facility spending when the stored TeamID
    ''' matches. The file is deleted whether or not it matched, so each file is consumed once.
    ''' </summary>
    Public Sub ReadBudgetBinary(iTeamID As Integer)
        Dim sFile As String
        Dim sTeamID As String
        Dim oTeam As Budget_Tyoe
        oTeam = New Budget_Tyoe

        sTeamID = iTeamID

        sFile = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\Budget" & sTeamID & ".bdg"
        ' If the file is absent, nothing changes.
        If Dir(sFile, FileAttribute.Normal) <> "" Then
            FileOpen(7, sFile, OpenMode.Binary,
                      OpenAccess.Read)

            FileGet(7, oTeam)

            If iTeamID = oTeam.TeamID Then
                TeamList.Item(iTeamID).FacTrainSpend = oTeam.FacTrain
                TeamList.Item(iTeamID).FacAmenitySpend = oTeam.FacAmenities
                TeamList.Item(iTeamID).FacWellnessSpend = oTeam.FacWellness
            End If

            FileClose(7)

            Kill(sFile)

        End If
    End Sub
    ''' <summary>
    ''' Applies the nine flags in Camps&lt;team&gt;.tra through SetCampVisit when TeamID matches,
    ''' then deletes the file.
    ''' </summary>
    Public Sub ReadTravelBinary(iTeamID As Integer)
        Dim sFile As String
        Dim x As Integer
        Dim sTeamID As String
        Dim oTeam As Camp_Type
        oTeam = New Camp_Type

        sTeamID = iTeamID

        sFile = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\Camps" & sTeamID & ".tra"
        If Dir(sFile, FileAttribute.Normal) <> "" Then
            FileOpen(7, sFile, OpenMode.Binary,
                      OpenAccess.Read)

            FileGet(7, oTeam)

            If iTeamID = oTeam.TeamID Then
                For x = 1 To 9
                    TeamList.Item(iTeamID).SetCampVisit(oTeam.Camp(x), x)
                Next x
            End If

            FileClose(7)

            Kill(sFile)

        End If
    End Sub
    ''' <summary>
    ''' Reads Team&lt;team&gt;.tem in two parts. The coach settings go to coach NPID when Day and
    ''' Team match. The team snapshot is applied only when TeamID, game date and player count all
    ''' match current league state. A mismatched snapshot leaves the team unchanged and raises a
    ''' toast, and the file is deleted in both cases.
    ''' </summary>
    Public Sub ReadRosterBinary(iTeamId As Integer)
        Dim sFile As String
        Dim x As Integer
        Dim y As Integer
        Dim sTeamID As String
        Dim oData As RosterTeam_Type
        oData = New RosterTeam_Type
        Dim oNPData As NPData_Type
        oNPData = New NPData_Type
        Dim oTeam As clsTeam
        Dim oCoach As clsCoach
        Dim oPlayer As clsPlayer

        sTeamID = iTeamId
        sFile = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\Team" & sTeamID & ".tem"
        If Dir(sFile, FileAttribute.Normal) <> "" Then
            FileOpen(7, sFile, OpenMode.Binary,
                      OpenAccess.Read)
            ' The coach record is applied separately from the roster check below, and a mismatch
            ' here produces no message.
            FileGet(7, oNPData)
            If oNPData.Day = League.GameDate And oNPData.Team = iTeamId Then
                oCoach = CoachList.Item(oNPData.NPID)
                oCoach.Rotation = oNPData.Rotation
                oCoach.PlayerPref = oNPData.PlayerPref
                oCoach.FullCtD = oNPData.FullCtD
                oCoach.ZoneD = oNPData.ZoneD
                oCoach.DefIntensity = oNPData.DefIntensity
                oCoach.CrashDefReb = oNPData.CrashDefReb
                oCoach.CrashOffReb = oNPData.CrashOffReb
                oCoach.OffPace = oNPData.OffPace

            End If

            FileGet(7, oData)
            ' NumPlayers must match, so a file made for a different roster size is rejected rather
            ' than applied to the wrong slots.
            If iTeamId = oData.TeamID And League.GameDate = oData.Day And TeamList.Item(iTeamId).NumPlayers = oData.NumPlayers Then
                oTeam = TeamList.Item(iTeamId)
                For x = 1 To 15
                    oTeam.SetDepthChart(oData.DepthChart(x), x)
                    oTeam.SetCurrentPlayers(oData.CurrentPlayers(x), x)
                Next x
                For x = 1 To 5
                    For y = 1 To 22
                        oTeam.SetSubMatrix(oData.SubMatrix(x, y), x, y)
                        oTeam.SetLockedMatrix(oData.LockedMatrix(x, y), x, y)
                    Next y
                Next x
                oTeam.PressOpt = oData.PressOpt
                oTeam.TransOff = oData.TransOff
                oTeam.NormalOff = oData.NormalOff
                For x = 1 To 10
                    oTeam.SetOffenseSets(oData.OffenseSets(x), x)
                    oTeam.SetDefenseSets(oData.DefenseSets(x), x)
                Next x
                oTeam.OffFocus = oData.OffFocus
                oTeam.OffPace = oData.OffPace
                For x = 1 To 3
                    oTeam.SetAssignedCoach(oData.AssignedCoach(x), x)
                Next x
                For x = 1 To 20
                    oTeam.SetPracticeSet(oData.PracticeSet(x), x)
                Next x
                For x = 1 To 50
                    oTeam.SetCallList(oData.CallList(x), x)
                    oTeam.SetWatchList(oData.WatchList(x), x)
                Next x
                For x = 1 To 10
                    oTeam.SetGameTapes(oData.GameTapes(x), x)
                Next x
                For x = 1 To 3
                    oTeam.SetScoutLive(oData.ScoutLive(x), x)
                    oTeam.SetHosting(oData.Hosting(x), x)
                Next x
                For x = 1 To 4
                    oTeam.SetVisiting(oData.Visiting(x), x)
                    oTeam.SetVisitPitch(oData.VisitPitch(x), x)
                Next x
                ' Withdraws every offer this team currently holds and returns each one to
                ' ScholarshipsAvail, so the file's list replaces the old offers rather than adding
                ' to them.
                For x = 1 To RecruitList.Count
                    If RecruitList.Item(x).GetScholarshipOffer(oTeam.TeamID) Then
                        RecruitList.Item(x).SetScholarshipOffer(False, oTeam.TeamID)
                        oTeam.ScholarshipsAvail += 1
                    End If
                Next x
                ' Re-offers the file's recruits while scholarships remain. Example: 3 current
                ' offers and 1 free scholarship give 4 free after the withdrawal, so a file
                ' listing 5 recruits gets the first 4 and the fifth is dropped.
                For x = 1 To 15
                    If oData.OfferedScholarship(x) > 0 And oTeam.ScholarshipsAvail > 0 Then
                        oTeam.ScholarshipsAvail -= 1
                        RecruitList.Item(oData.OfferedScholarship(x)).SetScholarshipOffer(True, oTeam.TeamID)
                    End If
                Next x
                oTeam.CurrentBudget = oData.CurrentBudget
                oTeam.ScheduleLevel = oData.Schedule
                oTeam = Nothing
                For x = 1 To 15
                    ' Per-player flags are written only for slots whose player ID in the file
                    ' agrees with the team's slot and is nonzero.
                    If oData.CurrentPlayers(x) = TeamList.Item(iTeamId).GetCurrentPlayers(x) Then
                        If oData.RosterPlayers(x).PlayerID > 0 Then
                            oPlayer = PlayerList.Item(oData.RosterPlayers(x).PlayerID)
                            oPlayer.DepthPG = oData.RosterPlayers(x).DepthPG
                            oPlayer.DepthSG = oData.RosterPlayers(x).DepthSG
                            oPlayer.DepthSF = oData.RosterPlayers(x).DepthSF
                            oPlayer.DepthPF = oData.RosterPlayers(x).DepthPF
                            oPlayer.DepthC = oData.RosterPlayers(x).DepthC
                            oPlayer.Redshirt = oData.RosterPlayers(x).Redshirt
                            oPlayer.SubOut = oData.RosterPlayers(x).SubOut
                        End If
                    End If
                Next x
            Else
                ' Shown whenever the snapshot is rejected; the coach settings above may still have
                ' been applied.
                g_webUI.executeJavaScript("_e.include.msgboxToast('The team file for the " & JsText(TeamList.Item(iTeamId).GetSchoolName()) & " is invalid and was not updated')")
            End If

            ' The file is closed and deleted even when rejected, so a bad file is not read again.
            FileClose(7)

            Kill(sFile)

        End If
    End Sub
    ''' <summary>
    ''' Applies the four offers in AsstCoach&lt;team&gt;.aco, zeros included, when TeamID matches,
    ''' so empty slots in the file clear the team's slots. The file is then deleted.
    ''' </summary>
    Public Sub ReadAsstCoachBinary(iTeamID As Integer)
        Dim sFile As String
        Dim x As Integer
        Dim sTeamID As String
        Dim oTeam As AsstCoach_Type
        oTeam = New AsstCoach_Type

        sTeamID = iTeamID

        sFile = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\AsstCoach" & sTeamID & ".aco"
        If Dir(sFile, FileAttribute.Normal) <> "" Then
            FileOpen(7, sFile, OpenMode.Binary,
                      OpenAccess.Read)

            FileGet(7, oTeam)

            If iTeamID = oTeam.TeamID Then
                For x = 1 To 4
                    TeamList.Item(iTeamID).SetCoachOffering(oTeam.CoachOffering(x), x)
                    TeamList.Item(iTeamID).SetCoachOfferSalary(oTeam.CoachOfferSalary(x), x)
                    TeamList.Item(iTeamID).SetCoachOfferYears(oTeam.CoachOfferYears(x), x)
                Next x
            End If
            FileClose(7)

            Kill(sFile)

        End If
    End Sub
    ''' <summary>
    ''' Applies Transfer&lt;team&gt;.tfr when TeamID and game date match. It sets all 40 contacts
    ''' and adds each listed offer on top of any existing ones, taking one scholarship for every
    ''' offer it finds.
    ''' </summary>
    Public Sub ReadTransfersBinary(iTeamID As Integer)
        Dim sFile As String
        Dim x As Integer
        Dim y As Integer
        Dim sTeamID As String
        Dim oTeam As Transfer_Type
        oTeam = New Transfer_Type

        sTeamID = iTeamID

        sFile = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\Transfer" & sTeamID & ".tfr"
        If Dir(sFile, FileAttribute.Normal) <> "" Then
            FileOpen(7, sFile, OpenMode.Binary,
                      OpenAccess.Read)

            FileGet(7, oTeam)

            If iTeamID = oTeam.TeamID And League.GameDate = oTeam.Day Then
                For x = 1 To 40
                    TeamList.Item(iTeamID).SetTransferContact(oTeam.TransferContact(x), x)
                Next x
                For x = 1 To 15
                    If oTeam.OfferedScholarship(x) > 0 Then
                        ' Linear search by PlayerID. Setting y to Count makes Next step past the
                        ' end, so the search stops at the first match. An ID with no match uses no
                        ' scholarship.
                        For y = 1 To TransferList.Count
                            If TransferList.Item(y).PlayerID = oTeam.OfferedScholarship(x) Then
                                TransferList.Item(y).SetScholarshipOffer(True, iTeamID)
                                TeamList.Item(iTeamID).ScholarshipsAvail -= 1
                                y = TransferList.Count
                            End If
                        Next y
                    End If
                Next x
            End If
            FileClose(7)

            Kill(sFile)

        End If
    End Sub
    ''' <summary>
    ''' Turns Team&lt;team&gt;.sug into a new clsSuggestion and applies its effect to the player.
    ''' Depending on Expense and Instruction, it either injures the player and pulls him from the
    ''' lineup or moves points between two preference ratings. It may also lower attitude. The file
    ''' is rejected if its team differs or if a matching suggestion for the player is still running.
    ''' </summary>
    Public Sub ReadMPSuggestionBinary(iTeamId As Integer)
        Dim sFile As String
        Dim x As Integer
        Dim y As Integer
        Dim sTeam As String
        Dim oData As Suggestion_Type
        oData = New Suggestion_Type
        Dim oSuggestion As clsSuggestion
        Dim bGood As Boolean

        sTeam = iTeamId
        sFile = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\Team" & sTeam & ".sug"
        If Dir(sFile, FileAttribute.Normal) <> "" Then
            bGood = True
            FileOpen(7, sFile, OpenMode.Binary,
                      OpenAccess.Read)
            FileGet(7, oData)

            ' A file naming another team is refused with a toast, and nothing is added.
            If oData.Team <> iTeamId Then
                g_webUI.executeJavaScript("_e.include.msgboxToast('The team listed in for file " & JsText(sFile) & " is not the " &
                                          JsText(TeamList.Item(iTeamId).GetSchoolName()) & "')")
                bGood = False
            End If
            If bGood Then
                For x = 1 To SuggestionList.Count()
                    ' Rejects the file if the same player already has a suggestion still running
                    ' (Length greater than TimeExpired) whose SuggestionID divided by 10, rounded
                    ' down by Int, equals this Instruction. For example, an existing ID of 37
                    ' blocks Instruction 3.
                    If SuggestionList.Item(x).Player = oData.PID And SuggestionList.Item(x).Length > SuggestionList.Item(x).TimeExpired And Int(SuggestionList.Item(x).SuggestionID / 10) = oData.Instruction Then bGood =
                            False
                Next x
            End If
            If bGood Then
                ' The new suggestion is appended, so SuggestionList.Item(Count) below refers to it
                ' when its old ratings are recorded.
                oSuggestion = New clsSuggestion
                oSuggestion.Length = oData.Length
                oSuggestion.Player = oData.PID
                oSuggestion.SuggestedBy = oData.SuggestedBy
                oSuggestion.SuggestedTo = oData.SuggestedTo
                oSuggestion.SuggestionID = oData.SuggestionID
                oSuggestion.TeamID = oData.Team
                oSuggestion.TimeExpired = oData.TimeExpired
                SuggestionList.Add(oSuggestion)
                With PlayerList.Item(oData.PID)
                    ' Expense 60 with Instruction 3 or 4, and Expense 50 with Instruction 3 only,
                    ' set InjuryID 55 for Length days from today and pull the player out of the
                    ' lineup. Other Instruction values under these two Expense codes change
                    ' nothing here.
                    If oData.Expense = 60 Then
                        If oData.Instruction = 3 Or oData.Instruction = 4 Then
                            .InjuryID = 55
                            .TimeInjured = oData.Length
                            .DayInjured = League.GameDate
                            ' Clears to 0 every cell of the 5 by 22 sub matrix that holds this
                            ' player.
                            For x = 1 To 5
                                For y = 1 To 22
                                    If TeamList.Item(oData.Team).GetSubMatrix(x, y) = .PlayerID Then
                                        TeamList.Item(oData.Team).SetSubMatrix(0, x, y)
                                    End If
                                Next y
                            Next x
                            ' Moves the player to the last depth slot and shifts those below him
                            ' up one. Example: with 12 players and the player at slot 4, slots
                            ' 5-12 move to 4-11 and the player goes to 12. Setting x to NumPlayers
                            ' ends the search.
                            For x = 1 To TeamList.Item(oData.Team).NumPlayers
                                If TeamList.Item(oData.Team).GetDepthChart(x) = .PlayerID Then
                                    For y = x To TeamList.Item(oData.Team).NumPlayers - 1
                                        TeamList.Item(oData.Team).SetDepthChart(TeamList.Item(oData.Team).GetDepthChart(y + 1), y)
                                    Next y
                                    TeamList.Item(oData.Team).SetDepthChart(.PlayerID, TeamList.Item(oData.Team).NumPlayers)
                                    x = TeamList.Item(oData.Team).NumPlayers
                                End If
                            Next x
                        End If
                    ElseIf oData.Expense = 50 Then
                        ' Same injury and lineup removal as above, for Instruction 3 only.
                        If oData.Instruction = 3 Then
                            .InjuryID = 55
                            .TimeInjured = oData.Length
                            .DayInjured = League.GameDate
                            For x = 1 To 5
                                For y = 1 To 22
                                    If TeamList.Item(oData.Team).GetSubMatrix(x, y) = .PlayerID Then
                                        TeamList.Item(oData.Team).SetSubMatrix(0, x, y)
                                    End If
                                Next y
                            Next x
                            For x = 1 To TeamList.Item(oData.Team).NumPlayers
                                If TeamList.Item(oData.Team).GetDepthChart(x) = .PlayerID Then
                                    For y = x To TeamList.Item(oData.Team).NumPlayers - 1
                                        TeamList.Item(oData.Team).SetDepthChart(TeamList.Item(oData.Team).GetDepthChart(y + 1), y)
                                    Next y
                                    TeamList.Item(oData.Team).SetDepthChart(.PlayerID, TeamList.Item(oData.Team).NumPlayers)
                                    x = TeamList.Item(oData.Team).NumPlayers
                                End If
                            Next x
                        End If
                    Else
                        ' Any other Expense moves preference points. rwSwap starts at 5 but is
                        ' capped at the current value of the preference picked by Expense (1
                        ' PrefPerim, 2 PrefJumper, 3 PrefPost, 4 PrefDrive), so a preference
                        ' lowered here ends at 0 or above.
                        Dim rwSwap As Integer = 5
                        If oData.Expense = 1 Then
                            If .PrefPerim < 5 Then rwSwap = .PrefPerim
                        ElseIf oData.Expense = 2 Then
                            If .PrefJumper < 5 Then rwSwap = .PrefJumper
                        ElseIf oData.Expense = 3 Then
                            If .PrefPost < 5 Then rwSwap = .PrefPost
                        ElseIf oData.Expense = 4 Then
                            If .PrefDrive < 5 Then rwSwap = .PrefDrive
                        End If
                        ' Instruction 4 raises PrefDrive, records its old value and sets
                        ' OldRating2 to 0, with no preference lowered. Otherwise Expense 4 lowers
                        ' PrefDrive alone, recording its old value in OldRating2 with OldRating 0.
                        If oData.Instruction = 4 Then
                            SuggestionList.Item(SuggestionList.Count()).OldRating = .PrefDrive
                            .PrefDrive += rwSwap
                            SuggestionList.Item(SuggestionList.Count()).OldRating2 = 0
                        ElseIf oData.Expense = 4 Then
                            SuggestionList.Item(SuggestionList.Count()).OldRating = 0
                            SuggestionList.Item(SuggestionList.Count()).OldRating2 = .PrefDrive
                            .PrefDrive -= rwSwap
                        Else
                            ' In the general case, the preference picked by Instruction (1-3) is
                            ' raised and the one picked by Expense (1-3) is lowered, each
                            ' pre-change value saved in OldRating or OldRating2. Example:
                            ' Instruction 1, Expense 2 and PrefJumper 3 give rwSwap 3, so
                            ' PrefPerim rises by 3 and PrefJumper falls from 3 to 0, with
                            ' OldRating2 = 3.
                            If oData.Instruction = 1 Then
                                SuggestionList.Item(SuggestionList.Count()).OldRating = .PrefPerim
                                .PrefPerim += rwSwap
                            ElseIf oData.Instruction = 2 Then
                                SuggestionList.Item(SuggestionList.Count()).OldRating = .PrefJumper
                                .PrefJumper += rwSwap
                            ElseIf oData.Instruction = 3 Then
                                SuggestionList.Item(SuggestionList.Count()).OldRating = .PrefPost
                                .PrefPost += rwSwap
                            End If
                            If oData.Expense = 1 Then
                                SuggestionList.Item(SuggestionList.Count()).OldRating2 = .PrefPerim
                                .PrefPerim -= rwSwap
                            ElseIf oData.Expense = 2 Then
                                SuggestionList.Item(SuggestionList.Count()).OldRating2 = .PrefJumper
                                .PrefJumper -= rwSwap
                            ElseIf oData.Expense = 3 Then
                                SuggestionList.Item(SuggestionList.Count()).OldRating2 = .PrefPost
                                .PrefPost -= rwSwap
                            End If
                        End If
                    End If
                    ' A suggestion longer than one day may cost attitude. When RandomRange(1, 90)
                    ' exceeds Personality, AttitudeC drops by Length - 1, so a 4-day suggestion
                    ' costs 3.
                    If oData.Length > 1 Then
                        If RandomRange(1, 90) > .Personality Then .AttitudeC -= (oData.Length - 1)
                    End If
                End With
            End If
            ' The file is closed and deleted whether the suggestion was accepted or rejected.
            FileClose(7)

            Kill(sFile)

        End If
    End Sub
    ''' <summary>
    ''' Uploads one local file to &lt;FTP path&gt;/&lt;save name&gt;/&lt;short name&gt; using the
    ''' league's stored FTP settings, then confirms with a toast. Nothing here catches errors, so a
    ''' connection or upload failure propagates to the caller before the toast.
    ''' </summary>
    Private Sub UploadFile(sFile As String, sShortFile As String)
        Dim sFTP As String
        Dim sUser As String
        Dim sPass As String
        Dim sRoot As String

        sFTP = League.GetFTPSite
        sUser = League.GetFTPUser
        sPass = League.GetFTPPassword
        sRoot = League.GetFTPPath

        Dim clsConnect As EnterpriseDT.Net.Ftp.FTPConnection
        Dim source_file As String
        Dim destination_file As String
        source_file = sFile
        destination_file = sRoot & "/" & League.GetSaveName & "/" & sShortFile
        clsConnect = New EnterpriseDT.Net.Ftp.FTPConnection
        clsConnect.ServerAddress = sFTP
        clsConnect.UserName = sUser
        clsConnect.Password = sPass
        clsConnect.Connect()
        ' The library's UploadFile takes the local path first and the remote path second.
        clsConnect.UploadFile(source_file, destination_file)
        clsConnect.Close()
        g_webUI.executeJavaScript("_e.include.msgbox2Toast('Your file has successfully been uploaded!')")
    End Sub
    ''' <summary>
    ''' Fetches every multiplayer file kind for each human-owned team from the FTP save folder into
    ''' the local Multiplayer folder. Each remote copy is deleted once it has downloaded, so the
    ''' Read routines find the files locally and each submission is used once.
    ''' </summary>
    Public Sub DownloadFiles()
        Dim sFTP As String
        Dim sUser As String
        Dim sPass As String
        Dim sRoot As String

        sFTP = League.GetFTPSite
        sUser = League.GetFTPUser
        sPass = League.GetFTPPassword
        sRoot = League.GetFTPPath

        Dim clsConnect As EnterpriseDT.Net.Ftp.FTPConnection
        Dim source_file As String
        Dim destination_file As String
        Dim x As Integer
        clsConnect = New EnterpriseDT.Net.Ftp.FTPConnection
        clsConnect.ServerAddress = sFTP
        clsConnect.UserName = sUser
        clsConnect.Password = sPass
        clsConnect.Connect()
        ' Local folders are created after connecting and before any download writes into them.
        If Dir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer", Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\")
        If Dir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName, Microsoft.VisualBasic.FileAttribute.Directory) = "" Then MkDir(My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\")

        For x = 1 To League.NumTeams
            If TeamList.Item(x).HumanOwned Then
                ' source_file is the local path the download writes, and destination_file is the
                ' remote path it reads, matching DownloadFile(local, remote).
                source_file = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\Budget" & x & ".bdg"
                destination_file = sRoot & "/" & League.GetSaveName & "/Budget" & x & ".bdg"
                ' Each file has its own Try, so a file missing on the server does not stop the
                ' rest. DeleteFile runs only after a successful download.
                Try
                    clsConnect.DownloadFile(source_file, destination_file)
                    clsConnect.DeleteFile(destination_file)
                Catch ex As Exception
                End Try
                source_file = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\Camps" & x & ".tra"
                destination_file = sRoot & "/" & League.GetSaveName & "/Camps" & x & ".tra"
                Try
                    clsConnect.DownloadFile(source_file, destination_file)
                    clsConnect.DeleteFile(destination_file)
                Catch ex As Exception
                End Try
                source_file = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\Team" & x & ".tem"
                destination_file = sRoot & "/" & League.GetSaveName & "/Team" & x & ".tem"
                Try
                    clsConnect.DownloadFile(source_file, destination_file)
                    clsConnect.DeleteFile(destination_file)
                Catch ex As Exception
                End Try
                ' Head coach files are named by the team's GetCoachID(1), matching the coach ID
                ' that CreateHeadCoachBinary puts in the name.
                source_file = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\HeadCoach" & TeamList.Item(x).GetCoachID(1) & ".hco"
                destination_file = sRoot & "/" & League.GetSaveName & "/HeadCoach" & TeamList.Item(x).GetCoachID(1) & ".hco"
                Try
                    clsConnect.DownloadFile(source_file, destination_file)
                    clsConnect.DeleteFile(destination_file)
                Catch ex As Exception
                End Try
                source_file = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\AsstCoach" & x & ".aco"
                destination_file = sRoot & "/" & League.GetSaveName & "/AsstCoach" & x & ".aco"
                Try
                    clsConnect.DownloadFile(source_file, destination_file)
                    clsConnect.DeleteFile(destination_file)
                Catch ex As Exception
                End Try
                source_file = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\Transfer" & x & ".tfr"
                destination_file = sRoot & "/" & League.GetSaveName & "/Transfer" & x & ".tfr"
                Try
                    clsConnect.DownloadFile(source_file, destination_file)
                    clsConnect.DeleteFile(destination_file)
                Catch ex As Exception
                End Try
                source_file = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\Board" & x & ".brq"
                destination_file = sRoot & "/" & League.GetSaveName & "/Board" & x & ".brq"
                Try
                    clsConnect.DownloadFile(source_file, destination_file)
                    clsConnect.DeleteFile(destination_file)
                Catch ex As Exception
                End Try
                source_file = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\Tasks" & x & ".tsk"
                destination_file = sRoot & "/" & League.GetSaveName & "/Tasks" & x & ".tsk"
                Try
                    clsConnect.DownloadFile(source_file, destination_file)
                    clsConnect.DeleteFile(destination_file)
                Catch ex As Exception
                End Try
                ' Suggestion files share the Team prefix with .tem files and differ only by
                ' extension.
                source_file = My.Application.Info.DirectoryPath & "\app\disk\Multiplayer\" & League.GetSaveName & "\Team" & x & ".sug"
                destination_file = sRoot & "/" & League.GetSaveName & "/Team" & x & ".sug"
                Try
                    clsConnect.DownloadFile(source_file, destination_file)
                    clsConnect.DeleteFile(destination_file)
                Catch ex As Exception
                End Try
            End If
        Next x
        ' The connection is closed only after every team has been processed.
        clsConnect.Close()
    End Sub
    ''' <summary>
    ''' Downloads save data from the FTP save folder. iType 1 fetches the league file
    ''' &lt;save&gt;.cbb, iType 2 fetches career.cbb into the save's folder, and any other value
    ''' fetches every file in the remote Owner folder.
    ''' </summary>
    Public Sub DownloadGameFiles(iType As Integer)
        Dim sFTP As String
        Dim sUser As String
        Dim sPass As String
        Dim sRoot As String
        Dim x As Integer
        Dim clsConnect As EnterpriseDT.Net.Ftp.FTPConnection
        Dim source_file As String
        Dim destination_file As String
        Dim sDir(1000) As String

        sFTP = League.GetFTPSite
        sUser = League.GetFTPUser
        sPass = League.GetFTPPassword
        sRoot = League.GetFTPPath

        If Dir(My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName, FileAttribute.Directory) = "" Then MkDir(My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName)
        source_file = ""
        destination_file = ""
        If iType = 1 Then
            source_file = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & ".cbb"
            destination_file = sRoot & "/" & League.GetSaveName & "/" & League.GetSaveName & ".cbb"
        ElseIf iType = 2 Then
            source_file = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "\career.cbb"
            destination_file = sRoot & "/" & League.GetSaveName & "/career.cbb"
        End If
        Dim aryConference() As EnterpriseDT.Net.Ftp.FTPFile
        clsConnect = New EnterpriseDT.Net.Ftp.FTPConnection
        clsConnect.ServerAddress = sFTP
        clsConnect.UserName = sUser
        clsConnect.Password = sPass
        ' Checked before Connect, so a local-only league stops with a message and makes no network
        ' attempt.
        If sFTP = "none" Then
            g_webUI.executeJavaScript("_e.include.msgboxToast('There is no FTP information setup for this league')")
            Exit Sub
        End If

        clsConnect.Connect()
        If iType = 1 Or iType = 2 Then
            Try
                ' A failed download leaves the local file as it was and shows a toast.
                clsConnect.DownloadFile(source_file, destination_file)
            Catch ex As Exception
                g_webUI.executeJavaScript("_e.include.msgboxToast('The league file could not be downloaded - please check your FTP configuration settings')")
            End Try
        Else
            For x = 1 To 1000
                sDir(x) = ""
            Next x
            source_file = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "\"
            destination_file = sRoot & "/" & League.GetSaveName & "/Owner/"

            Try
                ' A listing failure leaves aryConference as Nothing, so the loop below is skipped.
                aryConference = clsConnect.GetFileInfos(destination_file)
            Catch ex As Exception
            End Try
            If aryConference IsNot Nothing Then
                For x = 0 To aryConference.Length - 1
                    ' Only plain names are used to build local paths. The . and .. entries, and
                    ' names with separators or other invalid characters, are skipped.
                    If IsPlainFileName(aryConference(x).Name) Then
                        source_file = My.Application.Info.DirectoryPath & "/app/disk/saves/" & League.GetSaveName & "\" & aryConference(x).Name
                        destination_file = sRoot & "/" & League.GetSaveName & "//Owner/" & aryConference(x).Name
                        ' A file that fails to download is skipped without a message, and the rest
                        ' continue.
                        Try
                            clsConnect.DownloadFile(source_file, destination_file)
                        Catch ex As Exception
                        End Try
                    End If
                Next x
            End If
        End If

        clsConnect.Close()
    End Sub
    ''' <summary>
    ''' Uploads a file from the local saves folder, to which sFile is relative. iType 1 or 2 sends
    ''' it to the remote save folder, and any other value to that folder's Owner subfolder. Only the
    ''' upload itself is guarded, with a toast on failure, while a Connect error propagates.
    ''' </summary>
    Public Sub UploadGameFiles(sFile As String, sShortFile As String, iType As Integer)
        Dim sFTP As String
        Dim sUser As String
        Dim sPass As String
        Dim sRoot As String

        sFTP = League.GetFTPSite
        sUser = League.GetFTPUser
        sPass = League.GetFTPPassword
        sRoot = League.GetFTPPath

        Dim clsConnect As EnterpriseDT.Net.Ftp.FTPConnection
        Dim source_file As String
        Dim destination_file As String
        source_file = My.Application.Info.DirectoryPath & "/app/disk/saves/" & sFile
        If iType = 1 Or iType = 2 Then
            destination_file = sRoot & "/" & League.GetSaveName & "/" & sShortFile
        Else
            destination_file = sRoot & "/" & League.GetSaveName & "/Owner/" & sShortFile
        End If
        clsConnect = New EnterpriseDT.Net.Ftp.FTPConnection
        clsConnect.ServerAddress = sFTP
        clsConnect.UserName = sUser
        clsConnect.Password = sPass
        clsConnect.Connect()
        Try
            clsConnect.UploadFile(source_file, destination_file)
        Catch ex As Exception
            g_webUI.executeJavaScript("_e.include.msgboxToast('Your files could not be uploaded - please check your FTP configuration settings')")
        End Try
        clsConnect.Close()
    End Sub
End Module
