' Fills module-level arrays with US first and last names and their frequencies, plus high schools
' with their hometown, state and region. It then draws weighted random names and builds HTML
' snippets for flags, play-style badges and star ratings. GetUSDatabaseInfo has to run before
' GetFirstName or GetLastName is called with bUS True, because those calls draw against the
' frequency totals it computes and walk the arrays it fills. Names for other countries bypass the
' arrays and are drawn from per-country database rows on each call. The HTML builders read records
' from PlayerList or RecruitList and return markup strings built from icon class names.
Option Explicit On
Imports ElectricUI.Au.DataAccess
Imports System.Data.SQLite

Partial Module ModGlobals

    'NAME FUNCTIONS
    Public Sub GetUSDatabaseInfo()

        ' Rebuilds every cached lookup from scratch. The clearing loops run first so that a
        ' repeated call leaves no entries from an earlier load past the new counts. Three queries
        ' then refill the arrays from position 1 upward, and the frequency totals are summed last.
        ' i serves as both loop counter and fill position throughout.
        Dim i As Integer = 0
        Dim j As Integer
        Dim listData As New List(Of Dictionary(Of String, Object))

        ' Slots 1 to 4000 of each name array are blanked. Index 0 is never filled by this code, so
        ' each count equals the last filled index.
        dbFirstNameCount = 0
        dbLastNameCount = 0
        For i = 1 To 4000
            dbFirstNames(i) = ""
            dbFirstNamesFreq(i) = 0
            dbLastNames(i) = ""
            dbLastNamesFreq(i) = 0
        Next

        ' High school slots 1 to 14000 are cleared, matching the cap applied when the rows are
        ' loaded below.
        dbHighSchoolCount = 0
        For i = 1 To 14000
            dbHighSchools(i) = ""
            dbHometown(i) = ""
            dbState(i) = ""
            dbRegion(i) = 0
        Next

        ' The split arrays group schools and towns by state number. dbSplitCounts(s) holds how
        ' many entries state s has, and rows 1 to 1000 of each of the 50 state slots are cleared
        ' here.
        For i = 1 To 50
            dbSplitCounts(i) = 0
            For j = 1 To 1000
                dbSplitSchools(i, j) = ""
                dbSplitTowns(i, j) = ""
            Next
        Next

        ' Names are stored in the order the query returns them. The Id column is not read, so
        ' array position alone ties a name to its frequency.
        listData = g_defaultDB.loadDataListSQL("SELECT Id, FirstName, Frequency FROM USFirstName")
        i = 0

        For Each d As Dictionary(Of String, Object) In listData
            i += 1
            dbFirstNames(i) = CStr(d("FirstName"))
            dbFirstNamesFreq(i) = CInt(d("Frequency"))
        Next
        ' The count is the last filled position, so dbFirstNames and dbFirstNamesFreq share
        ' indices 1 to dbFirstNameCount one to one.
        dbFirstNameCount = i

        ' Last names are loaded the same way into their own parallel arrays, with their own count.
        listData = g_defaultDB.loadDataListSQL("SELECT Id, LastName, Frequency FROM USLastName")
        i = 0

        For Each d As Dictionary(Of String, Object) In listData
            i += 1
            dbLastNames(i) = CStr(d("LastName"))
            dbLastNamesFreq(i) = CInt(d("Frequency"))
        Next
        dbLastNameCount = i

        ' SELECT * is read by column name, so each row needs HighSchool, Hometown, State and
        ' Region values, and Region must convert with CInt.
        listData = g_defaultDB.loadDataListSQL("SELECT * FROM HighSchools")
        i = 0

        For Each d As Dictionary(Of String, Object) In listData
            ' Rows past the 14000th are skipped rather than stored, so the count stays within the
            ' range cleared above.
            If i < 14000 Then
                i += 1
                dbHighSchools(i) = CStr(d("HighSchool"))
                dbHometown(i) = CStr(d("Hometown"))
                dbState(i) = CStr(d("State"))
                dbRegion(i) = CInt(d("Region"))
                ' GetStateNumber turns the state text into the first index of the split arrays.
                ' The per-state count is incremented before it is used as the row, so each state's
                ' entries start at 1. For example, the second school read for a state numbered 5
                ' lands in dbSplitSchools(5, 2), with its town in dbSplitTowns(5, 2).
                dbSplitCounts(GetStateNumber(CStr(d("State")))) += 1
                dbSplitSchools(GetStateNumber(CStr(d("State"))), dbSplitCounts(GetStateNumber(CStr(d("State"))))) = CStr(d("HighSchool"))
                dbSplitTowns(GetStateNumber(CStr(d("State"))), dbSplitCounts(GetStateNumber(CStr(d("State"))))) = CStr(d("HomeTown"))
            End If
        Next

        ' These totals are the upper bounds of the weighted draws in GetFirstName and GetLastName.
        ' They are summed only here, after both name arrays are filled.
        dbTotalFNFreq = 0
        dbTotalLNFreq = 0
        For i = 1 To dbFirstNameCount
            dbTotalFNFreq += dbFirstNamesFreq(i)
        Next
        For i = 1 To dbLastNameCount
            dbTotalLNFreq += dbLastNamesFreq(i)
        Next

    End Sub

    ''' <summary>
    ''' Picks a first name with probability proportional to its frequency. A random value between 1
    ''' and the total frequency is drawn, then frequencies are added in order until the running
    ''' total reaches it. US names come from the arrays filled by GetUSDatabaseInfo. Other countries
    ''' are read from the NonUSFirstName rows whose Country matches sCountry, queried on every call.
    ''' In the US branch, sName stays Nothing if the loop never reaches the draw.
    ''' </summary>
    Public Function GetFirstName(ByVal bUS As Boolean, ByVal sCountry As String) As String
        Dim sName As String = Nothing
        Dim iID As Integer
        Dim i As Integer
        Dim listData As New List(Of Dictionary(Of String, Object))
        Dim lTotalFreq As Long = 0
        Dim lRand As Long
        Dim lRunTotal As Long

        If bUS Then
            ' CInt raises OverflowException if the stored total exceeds the Integer range. Worked
            ' example with frequencies 5, 3 and 2: the total is 10, and a draw of 7 passes the
            ' first name (running total 5) and stops at the second (running total 8).
            lRand = RandomRange(1, CInt(dbTotalFNFreq))
            lRunTotal = 0
            For i = 1 To dbFirstNameCount
                lRunTotal += dbFirstNamesFreq(i)
                If lRand <= lRunTotal Then
                    sName = dbFirstNames(i)
                    ' Setting the counter to the last index ends the For loop after this pass.
                    ' Without it, every later name would also satisfy lRand <= lRunTotal and
                    ' overwrite sName, so the last name would be returned for any draw within the
                    ' total.
                    i = dbFirstNameCount
                End If
            Next
        Else
            ' Single quotes in the country are doubled so the value stays inside the SQL string
            ' literal. The result holds every row for that country, which is scanned twice: once
            ' to sum and once to pick.
            listData = g_defaultDB.loadDataListSQL("SELECT Id, FirstName, Frequency FROM NonUSFirstName WHERE Country = '" & Replace(sCountry, "'", "''") & "'")
            For Each d As Dictionary(Of String, Object) In listData
                ' d("Frequency") is an Object, so the addition is late bound before CLng converts
                ' the sum.
                lTotalFreq = CLng(lTotalFreq + d("Frequency"))
            Next

            ' When the country has no rows, the total is 0 and this call receives a range of 1 to
            ' 0. Whatever it returns, the scan below has no rows to match, and iID keeps its
            ' default of 0.
            lRand = RandomRange(1, CInt(lTotalFreq))
            lRunTotal = 0
            For Each d As Dictionary(Of String, Object) In listData
                lRunTotal = CLng(lRunTotal + d("Frequency"))
                If lRand <= lRunTotal Then
                    ' Only the Id is kept here, and the name itself is fetched by the query below.
                    ' Exit For stops at the first row whose running total reaches the draw, which
                    ' is the same rule the US branch applies.
                    iID = CInt(d("Id"))
                    Exit For
                End If
            Next

            ' listData(0) requires this query to return a row. On an empty List, the indexing
            ' throws ArgumentOutOfRangeException, for example when iID stayed 0 and no row has
            ' that Id.
            listData = g_defaultDB.loadDataListSQL("SELECT FirstName FROM NonUSFirstName WHERE Id = " & CStr(iID))
            sName = CStr(listData(0)("FirstName"))
        End If

        ' In the non-US branch, sName is set only from the Id query, so a failed draw surfaces as
        ' the exception above rather than as Nothing.
        GetFirstName = sName
    End Function

    ''' <summary>
    ''' Mirrors GetFirstName step for step, but uses the last-name arrays, dbTotalLNFreq and the
    ''' NonUSLastName table. A change to the weighted-draw logic in one function has to be repeated
    ''' in the other to keep both distributions built the same way.
    ''' </summary>
    Public Function GetLastName(ByVal bUS As Boolean, ByVal sCountry As String) As String
        Dim sName As String = Nothing
        Dim iID As Integer
        Dim i As Integer
        Dim listData As New List(Of Dictionary(Of String, Object))
        Dim lTotalFreq As Long = 0
        Dim lRand As Long
        Dim lRunTotal As Long

        If bUS Then
            lRand = RandomRange(1, CInt(dbTotalLNFreq))
            lRunTotal = 0
            For i = 1 To dbLastNameCount
                lRunTotal += dbLastNamesFreq(i)
                If lRand <= lRunTotal Then
                    sName = dbLastNames(i)
                    ' Ends the loop after the match for the same reason as in GetFirstName: later
                    ' entries would otherwise overwrite the chosen name.
                    i = dbLastNameCount
                End If
            Next
        Else
            ' Quotes in sCountry are doubled before being placed in the SQL literal, exactly as
            ' for first names.
            listData = g_defaultDB.loadDataListSQL("SELECT Id, LastName, Frequency FROM NonUSLastName WHERE Country = '" & Replace(sCountry, "'", "''") & "'")
            For Each d As Dictionary(Of String, Object) In listData
                lTotalFreq = CLng(lTotalFreq + d("Frequency"))
            Next

            lRand = RandomRange(1, CInt(lTotalFreq))
            lRunTotal = 0
            For Each d As Dictionary(Of String, Object) In listData
                lRunTotal = CLng(lRunTotal + d("Frequency"))
                If lRand <= lRunTotal Then
                    iID = CInt(d("Id"))
                    Exit For
                End If
            Next

            ' Fetches the chosen last name by Id. An empty result here throws on listData(0), just
            ' as in GetFirstName.
            listData = g_defaultDB.loadDataListSQL("SELECT LastName FROM NonUSLastName WHERE Id = " & CStr(iID))
            sName = CStr(listData(0)("LastName"))
        End If

        GetLastName = sName
    End Function

    'LIST CODE
    Public Function GetFlagCode(ByVal iID As Integer, ByVal iType As Integer) As String
        ' Returns an HTML flag icon for a country number. iType selects the source: 1 reads
        ' PlayerList, 2 skips the lookup and uses country 1, and any other value reads
        ' RecruitList, with iID as the key passed to Item. Each of the numbers 1 to 84 maps to one
        ' fixed markup string. The exception is 82, which, like any number outside that range,
        ' yields an empty string.
        Dim sCode As String
        Dim iCountry As Integer

        If iType = 1 Then
            iCountry = PlayerList.Item(iID).Country
        ElseIf iType = 2 Then
            ' With iType 2 no list is touched, so iID is ignored and the result is always the
            ' markup for country 1.
            iCountry = 1
        Else
            iCountry = RecruitList.Item(iID).Country
        End If

        ' Each branch wraps a class name in an i element with flag appended to the class. Country
        ' 31 is the one entry whose class holds two words before flag.
        If iCountry = 1 Then
            sCode = "<i class='us flag'></i>"
        ElseIf iCountry = 2 Then
            sCode = "<i class='ba flag'></i>"
        ElseIf iCountry = 3 Then
            sCode = "<i class='be flag'></i>"
        ElseIf iCountry = 4 Then
            sCode = "<i class='bg flag'></i>"
        ElseIf iCountry = 5 Then
            sCode = "<i class='hr flag'></i>"
        ElseIf iCountry = 6 Then
            sCode = "<i class='ee flag'></i>"
        ElseIf iCountry = 7 Then
            sCode = "<i class='fr flag'></i>"
        ElseIf iCountry = 8 Then
            sCode = "<i class='de flag'></i>"
        ElseIf iCountry = 9 Then
            sCode = "<i class='gr flag'></i>"
        ElseIf iCountry = 10 Then
            sCode = "<i class='nl flag'></i>"
        ElseIf iCountry = 11 Then
            sCode = "<i class='il flag'></i>"
        ElseIf iCountry = 12 Then
            sCode = "<i class='it flag'></i>"
        ElseIf iCountry = 13 Then
            sCode = "<i class='lv flag'></i>"
        ElseIf iCountry = 14 Then
            sCode = "<i class='lt flag'></i>"
        ElseIf iCountry = 15 Then
            sCode = "<i class='pl flag'></i>"
        ElseIf iCountry = 16 Then
            sCode = "<i class='ru flag'></i>"
        ElseIf iCountry = 17 Then
            sCode = "<i class='rs flag'></i>"
        ElseIf iCountry = 18 Then
            sCode = "<i class='si flag'></i>"
        ElseIf iCountry = 19 Then
            sCode = "<i class='es flag'></i>"
        ElseIf iCountry = 20 Then
            sCode = "<i class='tr flag'></i>"
        ElseIf iCountry = 21 Then
            sCode = "<i class='cn flag'></i>"
        ElseIf iCountry = 22 Then
            sCode = "<i class='br flag'></i>"
        ElseIf iCountry = 23 Then
            sCode = "<i class='ar flag'></i>"
        ElseIf iCountry = 24 Then
            sCode = "<i class='au flag'></i>"
        ElseIf iCountry = 25 Then
            sCode = "<i class='cz flag'></i>"
        ElseIf iCountry = 26 Then
            sCode = "<i class='ca flag'></i>"
        ElseIf iCountry = 27 Then
            sCode = "<i class='sn flag'></i>"
        ElseIf iCountry = 28 Then
            sCode = "<i class='ph flag'></i>"
        ElseIf iCountry = 29 Then
            sCode = "<i class='sd flag'></i>"
        ElseIf iCountry = 30 Then
            sCode = "<i class='pr flag'></i>"
        ElseIf iCountry = 31 Then
            sCode = "<i class='gb eng flag'></i>"
        ElseIf iCountry = 32 Then
            sCode = "<i class='cd flag'></i>"
        ElseIf iCountry = 33 Then
            sCode = "<i class='ir flag'></i>"
        ElseIf iCountry = 34 Then
            sCode = "<i class='dk flag'></i>"
        ElseIf iCountry = 35 Then
            sCode = "<i class='cm flag'></i>"
        ElseIf iCountry = 36 Then
            sCode = "<i class='mx flag'></i>"
        ElseIf iCountry = 37 Then
            sCode = "<i class='nz flag'></i>"
        ElseIf iCountry = 38 Then
            sCode = "<i class='ch flag'></i>"
        ElseIf iCountry = 39 Then
            sCode = "<i class='fi flag'></i>"
        ElseIf iCountry = 40 Then
            sCode = "<i class='ht flag'></i>"
        ElseIf iCountry = 41 Then
            sCode = "<i class='do flag'></i>"
        ElseIf iCountry = 42 Then
            sCode = "<i class='ua flag'></i>"
        ElseIf iCountry = 43 Then
            sCode = "<i class='tz flag'></i>"
        ElseIf iCountry = 44 Then
            sCode = "<i class='se flag'></i>"
        ElseIf iCountry = 45 Then
            sCode = "<i class='ng flag'></i>"
        ElseIf iCountry = 46 Then
            sCode = "<i class='jp flag'></i>"
        ElseIf iCountry = 47 Then
            sCode = "<i class='by flag'></i>"
        ElseIf iCountry = 48 Then
            sCode = "<i class='ve flag'></i>"
        ElseIf iCountry = 49 Then
            sCode = "<i class='jm flag'></i>"
        ElseIf iCountry = 50 Then
            sCode = "<i class='cv flag'></i>"
        ElseIf iCountry = 51 Then
            sCode = "<i class='tn flag'></i>"
        ElseIf iCountry = 52 Then
            sCode = "<i class='in flag'></i>"
        ElseIf iCountry = 53 Then
            sCode = "<i class='mk flag'></i>"
        ElseIf iCountry = 54 Then
            sCode = "<i class='me flag'></i>"
        ElseIf iCountry = 55 Then
            sCode = "<i class='gh flag'></i>"
        ElseIf iCountry = 56 Then
            sCode = "<i class='bs flag'></i>"
        ElseIf iCountry = 57 Then
            sCode = "<i class='ml flag'></i>"
        ElseIf iCountry = 58 Then
            sCode = "<i class='at flag'></i>"
        ElseIf iCountry = 59 Then
            sCode = "<i class='eg flag'></i>"
        ElseIf iCountry = 60 Then
            sCode = "<i class='uy flag'></i>"
        ElseIf iCountry = 61 Then
            sCode = "<i class='pa flag'></i>"
        ElseIf iCountry = 62 Then
            sCode = "<i class='cu flag'></i>"
        ElseIf iCountry = 63 Then
            sCode = "<i class='no flag'></i>"
        ElseIf iCountry = 64 Then
            sCode = "<i class='ie flag'></i>"
        ElseIf iCountry = 65 Then
            sCode = "<i class='tt flag'></i>"
        ElseIf iCountry = 66 Then
            sCode = "<i class='hu flag'></i>"
        ElseIf iCountry = 67 Then
            sCode = "<i class='ma flag'></i>"
        ElseIf iCountry = 68 Then
            sCode = "<i class='mq flag'></i>"
        ElseIf iCountry = 69 Then
            sCode = "<i class='vc flag'></i>"
        ElseIf iCountry = 70 Then
            sCode = "<i class='gp flag'></i>"
        ElseIf iCountry = 71 Then
            sCode = "<i class='ro flag'></i>"
        ElseIf iCountry = 72 Then
            sCode = "<i class='is flag'></i>"
        ElseIf iCountry = 73 Then
            sCode = "<i class='vi flag'></i>"
        ElseIf iCountry = 74 Then
            sCode = "<i class='gy flag'></i>"
        ElseIf iCountry = 75 Then
            sCode = "<i class='lu flag'></i>"
        ElseIf iCountry = 76 Then
            sCode = "<i class='lb flag'></i>"
        ElseIf iCountry = 77 Then
            sCode = "<i class='ga flag'></i>"
        ElseIf iCountry = 78 Then
            sCode = "<i class='za flag'></i>"
        ElseIf iCountry = 79 Then
            sCode = "<i class='ge flag'></i>"
        ElseIf iCountry = 80 Then
            sCode = "<i class='kr flag'></i>"
        ElseIf iCountry = 81 Then
            sCode = "<i class='cy flag'></i>"
        ElseIf iCountry = 82 Then
            ' Country 82 has no flag markup and returns an empty string, the same as the Else case
            ' below.
            sCode = ""
        ElseIf iCountry = 83 Then
            sCode = "<i class='ao flag'></i>"
        ElseIf iCountry = 84 Then
            sCode = "<i class='gn flag'></i>"
        Else
            sCode = ""
        End If

        GetFlagCode = sCode
    End Function
    ''' <summary>
    ''' Builds play-style badge markup for a player from eight rating tests, each written
    ''' identically in all three layouts. "roster" emits only the earned badges, inline.
    ''' "playercard" emits a four-column grid of eight cells, with earned icons tinted sColor and
    ''' the rest grey at 30% opacity. "recruitcard" emits an eight-column grid with earned icons in
    ''' blue. Any other sFromLocation returns an empty string. The thresholds are repeated in each
    ''' layout, so changing one rule means editing it in all three places.
    ''' </summary>
    Public Function GetTypeCode(ByVal iID As Integer, ByVal sFromLocation As String, ByVal sColor As String) As String
        Dim sCode As String

        sCode = ""
        If sFromLocation = "roster" Then
            With PlayerList.Item(iID)
                ' On the roster, badges appear only when GetScoring(3) is above zero; otherwise
                ' the result stays empty.
                If .GetScoring(3) > 0 Then
                    If .GetScoring(1) >= 40 Then
                        sCode = sCode & "<span data-tooltip='Bucket Getter' data-position='bottom right' data-inverted=''><i class='fill icon'></i></span>"
                    End If
                    ' And and Or do not short-circuit in VB, so both getters run every time, and
                    ' both conditions must hold. For example, FG3 38 with PrefPerim 49 earns
                    ' nothing.
                    If .GetFG3(1) >= 38 And .PrefPerim >= 50 Then
                        sCode = sCode & "<span data-tooltip='Sharpshooter' data-position='bottom right' data-inverted=''><i class='crosshairs icon'></i></span>"
                    End If
                    If .PrefDrive >= 70 Then
                        sCode = sCode & "<span data-tooltip='Attacker' data-position='bottom right' data-inverted=''><i class='bolt icon'></i></span>"
                    End If
                    If .PrefPost >= 50 And .GetScoring(1) >= 30 Then
                        sCode = sCode & "<span data-tooltip='Paint Dominator' data-position='bottom right' data-inverted=''><i class='paint roller icon'></i></span>"
                    End If
                    If .GetHandling(1) >= 60 And .GetPassing(1) >= 40 Then
                        sCode = sCode & "<span data-tooltip='Ball Magician' data-position='bottom right' data-inverted=''><i class='hat wizard icon'></i></span>"
                    End If
                    If .GetPassing(1) >= 45 Then
                        sCode = sCode & "<span data-tooltip='Playmaker' data-position='bottom right' data-inverted=''><i class='magic icon'></i></span>"
                    End If
                    ' And binds tighter than Or, so this reads: defender at least 55, or steal at
                    ' least 45, or defender at least 50 together with steal at least 40. For
                    ' example, defender 52 with steal 42 qualifies only through the third clause.
                    If .GetDefender(1) >= 55 Or .GetSteal(1) >= 45 Or .GetDefender(1) >= 50 And .GetSteal(1) >= 40 Then
                        sCode = sCode & "<span data-tooltip='Defender' data-position='bottom right' data-inverted=''><i class='shield icon'></i></span>"
                    End If
                    ' The rebound average uses /, so it is a floating value. OReb 41 and DReb 40
                    ' average 40.5, which fails the 45 test. With a block of 35, though, it passes
                    ' the combined clause and earns the badge.
                    If (.GetOReb(1) + .GetDReb(1)) / 2 >= 45 Or .GetBlock(1) >= 40 Or (.GetOReb(1) + .GetDReb(1)) / 2 >= 40 And .GetBlock(1) >= 35 Then
                        sCode = sCode & "<span data-tooltip='Clean Up' data-position='bottom right' data-inverted=''><i class='broom icon'></i></span>"
                    End If
                End If
            End With
        ElseIf sFromLocation = "playercard" Then
            With PlayerList.Item(iID)
                ' With GetScoring(3) at zero or below, the card still renders the full grid, but
                ' from the Else branch, where all eight icons are greyed out.
                If .GetScoring(3) > 0 Then
                    ' Eight cells in a four-column grid wrap into two rows of four, marked ROW 1
                    ' and ROW 2 below. The cell order matches the Else branch, so earned and
                    ' greyed layouts line up.
                    sCode = "<div class='ui four column grid'>"
                    'ROW 1
                    sCode = sCode & "<div class='ui column'>"
                    If .GetScoring(1) >= 40 Then
                        ' sColor is concatenated straight into the style attribute, so it has to
                        ' be a valid CSS color value. The text-shadow part stays fixed.
                        sCode = sCode & "<span data-tooltip='Bucket Getter' data-position='bottom right' data-inverted=''><i class='fill large icon' style='color:" & sColor & "; text-shadow: 0 0 4px #999'></i></span>"
                    Else
                        sCode = sCode & "<i class='fill large grey icon' style='opacity:0.3'></i>"
                    End If
                    sCode = sCode & "</div>"
                    sCode = sCode & "<div class='ui column'>"
                    If .GetFG3(1) >= 38 And .PrefPerim >= 50 Then
                        sCode = sCode & "<span data-tooltip='Sharpshooter' data-position='bottom right' data-inverted=''><i class='crosshairs large icon' style='color:" & sColor & "; text-shadow: 0 0 4px #999'></i></span>"
                    Else
                        sCode = sCode & "<i class='crosshairs large grey icon' style='opacity:0.3'></i>"
                    End If
                    sCode = sCode & "</div>"
                    sCode = sCode & "<div class='ui column'>"
                    If .PrefDrive >= 70 Then
                        sCode = sCode & "<span data-tooltip='Attacker' data-position='bottom right' data-inverted=''><i class='bolt large icon' style='color:" & sColor & "; text-shadow: 0 0 4px #999'></i></span>"
                    Else
                        sCode = sCode & "<i class='bolt large grey icon' style='opacity:0.3'></i>"
                    End If
                    sCode = sCode & "</div>"
                    sCode = sCode & "<div class='ui column'>"
                    If .PrefPost >= 50 And .GetScoring(1) >= 30 Then
                        sCode = sCode & "<span data-tooltip='Paint Dominator' data-position='bottom right' data-inverted=''><i class='paint roller large icon' style='color:" & sColor & "; text-shadow: 0 0 4px #999'></i></span>"
                    Else
                        sCode = sCode & "<i class='paint roller large grey icon' style='opacity:0.3'></i>"
                    End If
                    sCode = sCode & "</div>"
                    'ROW 2
                    sCode = sCode & "<div class='ui column'>"
                    If .GetHandling(1) >= 60 And .GetPassing(1) >= 40 Then
                        sCode = sCode & "<span data-tooltip='Ball Magician' data-position='bottom right' data-inverted=''><i class='hat wizard large icon' style='color:" & sColor & "; text-shadow: 0 0 4px #999'></i></span>"
                    Else
                        sCode = sCode & "<i class='hat wizard large grey icon' style='opacity:0.3'></i>"
                    End If
                    sCode = sCode & "</div>"
                    sCode = sCode & "<div class='ui column'>"
                    If .GetPassing(1) >= 45 Then
                        sCode = sCode & "<span data-tooltip='Playmaker' data-position='bottom right' data-inverted=''><i class='magic large icon' style='color:" & sColor & "; text-shadow: 0 0 4px #999'></i></span>"
                    Else
                        sCode = sCode & "<i class='magic large grey icon' style='opacity:0.3'></i>"
                    End If
                    sCode = sCode & "</div>"
                    sCode = sCode & "<div class='ui column'>"
                    If .GetDefender(1) >= 55 Or .GetSteal(1) >= 45 Or .GetDefender(1) >= 50 And .GetSteal(1) >= 40 Then
                        sCode = sCode & "<span data-tooltip='Defender' data-position='bottom right' data-inverted=''><i class='shield large icon' style='color:" & sColor & "; text-shadow: 0 0 4px #999'></i></span>"
                    Else
                        sCode = sCode & "<i class='shield large grey icon' style='opacity:0.3'></i>"
                    End If
                    sCode = sCode & "</div>"
                    sCode = sCode & "<div class='ui column'>"
                    If (.GetOReb(1) + .GetDReb(1)) / 2 >= 45 Or .GetBlock(1) >= 40 Or (.GetOReb(1) + .GetDReb(1)) / 2 >= 40 And .GetBlock(1) >= 35 Then
                        sCode = sCode & "<span data-tooltip='Clean Up' data-position='bottom right' data-inverted=''><i class='broom large icon' style='color:" & sColor & "; text-shadow: 0 0 4px #999'></i></span>"
                    Else
                        sCode = sCode & "<i class='broom large grey icon' style='opacity:0.3'></i>"
                    End If
                    ' Closes the last cell and the grid opened at the top of this branch.
                    sCode = sCode & "</div></div>"
                Else
                    ' All eight icons render grey at 30% opacity, in the same order as the earned
                    ' branch.
                    sCode = "<div class='ui four column grid'>"
                    'ROW 1
                    sCode = sCode & "<div class='ui column'>"
                    sCode = sCode & "<i class='fill large grey icon' style='opacity:0.3'></i>"
                    sCode = sCode & "</div>"
                    sCode = sCode & "<div class='ui column'>"
                    sCode = sCode & "<i class='crosshairs large grey icon' style='opacity:0.3'></i>"
                    sCode = sCode & "</div>"
                    sCode = sCode & "<div class='ui column'>"
                    sCode = sCode & "<i class='bolt large grey icon' style='opacity:0.3'></i>"
                    sCode = sCode & "</div>"
                    sCode = sCode & "<div class='ui column'>"
                    sCode = sCode & "<i class='paint roller large grey icon' style='opacity:0.3'></i>"
                    sCode = sCode & "</div>"
                    'ROW 2
                    sCode = sCode & "<div class='ui column'>"
                    sCode = sCode & "<i class='hat wizard large grey icon' style='opacity:0.3'></i>"
                    sCode = sCode & "</div>"
                    sCode = sCode & "<div class='ui column'>"
                    sCode = sCode & "<i class='magic large grey icon' style='opacity:0.3'></i>"
                    sCode = sCode & "</div>"
                    sCode = sCode & "<div class='ui column'>"
                    sCode = sCode & "<i class='shield large grey icon' style='opacity:0.3'></i>"
                    sCode = sCode & "</div>"
                    sCode = sCode & "<div class='ui column'>"
                    sCode = sCode & "<i class='broom large grey icon' style='opacity:0.3'></i>"
                    sCode = sCode & "</div></div>"
                End If
            End With
        ElseIf sFromLocation = "recruitcard" Then
            ' Unlike the other two layouts, no GetScoring(3) check gates this card, so the eight
            ' tests run on every call. All eight cells sit on a single row of an eight-column
            ' grid.
            With PlayerList.Item(iID)
                sCode = "<div class='ui eight column grid'>"
                sCode = sCode & "<div class='ui column'>"
                If .GetScoring(1) >= 40 Then
                    ' Earned icons use the fixed blue class instead of an inline style, so sColor
                    ' has no effect in this layout.
                    sCode = sCode & "<span data-tooltip='Bucket Getter' data-position='bottom right' data-inverted=''><i class='fill large blue icon'></i></span>"
                Else
                    sCode = sCode & "<i class='fill large grey icon' style='opacity:0.3'></i>"
                End If
                sCode = sCode & "</div>"
                sCode = sCode & "<div class='ui column'>"
                If .GetFG3(1) >= 38 And .PrefPerim >= 50 Then
                    sCode = sCode & "<span data-tooltip='Sharpshooter' data-position='bottom right' data-inverted=''><i class='crosshairs large blue icon'></i></span>"
                Else
                    sCode = sCode & "<i class='crosshairs large grey icon' style='opacity:0.3'></i>"
                End If
                sCode = sCode & "</div>"
                sCode = sCode & "<div class='ui column'>"
                If .PrefDrive >= 70 Then
                    sCode = sCode & "<span data-tooltip='Attacker' data-position='bottom right' data-inverted=''><i class='bolt large blue icon'></i></span>"
                Else
                    sCode = sCode & "<i class='bolt large grey icon' style='opacity:0.3'></i>"
                End If
                sCode = sCode & "</div>"
                sCode = sCode & "<div class='ui column'>"
                If .PrefPost >= 50 And .GetScoring(1) >= 30 Then
                    sCode = sCode & "<span data-tooltip='Paint Dominator' data-position='bottom right' data-inverted=''><i class='paint roller large blue icon'></i></span>"
                Else
                    sCode = sCode & "<i class='paint roller large grey icon' style='opacity:0.3'></i>"
                End If
                sCode = sCode & "</div>"
                sCode = sCode & "<div class='ui column'>"
                If .GetHandling(1) >= 60 And .GetPassing(1) >= 40 Then
                    sCode = sCode & "<span data-tooltip='Ball Magician' data-position='bottom right' data-inverted=''><i class='hat wizard large blue icon'></i></span>"
                Else
                    sCode = sCode & "<i class='hat wizard large grey icon' style='opacity:0.3'></i>"
                End If
                sCode = sCode & "</div>"
                sCode = sCode & "<div class='ui column'>"
                If .GetPassing(1) >= 45 Then
                    sCode = sCode & "<span data-tooltip='Playmaker' data-position='bottom right' data-inverted=''><i class='magic large blue icon'></i></span>"
                Else
                    sCode = sCode & "<i class='magic large grey icon' style='opacity:0.3'></i>"
                End If
                sCode = sCode & "</div>"
                sCode = sCode & "<div class='ui column'>"
                If .GetDefender(1) >= 55 Or .GetSteal(1) >= 45 Or .GetDefender(1) >= 50 And .GetSteal(1) >= 40 Then
                    sCode = sCode & "<span data-tooltip='Defender' data-position='bottom right' data-inverted=''><i class='shield large blue icon'></i></span>"
                Else
                    sCode = sCode & "<i class='shield large grey icon' style='opacity:0.3'></i>"
                End If
                sCode = sCode & "</div>"
                sCode = sCode & "<div class='ui column'>"
                If (.GetOReb(1) + .GetDReb(1)) / 2 >= 45 Or .GetBlock(1) >= 40 Or (.GetOReb(1) + .GetDReb(1)) / 2 >= 40 And .GetBlock(1) >= 35 Then
                    sCode = sCode & "<span data-tooltip='Clean Up' data-position='bottom right' data-inverted=''><i class='broom large blue icon'></i></span>"
                Else
                    sCode = sCode & "<i class='broom large grey icon' style='opacity:0.3'></i>"
                End If
                sCode = sCode & "</div></div>"
            End With

        End If

        ' Only one layout branch runs. The return value is the markup it built, or the empty
        ' string set at the top.
        GetTypeCode = sCode
    End Function
    ''' <summary>
    ''' Maps a rating to up to five star icons. Each two points add a full star, and an odd rating
    ''' adds a trailing half star. So 7 becomes three full stars plus a half, and 10 becomes five
    ''' full stars.
    ''' </summary>
    Public Function GetRatingStarCode(ByVal iRating As Integer) As String
        Dim sCode As String

        sCode = ""
        If iRating = 10 Then
            sCode = "<i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i>"
        ElseIf iRating = 9 Then
            sCode = "<i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star half yellow icon'></i>"
        ElseIf iRating = 8 Then
            sCode = "<i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i>"
        ElseIf iRating = 7 Then
            sCode = "<i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star half yellow icon'></i>"
        ElseIf iRating = 6 Then
            sCode = "<i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star yellow icon'></i>"
        ElseIf iRating = 5 Then
            sCode = "<i class='star yellow icon'></i><i class='star yellow icon'></i><i class='star half yellow icon'></i>"
        ElseIf iRating = 4 Then
            sCode = "<i class='star yellow icon'></i><i class='star yellow icon'></i>"
        ElseIf iRating = 3 Then
            sCode = "<i class='star yellow icon'></i><i class='star half yellow icon'></i>"
        ElseIf iRating = 2 Then
            sCode = "<i class='star yellow icon'></i>"
        ElseIf iRating = 1 Then
            sCode = "<i class='star half yellow icon'></i>"
        Else
            ' Ratings of 0, negatives and values above 10 fall through to a single half star, the
            ' same output as a rating of 1, so this version never returns an empty string.
            sCode = "<i class='star half yellow icon'></i>"
        End If

        GetRatingStarCode = sCode
    End Function

    ''' <summary>
    ''' Same mapping as GetRatingStarCode but with the small icon class; for example, 4 gives two
    ''' small full stars.
    ''' </summary>
    Public Function GetRatingSmallStarCode(ByVal iRating As Integer) As String
        Dim sCode As String

        sCode = ""
        If iRating = 10 Then
            sCode = "<i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i>"
        ElseIf iRating = 9 Then
            sCode = "<i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star half yellow small icon'></i>"
        ElseIf iRating = 8 Then
            sCode = "<i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i>"
        ElseIf iRating = 7 Then
            sCode = "<i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star half yellow small icon'></i>"
        ElseIf iRating = 6 Then
            sCode = "<i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star yellow small icon'></i>"
        ElseIf iRating = 5 Then
            sCode = "<i class='star yellow small icon'></i><i class='star yellow small icon'></i><i class='star half yellow small icon'></i>"
        ElseIf iRating = 4 Then
            sCode = "<i class='star yellow small icon'></i><i class='star yellow small icon'></i>"
        ElseIf iRating = 3 Then
            sCode = "<i class='star yellow small icon'></i><i class='star half yellow small icon'></i>"
        ElseIf iRating = 2 Then
            sCode = "<i class='star yellow small icon'></i>"
        ElseIf iRating = 1 Then
            sCode = "<i class='star half yellow small icon'></i>"
        Else
            ' Unlike the large version, an out-of-range rating, including 0, returns an empty
            ' string, so the caller gets no icon at all.
            sCode = ""
        End If

        GetRatingSmallStarCode = sCode
    End Function

End Module
