' Builds a new human coach from the values a creation page sends as a JS data object, adds it to
' the global coach list and can place it on a chosen team. loadSavePlayer reads each form field
' into a fresh clsCoach, sets the shared intCoach to CoachList.Count + 1 before adding the coach,
' then raises League.TotalCIDs. FinalizeJob relies on intCoach still holding that value, so it
' must run after the add. Option Strict Off lets the untyped field values be added, compared and
' passed to typed members without explicit conversions.
Option Strict Off
Option Explicit On

Imports EVVITO.ModGlobals
Partial Public Class create3
    Inherits ElectricUI.BasePageHandler

    ''' <summary>
    ''' Always returns Nothing, and its work shows only through CoachList, League.TotalCIDs and,
    ''' when a team is chosen, TeamList.
    ''' </summary>
    Public Function loadSavePlayer(ByVal webui As ElectricUI.WebUI, ByVal jsonObj As Object) As Object
        Dim cTemp As clsCoach = New clsCoach
        ' A selectedteam of zero or less creates the coach with no team, because FinalizeJob is
        ' then never called.
        Dim iTeam As Integer = CType(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "selectedteam", Nothing), Integer)
        Dim iLevel As Integer = CType(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "selectedlevel", Nothing), Integer)

        ' Set before CoachList.Add, so after the add intCoach equals the new list count.
        ' FinalizeJob indexes CoachList with it.
        intCoach = CoachList.Count + 1
        With cTemp
            .Academics = CType(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i4", Nothing), Integer)
            .AllAmericanPlayers = 0
            .AllConfPlayers = 0
            .AlmaMater = CType(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i2", Nothing), Integer)
            .Ambition = CType(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i3", Nothing), Integer)
            .CareerEarnings = 0
            .Championships = 0
            .CoachAge = CType(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i1", Nothing), Integer)
            .CoachExperience = 0
            .CoachID = intCoach
            .CoachLosses = 0
            .CoachWins = 0
            .ConfChamps = 0
            .ConfCOY = 0
            .ContractPerYear = 0
            .ContractYears = 0
            ' Averages the five first-slot skill values (i16 to i20) onto a 0 to 20 scale, and Int
            ' drops the fraction. For example, 60+70+80+90+100 = 400, and 400/500*20 = 16. If all
            ' five are 100, the result is 20.
            .CurrentRep = Int(((ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i16", Nothing) + ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i17", Nothing) + ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i18", Nothing) + ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i19", Nothing) + ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i20", Nothing)) / 500) * 20)
            .Discipline = CType(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i5", Nothing), Integer)
            ' Drawn from RandomRange with bounds 1 and 200, so it can differ each time the same
            ' form is saved.
            .Destiny = RandomRange(1, 200)
            .DevPoints = 0
            .DraftedPlayers = 0
            .Final4s = 0
            .FireRating = 10
            ' Maps the i26 choice to a fixed HistoricalRep. The values 150 to 425 map directly,
            ' and 500 defers to CV_CoachPoints. Any other value leaves HistoricalRep at whatever
            ' clsCoach starts with.
            If ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i26", Nothing) = 150 Then
                .HistoricalRep = 4
            ElseIf ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i26", Nothing) = 200 Then
                .HistoricalRep = 12
            ElseIf ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i26", Nothing) = 275 Then
                .HistoricalRep = 29
            ElseIf ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i26", Nothing) = 325 Then
                .HistoricalRep = 37
            ElseIf ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i26", Nothing) = 375 Then
                .HistoricalRep = 50
            ElseIf ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i26", Nothing) = 425 Then
                .HistoricalRep = 63
            ElseIf ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i26", Nothing) = 500 Then
                ' Each band includes its upper bound. For example, CV_CoachPoints = 300 fails the
                ' 200 and 275 tests and gives 37. Anything above 425 gives 70.
                If CV_CoachPoints <= 150 Then
                    .HistoricalRep = 4
                ElseIf CV_CoachPoints <= 200 Then
                    .HistoricalRep = 12
                ElseIf CV_CoachPoints <= 275 Then
                    .HistoricalRep = 29
                ElseIf CV_CoachPoints <= 325 Then
                    .HistoricalRep = 37
                ElseIf CV_CoachPoints <= 375 Then
                    .HistoricalRep = 50
                ElseIf CV_CoachPoints <= 425 Then
                    .HistoricalRep = 63
                Else
                    .HistoricalRep = 70
                End If
            End If
            .Integrity = CType(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i6", Nothing), Integer)
            .IsHuman = True
            .Level = 1
            .MainDef = 1
            .MainPress = 1
            .MainTournAppear = 0
            .Mentor = 0
            .NationalCOY = 0
            .NationalPOYs = 0
            .NormalOff = 50
            .OffFocus = 3
            .RecPoints = 0
            .SecondTournAppear = 0
            .SecondTournChamps = 0
            .ThirdTournAppear = 0
            .ThirdTournChamps = 0
            .FourthTournAppear = 0
            .FourthTournChamps = 0
            .SetFirstName(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "st1", Nothing))
            .SetLastName(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "st2", Nothing))
            .SetCoachPassword(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "st3", Nothing))
            ' The photo and style come from page-level state rather than from jsonObj.
            .SetCoachPhoto(UserImage)
            .CoachStyle = CoachStyle
            ' Each skill has two slots. Slot 1 takes i16 to i20, the same values that feed
            ' CurrentRep, and slot 2 takes i21 to i25.
            .SetOffSkill(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i16", Nothing), 1)
            .SetOffSkill(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i21", Nothing), 2)
            .SetDefSkill(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i17", Nothing), 1)
            .SetDefSkill(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i22", Nothing), 2)
            .SetScouting(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i18", Nothing), 1)
            .SetScouting(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i23", Nothing), 2)
            .SetDevPlayer(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i19", Nothing), 1)
            .SetDevPlayer(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i24", Nothing), 2)
            .SetRecruiting(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i20", Nothing), 1)
            .SetRecruiting(ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i25", Nothing), 2)
            ' Clears pipeline slots 1 through 50.
            For i As Integer = 1 To 50
                .SetPipeline(0, i)
            Next i
            .ScoutPoints = 0
            .Sweet16s = 0
            ' Zero marks the coach as unassigned. FinalizeJob replaces it when a team was
            ' selected.
            .TeamID = 0
            .Temper = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i7", Nothing)
            .TransOff = 50
            .TwentyWinSeasons = 0
            ' Uses the count before the increment below, so coaches created one after another get
            ' consecutive UniqueCIDs.
            .UniqueCID = League.TotalCIDs + 1
            .CrashDefReb = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i13", Nothing)
            .CrashOffReb = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i11", Nothing)
            .DefIntensity = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i12", Nothing)
            .FullCtD = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i14", Nothing)
            .OffPace = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i10", Nothing)
            .PlayerPref = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i8", Nothing)
            .Rotation = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i9", Nothing)
            .ZoneD = ElectricUI.HelperLib.getValueFromJSDataObject(jsonObj, "i15", Nothing)
        End With
        CoachList.Add(cTemp)
        League.TotalCIDs = League.TotalCIDs + 1

        ' The same check is repeated inside FinalizeJob, so either one alone decides whether a job
        ' is assigned.
        If iTeam > 0 Then
            FinalizeJob(iTeam, iLevel)
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' Installs the coach at index intCoach as the iLevel coach of team iTeam, first releasing any
    ''' coach already in that slot.
    ''' </summary>
    Private Sub FinalizeJob(ByVal iTeam As Integer, ByVal iLevel As Integer)

        If iTeam > 0 Then
            ' A positive ID means the slot is taken. The old coach stays in CoachList but loses
            ' its team and contract.
            If TeamList.Item(iTeam).GetCoachID(iLevel) > 0 Then
                Dim lOldCoach As Integer = TeamList.Item(iTeam).GetCoachID(iLevel)
                CoachList.Item(lOldCoach).TeamID = 0
                CoachList.Item(lOldCoach).ContractPerYear = 0
                CoachList.Item(lOldCoach).ContractYears = 0
            End If
            ' Takes the contract from the per-team lSchools and intYears entries. Level overwrites
            ' the 1 set during creation, and the team is flagged as human-owned.
            TeamList.Item(iTeam).SetCoachID(intCoach, iLevel)
            CoachList.Item(intCoach).TeamID = TeamList.Item(iTeam).TeamID
            CoachList.Item(intCoach).ContractPerYear = lSchools(iTeam)
            CoachList.Item(intCoach).ContractYears = intYears(iTeam)
            CoachList.Item(intCoach).Level = iLevel
            TeamList.Item(iTeam).HumanOwned = True
        End If

    End Sub
End Class
