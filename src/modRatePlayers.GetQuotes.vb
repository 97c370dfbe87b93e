' Builds scouting text for one player by drawing random rows from the PlayerQuotes table and
' appending each matching quote to sStrengths or sWeaknesses, two strings declared outside this
' method. GetQuotes picks one of three tiers from lCreds, and each tier lets through a different
' set of rating codes (1 to 12) depending on the player's Position. For each code that is let
' through, it reads that code's QuoteIDs, works out the player's rating for that code, then tries
' up to 50 random rows. A row is kept only if the rating, position and height all fall within its
' ranges.
Imports System.Math

Partial Module modRatePlayers

    ''' <summary>
    ''' Callers read the result from sStrengths and sWeaknesses after this returns. At most one
    ''' quote is added per code, so a code that finds no match in 50 attempts adds nothing.
    ''' </summary>
    Private Sub GetQuotes(ByVal iPID As Integer, ByVal lCreds As Integer)

        Dim i As Integer, iCode As Integer
        Dim bFound As Boolean
        Dim iLowID As Integer
        Dim iHighID As Integer
        Dim iValue As Integer
        Dim iCnt As Integer, iCnt2 As Integer, iRnd As Integer
        Dim bAdd As Boolean
        Dim iLimit As Integer
        Dim lQuoteID As Integer, lQuoteCnt As Integer
        Dim dt As New List(Of Dictionary(Of String, Object))
        Dim iStrCnt As Integer
        Dim iWkCnt As Integer

        ' Both strings are cleared on every call, so quotes from an earlier player never carry
        ' over.
        sStrengths = ""
        sWeaknesses = ""
        iStrCnt = 0
        iWkCnt = 0

        Dim thisP As clsPlayer
        thisP = PlayerList.Item(iPID)

        ' A higher lCreds lets through more codes. At 1000 or more, only the choice between codes
        ' 2 and 3 depends on position. At 700 to 999, position also limits codes 5, 6, 7, 9 and
        ' 10, and codes 11 and 12 are dropped. Below 700, codes 2, 3, 8, 11 and 12 are always
        ' dropped.
        If lCreds >= 1000 Then '1500 Then

            For iCode = 1 To 12 '1 To 13

                bAdd = True
                ' Positions 1 to 3 get code 3 and positions 4 and up get code 2, so each player
                ' gets exactly one of the two.
                If iCode = 2 And thisP.Position < 4 Then
                    bAdd = False
                ElseIf iCode = 3 And thisP.Position > 3 Then
                    bAdd = False
                End If
                If bAdd = True Then

                    ' iLowID starts high so that the first QuoteID read replaces it. If no row has
                    ' this code, lQuoteCnt stays 0 and iLowID stays 10000, so every attempt below
                    ' asks for QuoteID 10000.
                    iLowID = 10000
                    iHighID = 0
                    lQuoteCnt = 0
                    ' The count and the lowest ID found here set the range for the random picks
                    ' below.
                    dt = g_defaultDB.loadDataListSQL("SELECT QuoteID FROM PlayerQuotes WHERE Code = " & iCode)
                    For Each iRow In dt
                        If iRow("QuoteID") < iLowID Then
                            iLowID = iRow("QuoteID")
                        End If
                        If iRow("QuoteID") > iHighID Then
                            iHighID = iRow("QuoteID")
                        End If
                        lQuoteCnt += 1
                    Next

                    If iCode = 1 Then
                        iValue = thisP.GetScoring(2)
                    ElseIf iCode = 2 Then
                        iValue = thisP.GetFGI(1)
                    ElseIf iCode = 3 Then
                        iValue = thisP.GetFGJ(1)
                    ElseIf iCode = 4 Then
                        iValue = thisP.GetFT(1)
                    ElseIf iCode = 5 Then
                        iValue = thisP.GetPassing(2)
                    ElseIf iCode = 6 Then
                        iValue = thisP.GetHandling(2)
                    ElseIf iCode = 7 Then
                        ' Rebounding blends the two ratings at 40/60 and truncates the result,
                        ' e.g. OReb 50 and DReb 70 give Int(20 + 42) = 62.
                        iValue = Int(thisP.GetOReb(2) * 0.4 + thisP.GetDReb(2) * 0.6)
                    ElseIf iCode = 8 Then
                        iValue = thisP.GetDefender(2)
                    ElseIf iCode = 9 Then
                        iValue = thisP.GetBlock(2)
                    ElseIf iCode = 10 Then
                        iValue = thisP.GetSteal(2)
                    ElseIf iCode = 11 Then
                        iValue = thisP.GetDrawFoul(1)
                    ElseIf iCode = 12 Then
                        iValue = thisP.GetBballIQ(1)
                    End If

                    bFound = False
                    iCnt2 = 0
                    ' The 50-attempt cap ends the loop even when no row in the range can match.
                    Do Until bFound = True Or iCnt2 = 50
                        iCnt2 += 1
                        ' Picks a QuoteID from iLowID to iLowID + lQuoteCnt - 1. For example, with
                        ' 5 rows starting at ID 101, Int(Rnd() * 5) gives 0 to 4, so the pick is
                        ' 101 to 105. An ID with no row returns an empty list and only uses up an
                        ' attempt.
                        iRnd = Int(Rnd() * lQuoteCnt) + iLowID
                        dt = g_defaultDB.loadDataListSQL("SELECT * FROM PlayerQuotes WHERE QuoteID = " & iRnd)

                        ' The dt.Count check comes first with AndAlso, so dt(0) is never read
                        ' after a miss. All three bounds are inclusive.
                        If dt.Count > 0 AndAlso (iValue >= dt(0).Item("Min") And iValue <= dt(0).Item("Max")) AndAlso (thisP.Position >= dt(0).Item("MinPos") And thisP.Position <= dt(0).Item("MaxPos")) AndAlso
                           (thisP.Height >= dt(0).Item("MinHT") And thisP.Height <= dt(0).Item("MaxHT")) Then
                            ' A row that passes the ranges but has neither Strength nor Weakness
                            ' set leaves bFound False, so the loop keeps drawing.
                            If dt(0).Item("Strength") = True Then
                                bFound = True
                                iStrCnt += 1
                                ' The counters span all codes in this call, so only the first
                                ' strength replaces the empty string and later ones are appended
                                ' after "... ".
                                If iStrCnt = 1 Then
                                    sStrengths = dt(0).Item("Quote")
                                Else
                                    sStrengths = sStrengths & "... " & dt(0).Item("Quote")
                                End If
                            ElseIf dt(0).Item("Weakness") = True Then
                                bFound = True
                                iWkCnt += 1
                                ' Weaknesses use their own counter, so the first weakness is
                                ' stored without a separator even when strengths already exist.
                                If iWkCnt = 1 Then
                                    sWeaknesses = dt(0).Item("Quote")
                                Else
                                    sWeaknesses = sWeaknesses & "... " & dt(0).Item("Quote")
                                End If
                            End If
                        End If
                    Loop
                End If
            Next iCode

        ElseIf lCreds >= 700 Then

            ' This tier keeps the code 2 and code 3 split by position from the top tier and adds
            ' further position limits.
            For iCode = 1 To 12 '1 To 13

                bAdd = True
                If iCode = 2 And thisP.Position < 4 Then
                    bAdd = False
                ElseIf iCode = 3 And thisP.Position > 3 Then
                    bAdd = False
                ElseIf iCode = 5 And thisP.Position > 4 Then
                    bAdd = False
                ElseIf iCode = 6 And thisP.Position > 2 Then
                    bAdd = False
                ElseIf iCode = 7 And thisP.Position < 3 Then
                    bAdd = False
                ElseIf iCode = 9 And thisP.Position < 4 Then
                    bAdd = False
                ElseIf iCode = 10 And thisP.Position > 3 Then
                    bAdd = False
                ElseIf iCode >= 11 Then
                    bAdd = False
                End If
                If bAdd = True Then

                    iLowID = 10000
                    iHighID = 0
                    lQuoteCnt = 0
                    ' This tier gathers the ID range exactly as the top tier does.
                    dt = g_defaultDB.loadDataListSQL("SELECT QuoteID FROM PlayerQuotes WHERE Code = " & iCode)
                    For Each iRow In dt
                        If iRow("QuoteID") < iLowID Then
                            iLowID = iRow("QuoteID")
                        End If
                        If iRow("QuoteID") > iHighID Then
                            iHighID = iRow("QuoteID")
                        End If
                        lQuoteCnt += 1
                    Next

                    If iCode = 1 Then
                        iValue = thisP.GetScoring(2)
                    ElseIf iCode = 2 Then
                        iValue = thisP.GetFGI(1)
                    ElseIf iCode = 3 Then
                        iValue = thisP.GetFGJ(1)
                    ElseIf iCode = 4 Then
                        iValue = thisP.GetFT(1)
                    ElseIf iCode = 5 Then
                        iValue = thisP.GetPassing(2)
                    ElseIf iCode = 6 Then
                        iValue = thisP.GetHandling(2)
                    ElseIf iCode = 7 Then
                        iValue = Int(thisP.GetOReb(2) * 0.4 + thisP.GetDReb(2) * 0.6)
                    ElseIf iCode = 8 Then
                        iValue = thisP.GetDefender(2)
                    ElseIf iCode = 9 Then
                        iValue = thisP.GetBlock(2)
                    ElseIf iCode = 10 Then
                        iValue = thisP.GetSteal(2)
                    ElseIf iCode = 11 Then
                        iValue = thisP.GetDrawFoul(1)
                    ElseIf iCode = 12 Then
                        iValue = thisP.GetBballIQ(1)
                    End If

                    bFound = False
                    iCnt2 = 0
                    ' This tier uses the same 50-attempt draw as the top tier.
                    Do Until bFound = True Or iCnt2 = 50
                        iCnt2 += 1
                        iRnd = Int(Rnd() * lQuoteCnt) + iLowID
                        dt = g_defaultDB.loadDataListSQL("SELECT * FROM PlayerQuotes WHERE QuoteID = " & iRnd)

                        ' This tier applies the same inclusive range checks on rating, position
                        ' and height as the top tier.
                        If dt.Count > 0 AndAlso (iValue >= dt(0).Item("Min") And iValue <= dt(0).Item("Max")) AndAlso (thisP.Position >= dt(0).Item("MinPos") And thisP.Position <= dt(0).Item("MaxPos")) AndAlso
                           (thisP.Height >= dt(0).Item("MinHT") And thisP.Height <= dt(0).Item("MaxHT")) Then
                            If dt(0).Item("Strength") = True Then
                                bFound = True
                                iStrCnt += 1
                                If iStrCnt = 1 Then
                                    sStrengths = dt(0).Item("Quote")
                                Else
                                    sStrengths = sStrengths & "... " & dt(0).Item("Quote")
                                End If
                            ElseIf dt(0).Item("Weakness") = True Then
                                bFound = True
                                iWkCnt += 1
                                If iWkCnt = 1 Then
                                    sWeaknesses = dt(0).Item("Quote")
                                Else
                                    sWeaknesses = sWeaknesses & "... " & dt(0).Item("Quote")
                                End If
                            End If
                        End If
                    Loop
                End If
            Next iCode

        Else

            ' Only codes 1 and 4 are used for every position in this lowest tier. Codes 5, 6, 7, 9
            ' and 10 depend on position.
            For iCode = 1 To 12 '1 To 13

                bAdd = True
                ' Both shooting codes are dropped here, so no player in this tier gets a code 2 or
                ' code 3 quote.
                If iCode = 2 Or iCode = 3 Then
                    bAdd = False
                ElseIf iCode = 5 And thisP.Position > 2 Then
                    bAdd = False
                ElseIf iCode = 6 And thisP.Position > 2 Then
                    bAdd = False
                ElseIf iCode = 7 And thisP.Position < 3 Then
                    bAdd = False
                ElseIf iCode = 8 Then
                    bAdd = False
                ElseIf iCode = 9 And thisP.Position < 4 Then
                    bAdd = False
                ElseIf iCode = 10 And thisP.Position > 3 Then
                    bAdd = False
                ElseIf iCode >= 11 Then
                    bAdd = False
                End If
                If bAdd = True Then

                    iLowID = 10000
                    iHighID = 0
                    lQuoteCnt = 0
                    ' If none of the allowed codes finds a match, both strings stay empty after
                    ' the reset at the top.
                    dt = g_defaultDB.loadDataListSQL("SELECT QuoteID FROM PlayerQuotes WHERE Code = " & iCode)
                    For Each iRow In dt
                        If iRow("QuoteID") < iLowID Then
                            iLowID = iRow("QuoteID")
                        End If
                        If iRow("QuoteID") > iHighID Then
                            iHighID = iRow("QuoteID")
                        End If
                        lQuoteCnt += 1
                    Next

                    If iCode = 1 Then
                        iValue = thisP.GetScoring(2)
                    ElseIf iCode = 2 Then
                        iValue = thisP.GetFGI(1)
                    ElseIf iCode = 3 Then
                        iValue = thisP.GetFGJ(1)
                    ElseIf iCode = 4 Then
                        iValue = thisP.GetFT(1)
                    ElseIf iCode = 5 Then
                        iValue = thisP.GetPassing(2)
                    ElseIf iCode = 6 Then
                        iValue = thisP.GetHandling(2)
                    ElseIf iCode = 7 Then
                        iValue = Int(thisP.GetOReb(2) * 0.4 + thisP.GetDReb(2) * 0.6)
                    ElseIf iCode = 8 Then
                        iValue = thisP.GetDefender(2)
                    ElseIf iCode = 9 Then
                        iValue = thisP.GetBlock(2)
                    ElseIf iCode = 10 Then
                        iValue = thisP.GetSteal(2)
                    ElseIf iCode = 11 Then
                        iValue = thisP.GetDrawFoul(1)
                    ElseIf iCode = 12 Then
                        iValue = thisP.GetBballIQ(1)
                    End If

                    bFound = False
                    iCnt2 = 0
                    ' Same 50-attempt cap as the other tiers.
                    Do Until bFound = True Or iCnt2 = 50
                        iCnt2 += 1
                        iRnd = Int(Rnd() * lQuoteCnt) + iLowID
                        dt = g_defaultDB.loadDataListSQL("SELECT * FROM PlayerQuotes WHERE QuoteID = " & iRnd)

                        If dt.Count > 0 AndAlso (iValue >= dt(0).Item("Min") And iValue <= dt(0).Item("Max")) AndAlso (thisP.Position >= dt(0).Item("MinPos") And thisP.Position <= dt(0).Item("MaxPos")) AndAlso
                           (thisP.Height >= dt(0).Item("MinHT") And thisP.Height <= dt(0).Item("MaxHT")) Then
                            If dt(0).Item("Strength") = True Then
                                bFound = True
                                iStrCnt += 1
                                If iStrCnt = 1 Then
                                    sStrengths = dt(0).Item("Quote")
                                Else
                                    sStrengths = sStrengths & "... " & dt(0).Item("Quote")
                                End If
                            ElseIf dt(0).Item("Weakness") = True Then
                                bFound = True
                                iWkCnt += 1
                                If iWkCnt = 1 Then
                                    sWeaknesses = dt(0).Item("Quote")
                                Else
                                    sWeaknesses = sWeaknesses & "... " & dt(0).Item("Quote")
                                End If
                            End If
                        End If
                    Loop
                End If
            Next iCode

        End If
        ' Only this local reference is cleared. The entry in PlayerList is left as it is.
        thisP = Nothing
    End Sub

End Module
