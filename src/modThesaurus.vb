''' <summary>
''' Maps one of three fixed headline keywords to a verb phrase picked at random from that keyword's
''' own list. GetSynonym first matches the keyword by exact string equality. It then asks
''' ModGlobals.RandomRange for a number and walks an If/ElseIf chain in which each number selects
''' one phrase. GetSynonym keeps no state of its own, so repeated calls with the same keyword may
''' return the same phrase or different ones.
''' </summary>
Module modThesaurus
    ''' <summary>
    ''' Returns a randomly chosen headline verb phrase for "defeat", "blowout" or "upset". Each
    ''' phrase is a third-person present form, so it fits between two team names. Any other word
    ''' returns an empty string. sWord is only read, never changed.
    ''' </summary>
    Public Function GetSynonym(ByRef sWord As String) As String
        ' Holds the random draw for whichever keyword matched; it stays unused when the keyword is
        ' not recognized, because no draw is made in that case.
        Dim i As Integer
        ' The keywords are tested in the order defeat, blowout, upset. They are distinct strings,
        ' so at most one branch runs, and an unmatched word draws no random number at all.
        If sWord = "defeat" Then
            ' Each branch number maps to one phrase. To add a phrase, raise the upper bound here
            ' and add a matching branch.
            i = ModGlobals.RandomRange(1, 23)
            ' The chain checks i against each number in turn, so a draw of 7 fails the first six
            ' tests and returns "prevails over". The first match wins, and each branch sets the
            ' result exactly once.
            If i = 1 Then
                GetSynonym = "defeats"
            ElseIf i = 2 Then
                GetSynonym = "KOs"
            ElseIf i = 3 Then
                GetSynonym = "beats"
            ElseIf i = 4 Then
                GetSynonym = "bests"
            ElseIf i = 5 Then
                GetSynonym = "halts"
            ElseIf i = 6 Then
                GetSynonym = "downs"
            ElseIf i = 7 Then
                GetSynonym = "prevails over"
            ElseIf i = 8 Then
                GetSynonym = "drops"
            ElseIf i = 9 Then
                GetSynonym = "topples"
            ElseIf i = 10 Then
                GetSynonym = "rolls past"
            ElseIf i = 11 Then
                GetSynonym = "outplays"
            ElseIf i = 12 Then
                GetSynonym = "overpowers"
            ElseIf i = 13 Then
                GetSynonym = "conquers"
            ElseIf i = 14 Then
                GetSynonym = "finishes off"
            ElseIf i = 15 Then
                GetSynonym = "edges"
            ElseIf i = 16 Then
                GetSynonym = "victorious over"
            ElseIf i = 17 Then
                GetSynonym = "edges out"
            ElseIf i = 18 Then
                GetSynonym = "foils"
            ElseIf i = 19 Then
                GetSynonym = "thwarts"
            ElseIf i = 20 Then
                GetSynonym = "nixes"
            ElseIf i = 21 Then
                GetSynonym = "stops"
            ElseIf i = 22 Then
                GetSynonym = "stalls"
            ElseIf i = 23 Then
                GetSynonym = "triumphs over"
            Else
                ' Reached only if the draw falls outside the listed numbers, so the function still
                ' returns a phrase from the list instead of no value.
                GetSynonym = "defeats"
            End If
        ElseIf sWord = "blowout" Then
            ' The blowout list is the longest, so repeated blowout headlines are the least likely
            ' to repeat the same verb.
            i = ModGlobals.RandomRange(1, 33)
            ' Same pattern as the defeat chain: a draw of 20 returns "pounds". The bounds passed
            ' to RandomRange must match the highest branch number. If they are lower, the last
            ' phrases can never be picked; if they are higher, the extra draws fall through to the
            ' fallback below.
            If i = 1 Then
                GetSynonym = "blows out"
            ElseIf i = 2 Then
                GetSynonym = "beats up"
            ElseIf i = 3 Then
                GetSynonym = "crushes"
            ElseIf i = 4 Then
                GetSynonym = "decimates"
            ElseIf i = 5 Then
                GetSynonym = "demolishes"
            ElseIf i = 6 Then
                GetSynonym = "mows down"
            ElseIf i = 7 Then
                GetSynonym = "obliterates"
            ElseIf i = 8 Then
                GetSynonym = "runs over"
            ElseIf i = 9 Then
                GetSynonym = "steamrolls"
            ElseIf i = 10 Then
                GetSynonym = "torpedos"
            ElseIf i = 11 Then
                GetSynonym = "trashes"
            ElseIf i = 12 Then
                GetSynonym = "slaughters"
            ElseIf i = 13 Then
                GetSynonym = "smashes"
            ElseIf i = 14 Then
                GetSynonym = "whips"
            ElseIf i = 15 Then
                GetSynonym = "wipes out"
            ElseIf i = 16 Then
                GetSynonym = "clobbers"
            ElseIf i = 17 Then
                GetSynonym = "drubs"
            ElseIf i = 18 Then
                GetSynonym = "lambastes"
            ElseIf i = 19 Then
                GetSynonym = "pastes"
            ElseIf i = 20 Then
                GetSynonym = "pounds"
            ElseIf i = 21 Then
                GetSynonym = "pulverizes"
            ElseIf i = 22 Then
                GetSynonym = "thrashes"
            ElseIf i = 23 Then
                GetSynonym = "trounces"
            ElseIf i = 24 Then
                GetSynonym = "wallops"
            ElseIf i = 25 Then
                GetSynonym = "waxes"
            ElseIf i = 26 Then
                GetSynonym = "whacks"
            ElseIf i = 27 Then
                GetSynonym = "beats down"
            ElseIf i = 28 Then
                GetSynonym = "owns"
            ElseIf i = 29 Then
                GetSynonym = "dominates"
            ElseIf i = 30 Then
                GetSynonym = "squashes"
            ElseIf i = 31 Then
                GetSynonym = "skunks"
            ElseIf i = 32 Then
                GetSynonym = "routs"
            ElseIf i = 33 Then
                GetSynonym = "schools"
            Else
                ' Draws outside 1 to 33 land here and give the same phrase as the first branch.
                GetSynonym = "blows out"
            End If
        ElseIf sWord = "upset" Then
            ' The upset phrases stress surprise rather than margin. They are meant for wins where
            ' the favorite loses.
            i = ModGlobals.RandomRange(1, 16)
            ' A draw of 16 gives "puts away", the last branch.
            If i = 1 Then
                GetSynonym = "upsets"
            ElseIf i = 2 Then
                GetSynonym = "surprises"
            ElseIf i = 3 Then
                GetSynonym = "shocks"
            ElseIf i = 4 Then
                GetSynonym = "stuns"
            ElseIf i = 5 Then
                GetSynonym = "dazes"
            ElseIf i = 6 Then
                GetSynonym = "shakes up"
            ElseIf i = 7 Then
                GetSynonym = "startles"
            ElseIf i = 8 Then
                GetSynonym = "perplexes"
            ElseIf i = 9 Then
                GetSynonym = "boggles"
            ElseIf i = 10 Then
                GetSynonym = "floors"
            ElseIf i = 11 Then
                GetSynonym = "dazzles"
            ElseIf i = 12 Then
                GetSynonym = "amazes"
            ElseIf i = 13 Then
                GetSynonym = "mystifies"
            ElseIf i = 14 Then
                GetSynonym = "puzzles"
            ElseIf i = 15 Then
                GetSynonym = "stumps"
            ElseIf i = 16 Then
                GetSynonym = "puts away"
            Else
                ' As in the other chains, this keeps the result non-empty for any draw the
                ' branches do not cover.
                GetSynonym = "upsets"
            End If
        Else
            ' The empty string is the only result that tells a caller the keyword has no list;
            ' every recognized keyword returns a non-empty phrase.
            GetSynonym = ""
        End If
    End Function

End Module
