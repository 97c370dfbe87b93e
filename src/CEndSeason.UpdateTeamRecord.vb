' Records one player's value for one named statistic into one of six ranked record tables, chosen
' by scope ("team", "conf" or "league") and by "season" or "career". Each branch first finds the
' rank the value would take among slots 1 to 30. It then writes the player's name, team, value and
' the current League.SeasonID into slot 0 of that table. Only when a rank was found does it call
' the table's CascadeRecords with that rank, after slot 0 has been filled.
Imports EVVITO.ModDeclarations
Imports EVVITO.ModGlobals

Partial Public Class CEndSeason

    ''' <summary>
    ''' sRecord names the statistic inside each record entry, lPid is the player key, and iTeam is
    ''' the key of the team or conference table. iTeam is ignored for "league". If sMain or sType
    ''' matches none of the branches, nothing is changed.
    ''' </summary>
    Private Sub UpdateTeamRecord(ByVal sRecord As String, ByVal lPid As Integer, ByVal iTeam As Integer, ByVal dValue As Double, ByVal sType As String, ByVal sMain As String)

        Dim i As Integer
        Dim p As Integer
        Dim d As Integer
        Dim h As Integer


        ' Only the rank search compares against v. The value that is stored is dValue, so the two
        ' are always equal.
        Dim v As Double = dValue

        ' The team and conf branches each pick one table per team or conference through the
        ' CStr(iTeam) key. The league branch uses a single table.
        If sMain = "team" Then
            If sType = "season" Then

                ' d is the first ranked slot whose stored value is strictly less than the new one,
                ' or 0 if none is. Ties do not displace: with slots holding 50, 40, 30 and v = 40,
                ' slots 1 and 2 fail the test and d = 3. When nothing ranks lower, all 30 slots
                ' are read, so the table must have entries 0 to 30.
                d = 0
                For p = 1 To 30
                    If TeamSeasonRecordList.Item(CStr(iTeam)).Item(p).GetRecordValue(sRecord) < v Then
                        d = p
                        Exit For
                    End If
                Next

                ' The home and opponent fields are always stored as 0 in every branch.
                h = 0
                i = 0

                ' Slot 0 is overwritten on every call, even when d stays 0 and the value does not
                ' rank.
                With PlayerList.Item(CStr(lPid))
                    TeamSeasonRecordList.Item(CStr(iTeam)).Item(0).SetRecordFirstName(sRecord, .GetFirstName)
                    TeamSeasonRecordList.Item(CStr(iTeam)).Item(0).SetRecordLastName(sRecord, .GetLastName)
                    TeamSeasonRecordList.Item(CStr(iTeam)).Item(0).SetRecordHome(sRecord, h)
                    TeamSeasonRecordList.Item(CStr(iTeam)).Item(0).SetRecordOpp(sRecord, i)
                    TeamSeasonRecordList.Item(CStr(iTeam)).Item(0).SetRecordTeam(sRecord, iTeam)
                    TeamSeasonRecordList.Item(CStr(iTeam)).Item(0).SetRecordValue(sRecord, dValue)
                End With

                ' The year stamped is the league's current SeasonID, not a year tied to the value
                ' itself.
                TeamSeasonRecordList.Item(CStr(iTeam)).Item(0).SetRecordYear(sRecord, League.SeasonID)

                ' CascadeRecords receives only the rank d, so slot 0 must already hold the
                ' complete new entry by this point.
                If d > 0 Then
                    TeamSeasonRecordList.Item(CStr(iTeam)).CascadeRecords(sRecord, d)
                End If
            ElseIf sType = "career" Then

                ' The career team table uses the same rank search and staging as the season one,
                ' with the assignments to i and h in swapped order.
                d = 0
                For p = 1 To 30
                    If TeamCareerRecordList.Item(CStr(iTeam)).Item(p).GetRecordValue(sRecord) < v Then
                        d = p
                        Exit For
                    End If
                Next

                i = 0
                h = 0

                With PlayerList.Item(CStr(lPid))
                    TeamCareerRecordList.Item(CStr(iTeam)).Item(0).SetRecordFirstName(sRecord, .GetFirstName)
                    TeamCareerRecordList.Item(CStr(iTeam)).Item(0).SetRecordLastName(sRecord, .GetLastName)
                    TeamCareerRecordList.Item(CStr(iTeam)).Item(0).SetRecordHome(sRecord, h)
                    TeamCareerRecordList.Item(CStr(iTeam)).Item(0).SetRecordOpp(sRecord, i)
                    TeamCareerRecordList.Item(CStr(iTeam)).Item(0).SetRecordTeam(sRecord, iTeam)
                    TeamCareerRecordList.Item(CStr(iTeam)).Item(0).SetRecordValue(sRecord, dValue)
                End With

                TeamCareerRecordList.Item(CStr(iTeam)).Item(0).SetRecordYear(sRecord, League.SeasonID)

                If d > 0 Then
                    TeamCareerRecordList.Item(CStr(iTeam)).CascadeRecords(sRecord, d)
                End If
            End If
        ElseIf sMain = "conf" Then
            ' For conferences, iTeam keys the conference table. The team stored, however, is the
            ' player's own TeamID rather than iTeam.
            If sType = "season" Then

                d = 0
                For p = 1 To 30
                    If ConfSeasonRecordList.Item(CStr(iTeam)).Item(p).GetRecordValue(sRecord) < v Then
                        d = p
                        Exit For
                    End If
                Next

                h = 0
                i = 0

                With PlayerList.Item(CStr(lPid))
                    ConfSeasonRecordList.Item(CStr(iTeam)).Item(0).SetRecordFirstName(sRecord, .GetFirstName)
                    ConfSeasonRecordList.Item(CStr(iTeam)).Item(0).SetRecordLastName(sRecord, .GetLastName)
                    ConfSeasonRecordList.Item(CStr(iTeam)).Item(0).SetRecordHome(sRecord, h)
                    ConfSeasonRecordList.Item(CStr(iTeam)).Item(0).SetRecordOpp(sRecord, i)
                    ' The team comes from the player's TeamID, so the conference entry shows which
                    ' club the player belonged to.
                    ConfSeasonRecordList.Item(CStr(iTeam)).Item(0).SetRecordTeam(sRecord, PlayerList.Item(lPid).TeamID)
                    ConfSeasonRecordList.Item(CStr(iTeam)).Item(0).SetRecordValue(sRecord, dValue)
                End With

                ConfSeasonRecordList.Item(CStr(iTeam)).Item(0).SetRecordYear(sRecord, League.SeasonID)

                If d > 0 Then
                    ConfSeasonRecordList.Item(CStr(iTeam)).CascadeRecords(sRecord, d)
                End If
            ElseIf sType = "career" Then

                ' This branch uses the same first-lower-slot search over ranks 1 to 30, here on
                ' the conference career table.
                d = 0
                For p = 1 To 30
                    If ConfCareerRecordList.Item(CStr(iTeam)).Item(p).GetRecordValue(sRecord) < v Then
                        d = p
                        Exit For
                    End If
                Next

                i = 0
                h = 0

                With PlayerList.Item(CStr(lPid))
                    ConfCareerRecordList.Item(CStr(iTeam)).Item(0).SetRecordFirstName(sRecord, .GetFirstName)
                    ConfCareerRecordList.Item(CStr(iTeam)).Item(0).SetRecordLastName(sRecord, .GetLastName)
                    ConfCareerRecordList.Item(CStr(iTeam)).Item(0).SetRecordHome(sRecord, h)
                    ConfCareerRecordList.Item(CStr(iTeam)).Item(0).SetRecordOpp(sRecord, i)
                    ' As in the conference season branch, the stored team is the player's TeamID.
                    ConfCareerRecordList.Item(CStr(iTeam)).Item(0).SetRecordTeam(sRecord, PlayerList.Item(lPid).TeamID)
                    ConfCareerRecordList.Item(CStr(iTeam)).Item(0).SetRecordValue(sRecord, dValue)
                End With

                ConfCareerRecordList.Item(CStr(iTeam)).Item(0).SetRecordYear(sRecord, League.SeasonID)

                If d > 0 Then
                    ConfCareerRecordList.Item(CStr(iTeam)).CascadeRecords(sRecord, d)
                End If
            End If
        ElseIf sMain = "league" Then
            ' The league tables are single lists with no team or conference key. CascadeRecords is
            ' therefore called on the list itself.
            If sType = "season" Then

                d = 0
                For p = 1 To 30
                    If LeagueSeasonRecord.Item(p).GetRecordValue(sRecord) < v Then
                        d = p
                        Exit For
                    End If
                Next

                ' i now carries the player's TeamID and is stored as the team, not as the
                ' opponent.
                i = PlayerList.Item(lPid).TeamID
                h = 0
                ' p is reused after the loop has set d. Resetting it to 0 makes the opponent field
                ' 0, as in the other branches.
                p = 0

                With PlayerList.Item(CStr(lPid))
                    LeagueSeasonRecord.Item(0).SetRecordFirstName(sRecord, .GetFirstName)
                    LeagueSeasonRecord.Item(0).SetRecordLastName(sRecord, .GetLastName)
                    LeagueSeasonRecord.Item(0).SetRecordHome(sRecord, h)
                    LeagueSeasonRecord.Item(0).SetRecordOpp(sRecord, p)
                    LeagueSeasonRecord.Item(0).SetRecordTeam(sRecord, i)
                    LeagueSeasonRecord.Item(0).SetRecordValue(sRecord, dValue)
                End With

                LeagueSeasonRecord.Item(0).SetRecordYear(sRecord, League.SeasonID)

                If d > 0 Then
                    LeagueSeasonRecord.CascadeRecords(sRecord, d)
                End If
            ElseIf sType = "career" Then

                ' The rank search over the league career list follows the same rule: strictly
                ' lower value, first match wins, and d is 0 when no slot qualifies.
                d = 0
                For p = 1 To 30
                    If LeagueCareerRecord.Item(p).GetRecordValue(sRecord) < v Then
                        d = p
                        Exit For
                    End If
                Next

                i = PlayerList.Item(lPid).TeamID
                ' p is reset after the search so that it can serve as the zero opponent value. The
                ' loop's last value must not leak into the record.
                p = 0
                h = 0

                With PlayerList.Item(CStr(lPid))
                    LeagueCareerRecord.Item(0).SetRecordFirstName(sRecord, .GetFirstName)
                    LeagueCareerRecord.Item(0).SetRecordLastName(sRecord, .GetLastName)
                    LeagueCareerRecord.Item(0).SetRecordHome(sRecord, h)
                    LeagueCareerRecord.Item(0).SetRecordOpp(sRecord, p)
                    LeagueCareerRecord.Item(0).SetRecordTeam(sRecord, i)
                    LeagueCareerRecord.Item(0).SetRecordValue(sRecord, dValue)
                End With

                LeagueCareerRecord.Item(0).SetRecordYear(sRecord, League.SeasonID)

                ' When d is 0 the value ranks below all 30 slots. Only slot 0 is changed and no
                ' cascade runs.
                If d > 0 Then
                    LeagueCareerRecord.CascadeRecords(sRecord, d)
                End If
            End If
        End If
    End Sub

End Class
