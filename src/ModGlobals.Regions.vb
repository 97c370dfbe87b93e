' Picks a random two-letter US state code from weighted tables chosen by a star-rating string, and
' sorts state codes into numbered regions. GetAnyState draws one number and walks a ladder of
' ascending cumulative thresholds, so each state's chance is the width of its band out of 1000.
' GetRegionByGroup maps a code, such as one GetAnyState returned, to a region number from 1 to 6.
' No state is kept between calls; the only outside dependency is RandomRange, called once per
' GetAnyState call.
Imports System.Data.SQLite
Partial Module ModGlobals
    ''' <summary>
    ''' Selects one of five weight tables by sType and returns the state whose band contains the
    ''' single draw. Paired labels such as "4.5star" and "4star" share a table. Any sType that
    ''' matches no label, including a misspelled one, falls to the final Else, whose thresholds
    ''' repeat the "any" table value for value. The two copies stay equal only if both are edited
    ''' together.
    ''' </summary>
    Public Function GetAnyState(iTeam As Integer, sType As String) As String
        ' The draw happens once, before the branch, so every table reads the same value. Every
        ' table's last band ends at 1000 and its first test catches everything up to its first
        ' threshold, so the ladders together cover every draw from 1 to 1000. Changing this upper
        ' bound would mean rescaling every threshold below.
        Dim iRand As Integer = RandomRange(1, 1000)
        ' A state wins when iRand is at most its threshold and above the previous one, so its
        ' weight is its threshold minus the previous threshold. Thresholds must stay ascending; a
        ' threshold lower than an earlier one would leave its state unreachable. Editing one
        ' threshold moves weight only between the two neighbouring states.
        If sType = "any" Then
            ' Any draw of 1 or below lands here, so Alaska holds a single value out of 1000, a
            ' 0.1% chance, in this table.
            If iRand <= 1 Then
                Return "AK"  'Alaska
            ElseIf iRand <= 17 Then
                ' Hawaii covers 2 through 17, which is 16 values, or 1.6%.
                Return "HI"  'Hawaii
            ElseIf iRand <= 35 Then
                Return "WA"  'Washington
            ElseIf iRand <= 46 Then
                Return "OR"  'Oregon
            ElseIf iRand <= 96 Then
                ' California covers 47 through 96, which is 50 values or 5%, the widest band in
                ' this table.
                Return "CA"  'California
            ElseIf iRand <= 106 Then
                Return "ID"  'Idaho
            ElseIf iRand <= 117 Then
                Return "NV"  'Nevada
            ElseIf iRand <= 135 Then
                Return "UT"  'Utah
            ElseIf iRand <= 159 Then
                Return "AZ"  'Arizona
            ElseIf iRand <= 167 Then
                Return "MT"  'Montana
            ElseIf iRand <= 178 Then
                Return "WY"  'Wyoming
            ElseIf iRand <= 199 Then
                Return "CO"  'Colorado
            ElseIf iRand <= 210 Then
                Return "NM"  'New Mexico
            ElseIf iRand <= 218 Then
                Return "ND"  'North Dakota
            ElseIf iRand <= 229 Then
                Return "SD"  'South Dakota
            ElseIf iRand <= 240 Then
                Return "NE"  'Nebraska
            ElseIf iRand <= 252 Then
                Return "KS"  'Kansas
            ElseIf iRand <= 283 Then
                Return "OK"  'Oklahoma
            ElseIf iRand <= 316 Then
                ' Texas covers 284 through 316, which is 33 values or 3.3%.
                Return "TX"  'Texas
            ElseIf iRand <= 333 Then
                Return "MN"  'Minnesota
            ElseIf iRand <= 349 Then
                Return "IA"  'Iowa
            ElseIf iRand <= 368 Then
                Return "MO"  'Missouri
            ElseIf iRand <= 392 Then
                Return "AR"  'Arkansas
            ElseIf iRand <= 412 Then
                Return "LA"  'Louisiana
            ElseIf iRand <= 428 Then
                Return "WI"  'Wisconsin
            ElseIf iRand <= 464 Then
                Return "IL"  'Illinois
            ElseIf iRand <= 492 Then
                Return "KY"  'Kentucky
            ElseIf iRand <= 519 Then
                Return "TN"  'Tennessee
            ElseIf iRand <= 542 Then
                Return "MS"  'Mississippi
            ElseIf iRand <= 570 Then
                Return "MI"  'Michigan
            ElseIf iRand <= 600 Then
                Return "IN"  'Indiana
            ElseIf iRand <= 630 Then
                Return "OH"  'Ohio
            ElseIf iRand <= 659 Then
                Return "AL"  'Alabama
            ElseIf iRand <= 691 Then
                Return "GA"  'Georgia
            ElseIf iRand <= 726 Then
                Return "FL"  'Florida
            ElseIf iRand <= 750 Then
                Return "NY"  'Nova York
            ElseIf iRand <= 777 Then
                Return "PA"  'Pensilvania
            ElseIf iRand <= 787 Then
                Return "WV"  'West Virginia
            ElseIf iRand <= 826 Then
                ' Virginia covers 788 through 826, which is 39 values, the second widest band
                ' after California.
                Return "VA"  'Virgínia
            ElseIf iRand <= 858 Then
                Return "NC"  'North Carolina
            ElseIf iRand <= 884 Then
                Return "SC"  'South Carolina
            ElseIf iRand <= 900 Then
                Return "ME"  'Maine
            ElseIf iRand <= 910 Then
                Return "NH"  'New Hampshire
            ElseIf iRand <= 921 Then
                Return "VT"  'Vermont
            ElseIf iRand <= 931 Then
                Return "MA"  'Massachusetts
            ElseIf iRand <= 941 Then
                Return "RI"  'Rhode Island
            ElseIf iRand <= 953 Then
                Return "CT"  'Connecticut
            ElseIf iRand <= 972 Then
                Return "NJ"  'New Jersey
            ElseIf iRand <= 982 Then
                Return "DE"  'Delaware
            ElseIf iRand <= 1000 Then
                Return "MD"  'Maryland
            Else
                Return "MI"
            End If
        ElseIf sType = "5star" Then
            If iRand <= 1 Then
                Return "AK"  'Alaska
            ElseIf iRand <= 2 Then
                Return "HI"  'Hawaii
            ElseIf iRand <= 15 Then
                Return "WA"  'Washington
            ElseIf iRand <= 19 Then
                Return "OR"  'Oregon
            ElseIf iRand <= 130 Then
                Return "CA"  'California
            ElseIf iRand <= 132 Then
                Return "ID"  'Idaho
            ElseIf iRand <= 145 Then
                Return "NV"  'Nevada
            ElseIf iRand <= 152 Then
                Return "UT"  'Utah
            ElseIf iRand <= 185 Then
                Return "AZ"  'Arizona
            ElseIf iRand <= 187 Then
                Return "MT"  'Montana
            ElseIf iRand <= 189 Then
                Return "WY"  'Wyoming
            ElseIf iRand <= 196 Then
                Return "CO"  'Colorado
            ElseIf iRand <= 198 Then
                Return "NM"  'New Mexico
            ElseIf iRand <= 199 Then
                Return "ND"  'North Dakota
            ElseIf iRand <= 200 Then
                Return "SD"  'South Dakota
            ElseIf iRand <= 202 Then
                Return "NE"  'Nebraska
            ElseIf iRand <= 235 Then
                Return "KS"  'Kansas
            ElseIf iRand <= 242 Then
                Return "OK"  'Oklahoma
            ElseIf iRand <= 340 Then
                Return "TX"  'Texas
            ElseIf iRand <= 366 Then
                Return "MN"  'Minnesota
            ElseIf iRand <= 373 Then
                Return "IA"  'Iowa
            ElseIf iRand <= 406 Then
                Return "MO"  'Missouri
            ElseIf iRand <= 419 Then
                Return "AR"  'Arkansas
            ElseIf iRand <= 425 Then
                Return "LA"  'Louisiana
            ElseIf iRand <= 438 Then
                Return "WI"  'Wisconsin
            ElseIf iRand <= 451 Then
                Return "IL"  'Illinois
            ElseIf iRand <= 458 Then
                Return "KY"  'Kentucky
            ElseIf iRand <= 484 Then
                Return "TN"  'Tennessee
            ElseIf iRand <= 486 Then
                Return "MS"  'Mississippi
            ElseIf iRand <= 499 Then
                Return "MI"  'Michigan
            ElseIf iRand <= 532 Then
                Return "IN"  'Indiana
            ElseIf iRand <= 538 Then
                Return "OH"  'Ohio
            ElseIf iRand <= 551 Then
                Return "AL"  'Alabama
            ElseIf iRand <= 623 Then
                Return "GA"  'Georgia
            ElseIf iRand <= 792 Then
                Return "FL"  'Florida
            ElseIf iRand <= 799 Then
                Return "NY"  'Nova York
            ElseIf iRand <= 819 Then
                Return "PA"  'Pensilvania
            ElseIf iRand <= 822 Then
                Return "WV"  'West Virginia
            ElseIf iRand <= 855 Then
                Return "VA"  'Virgínia
            ElseIf iRand <= 888 Then
                Return "NC"  'North Carolina
            ElseIf iRand <= 908 Then
                Return "SC"  'South Carolina
            ElseIf iRand <= 910 Then
                Return "ME"  'Maine
            ElseIf iRand <= 917 Then
                Return "NH"  'New Hampshire
            ElseIf iRand <= 919 Then
                Return "VT"  'Vermont
            ElseIf iRand <= 932 Then
                Return "MA"  'Massachusetts
            ElseIf iRand <= 935 Then
                Return "RI"  'Rhode Island
            ElseIf iRand <= 939 Then
                Return "CT"  'Connecticut
            ElseIf iRand <= 991 Then
                Return "NJ"  'New Jersey
            ElseIf iRand <= 993 Then
                Return "DE"  'Delaware
            ElseIf iRand <= 1000 Then
                Return "MD"  'Maryland
            Else
                Return "MI"
            End If
        ElseIf sType = "4.5star" Or sType = "4star" Then
            If iRand <= 2 Then
                Return "AK"  'Alaska
            ElseIf iRand <= 4 Then
                Return "HI"  'Hawaii
            ElseIf iRand <= 29 Then
                Return "WA"  'Washington
            ElseIf iRand <= 33 Then
                Return "OR"  'Oregon
            ElseIf iRand <= 112 Then
                Return "CA"  'California
            ElseIf iRand <= 114 Then
                Return "ID"  'Idaho
            ElseIf iRand <= 141 Then
                Return "NV"  'Nevada
            ElseIf iRand <= 154 Then
                Return "UT"  'Utah
            ElseIf iRand <= 158 Then
                Return "AZ"  'Arizona
            ElseIf iRand <= 160 Then
                Return "MT"  'Montana
            ElseIf iRand <= 162 Then
                Return "WY"  'Wyoming
            ElseIf iRand <= 166 Then
                Return "CO"  'Colorado
            ElseIf iRand <= 168 Then
                Return "NM"  'New Mexico
            ElseIf iRand <= 170 Then
                Return "ND"  'North Dakota
            ElseIf iRand <= 172 Then
                Return "SD"  'South Dakota
            ElseIf iRand <= 174 Then
                Return "NE"  'Nebraska
            ElseIf iRand <= 180 Then
                Return "KS"  'Kansas
            ElseIf iRand <= 184 Then
                Return "OK"  'Oklahoma
            ElseIf iRand <= 263 Then
                Return "TX"  'Texas
            ElseIf iRand <= 278 Then
                Return "MN"  'Minnesota
            ElseIf iRand <= 286 Then
                Return "IA"  'Iowa
            ElseIf iRand <= 299 Then
                Return "MO"  'Missouri
            ElseIf iRand <= 305 Then
                Return "AR"  'Arkansas
            ElseIf iRand <= 322 Then
                Return "LA"  'Louisiana
            ElseIf iRand <= 328 Then
                Return "WI"  'Wisconsin
            ElseIf iRand <= 357 Then
                Return "IL"  'Illinois
            ElseIf iRand <= 370 Then
                Return "KY"  'Kentucky
            ElseIf iRand <= 393 Then
                Return "TN"  'Tennessee
            ElseIf iRand <= 408 Then
                Return "MS"  'Mississippi
            ElseIf iRand <= 425 Then
                Return "MI"  'Michigan
            ElseIf iRand <= 463 Then
                Return "IN"  'Indiana
            ElseIf iRand <= 505 Then
                Return "OH"  'Ohio
            ElseIf iRand <= 522 Then
                Return "AL"  'Alabama
            ElseIf iRand <= 583 Then
                Return "GA"  'Georgia
            ElseIf iRand <= 688 Then
                Return "FL"  'Florida
            ElseIf iRand <= 717 Then
                Return "NY"  'Nova York
            ElseIf iRand <= 750 Then
                Return "PA"  'Pensilvania
            ElseIf iRand <= 756 Then
                Return "WV"  'West Virginia
            ElseIf iRand <= 808 Then
                Return "VA"  'Virgínia
            ElseIf iRand <= 844 Then
                Return "NC"  'North Carolina
            ElseIf iRand <= 861 Then
                Return "SC"  'South Carolina
            ElseIf iRand <= 863 Then
                Return "ME"  'Maine
            ElseIf iRand <= 890 Then
                Return "NH"  'New Hampshire
            ElseIf iRand <= 896 Then
                Return "VT"  'Vermont
            ElseIf iRand <= 919 Then
                Return "MA"  'Massachusetts
            ElseIf iRand <= 923 Then
                Return "RI"  'Rhode Island
            ElseIf iRand <= 938 Then
                Return "CT"  'Connecticut
            ElseIf iRand <= 976 Then
                Return "NJ"  'New Jersey
            ElseIf iRand <= 978 Then
                Return "DE"  'Delaware
            ElseIf iRand <= 1000 Then
                Return "MD"  'Maryland
            Else
                Return "MI"
            End If
        ElseIf sType = "3.5star" Or sType = "3star" Then
            If iRand <= 1 Then
                Return "AK"  'Alaska
            ElseIf iRand <= 2 Then
                Return "HI"  'Hawaii
            ElseIf iRand <= 18 Then
                Return "WA"  'Washington
            ElseIf iRand <= 22 Then
                Return "OR"  'Oregon
            ElseIf iRand <= 127 Then
                Return "CA"  'California
            ElseIf iRand <= 129 Then
                Return "ID"  'Idaho
            ElseIf iRand <= 148 Then
                Return "NV"  'Nevada
            ElseIf iRand <= 161 Then
                Return "UT"  'Utah
            ElseIf iRand <= 180 Then
                Return "AZ"  'Arizona
            ElseIf iRand <= 182 Then
                Return "MT"  'Montana
            ElseIf iRand <= 184 Then
                Return "WY"  'Wyoming
            ElseIf iRand <= 191 Then
                Return "CO"  'Colorado
            ElseIf iRand <= 192 Then
                Return "NM"  'New Mexico
            ElseIf iRand <= 193 Then
                Return "ND"  'North Dakota
            ElseIf iRand <= 194 Then
                Return "SD"  'South Dakota
            ElseIf iRand <= 197 Then
                Return "NE"  'Nebraska
            ElseIf iRand <= 217 Then
                Return "KS"  'Kansas
            ElseIf iRand <= 226 Then
                Return "OK"  'Oklahoma
            ElseIf iRand <= 296 Then
                Return "TX"  'Texas
            ElseIf iRand <= 311 Then
                Return "MN"  'Minnesota
            ElseIf iRand <= 317 Then
                Return "IA"  'Iowa
            ElseIf iRand <= 334 Then
                Return "MO"  'Missouri
            ElseIf iRand <= 343 Then
                Return "AR"  'Arkansas
            ElseIf iRand <= 359 Then
                Return "LA"  'Louisiana
            ElseIf iRand <= 364 Then
                Return "WI"  'Wisconsin
            ElseIf iRand <= 401 Then
                Return "IL"  'Illinois
            ElseIf iRand <= 418 Then
                Return "KY"  'Kentucky
            ElseIf iRand <= 439 Then
                Return "TN"  'Tennessee
            ElseIf iRand <= 452 Then
                Return "MS"  'Mississippi
            ElseIf iRand <= 472 Then
                Return "MI"  'Michigan
            ElseIf iRand <= 519 Then
                Return "IN"  'Indiana
            ElseIf iRand <= 554 Then
                Return "OH"  'Ohio
            ElseIf iRand <= 570 Then
                Return "AL"  'Alabama
            ElseIf iRand <= 626 Then
                Return "GA"  'Georgia
            ElseIf iRand <= 714 Then
                Return "FL"  'Florida
            ElseIf iRand <= 739 Then
                Return "NY"  'Nova York
            ElseIf iRand <= 769 Then
                Return "PA"  'Pensilvania
            ElseIf iRand <= 774 Then
                Return "WV"  'West Virginia
            ElseIf iRand <= 822 Then
                Return "VA"  'Virgínia
            ElseIf iRand <= 857 Then
                Return "NC"  'North Carolina
            ElseIf iRand <= 874 Then
                Return "SC"  'South Carolina
            ElseIf iRand <= 877 Then
                Return "ME"  'Maine
            ElseIf iRand <= 897 Then
                Return "NH"  'New Hampshire
            ElseIf iRand <= 902 Then
                Return "VT"  'Vermont
            ElseIf iRand <= 919 Then
                Return "MA"  'Massachusetts
            ElseIf iRand <= 921 Then
                Return "RI"  'Rhode Island
            ElseIf iRand <= 938 Then
                Return "CT"  'Connecticut
            ElseIf iRand <= 969 Then
                Return "NJ"  'New Jersey
            ElseIf iRand <= 971 Then
                Return "DE"  'Delaware
            ElseIf iRand <= 1000 Then
                Return "MD"  'Maryland
            Else
                Return "MI"
            End If
        ElseIf sType = "2.5star" Or sType = "2star" Then
            If iRand <= 1 Then
                Return "AK"  'Alaska
            ElseIf iRand <= 2 Then
                Return "HI"  'Hawaii
            ElseIf iRand <= 19 Then
                Return "WA"  'Washington
            ElseIf iRand <= 29 Then
                Return "OR"  'Oregon
            ElseIf iRand <= 116 Then
                Return "CA"  'California
            ElseIf iRand <= 118 Then
                Return "ID"  'Idaho
            ElseIf iRand <= 126 Then
                Return "NV"  'Nevada
            ElseIf iRand <= 137 Then
                Return "UT"  'Utah
            ElseIf iRand <= 151 Then
                Return "AZ"  'Arizona
            ElseIf iRand <= 153 Then
                Return "MT"  'Montana
            ElseIf iRand <= 157 Then
                Return "WY"  'Wyoming
            ElseIf iRand <= 170 Then
                Return "CO"  'Colorado
            ElseIf iRand <= 171 Then
                Return "NM"  'New Mexico
            ElseIf iRand <= 172 Then
                Return "ND"  'North Dakota
            ElseIf iRand <= 174 Then
                Return "SD"  'South Dakota
            ElseIf iRand <= 179 Then
                Return "NE"  'Nebraska
            ElseIf iRand <= 189 Then
                Return "KS"  'Kansas
            ElseIf iRand <= 202 Then
                Return "OK"  'Oklahoma
            ElseIf iRand <= 313 Then
                Return "TX"  'Texas
            ElseIf iRand <= 324 Then
                Return "MN"  'Minnesota
            ElseIf iRand <= 336 Then
                Return "IA"  'Iowa
            ElseIf iRand <= 353 Then
                Return "MO"  'Missouri
            ElseIf iRand <= 362 Then
                Return "AR"  'Arkansas
            ElseIf iRand <= 386 Then
                Return "LA"  'Louisiana
            ElseIf iRand <= 398 Then
                Return "WI"  'Wisconsin
            ElseIf iRand <= 452 Then
                Return "IL"  'Illinois
            ElseIf iRand <= 466 Then
                Return "KY"  'Kentucky
            ElseIf iRand <= 489 Then
                Return "TN"  'Tennessee
            ElseIf iRand <= 502 Then
                Return "MS"  'Mississippi
            ElseIf iRand <= 535 Then
                Return "MI"  'Michigan
            ElseIf iRand <= 565 Then
                Return "IN"  'Indiana
            ElseIf iRand <= 596 Then
                Return "OH"  'Ohio
            ElseIf iRand <= 617 Then
                Return "AL"  'Alabama
            ElseIf iRand <= 656 Then
                Return "GA"  'Georgia
            ElseIf iRand <= 715 Then
                Return "FL"  'Florida
            ElseIf iRand <= 748 Then
                Return "NY"  'Nova York
            ElseIf iRand <= 778 Then
                Return "PA"  'Pensilvania
            ElseIf iRand <= 781 Then
                Return "WV"  'West Virginia
            ElseIf iRand <= 822 Then
                Return "VA"  'Virgínia
            ElseIf iRand <= 836 Then
                Return "NC"  'North Carolina
            ElseIf iRand <= 879 Then
                Return "SC"  'South Carolina
            ElseIf iRand <= 888 Then
                Return "ME"  'Maine
            ElseIf iRand <= 897 Then
                Return "NH"  'New Hampshire
            ElseIf iRand <= 898 Then
                Return "VT"  'Vermont
            ElseIf iRand <= 918 Then
                Return "MA"  'Massachusetts
            ElseIf iRand <= 919 Then
                Return "RI"  'Rhode Island
            ElseIf iRand <= 931 Then
                Return "CT"  'Connecticut
            ElseIf iRand <= 961 Then
                Return "NJ"  'New Jersey
            ElseIf iRand <= 962 Then
                Return "DE"  'Delaware
            ElseIf iRand <= 1000 Then
                Return "MD"  'Maryland
            Else
                Return "MI"
            End If
        Else
            If iRand <= 1 Then
                Return "AK"  'Alaska
            ElseIf iRand <= 17 Then
                Return "HI"  'Hawaii
            ElseIf iRand <= 35 Then
                Return "WA"  'Washington
            ElseIf iRand <= 46 Then
                Return "OR"  'Oregon
            ElseIf iRand <= 96 Then
                Return "CA"  'California
            ElseIf iRand <= 106 Then
                Return "ID"  'Idaho
            ElseIf iRand <= 117 Then
                Return "NV"  'Nevada
            ElseIf iRand <= 135 Then
                Return "UT"  'Utah
            ElseIf iRand <= 159 Then
                Return "AZ"  'Arizona
            ElseIf iRand <= 167 Then
                Return "MT"  'Montana
            ElseIf iRand <= 178 Then
                Return "WY"  'Wyoming
            ElseIf iRand <= 199 Then
                Return "CO"  'Colorado
            ElseIf iRand <= 210 Then
                Return "NM"  'New Mexico
            ElseIf iRand <= 218 Then
                Return "ND"  'North Dakota
            ElseIf iRand <= 229 Then
                Return "SD"  'South Dakota
            ElseIf iRand <= 240 Then
                Return "NE"  'Nebraska
            ElseIf iRand <= 252 Then
                Return "KS"  'Kansas
            ElseIf iRand <= 283 Then
                Return "OK"  'Oklahoma
            ElseIf iRand <= 316 Then
                Return "TX"  'Texas
            ElseIf iRand <= 333 Then
                Return "MN"  'Minnesota
            ElseIf iRand <= 349 Then
                Return "IA"  'Iowa
            ElseIf iRand <= 368 Then
                Return "MO"  'Missouri
            ElseIf iRand <= 392 Then
                Return "AR"  'Arkansas
            ElseIf iRand <= 412 Then
                Return "LA"  'Louisiana
            ElseIf iRand <= 428 Then
                Return "WI"  'Wisconsin
            ElseIf iRand <= 464 Then
                Return "IL"  'Illinois
            ElseIf iRand <= 492 Then
                Return "KY"  'Kentucky
            ElseIf iRand <= 519 Then
                Return "TN"  'Tennessee
            ElseIf iRand <= 542 Then
                Return "MS"  'Mississippi
            ElseIf iRand <= 570 Then
                Return "MI"  'Michigan
            ElseIf iRand <= 600 Then
                Return "IN"  'Indiana
            ElseIf iRand <= 630 Then
                Return "OH"  'Ohio
            ElseIf iRand <= 659 Then
                Return "AL"  'Alabama
            ElseIf iRand <= 691 Then
                Return "GA"  'Georgia
            ElseIf iRand <= 726 Then
                Return "FL"  'Florida
            ElseIf iRand <= 750 Then
                Return "NY"  'Nova York
            ElseIf iRand <= 777 Then
                Return "PA"  'Pensilvania
            ElseIf iRand <= 787 Then
                Return "WV"  'West Virginia
            ElseIf iRand <= 826 Then
                Return "VA"  'Virgínia
            ElseIf iRand <= 858 Then
                Return "NC"  'North Carolina
            ElseIf iRand <= 884 Then
                Return "SC"  'South Carolina
            ElseIf iRand <= 900 Then
                Return "ME"  'Maine
            ElseIf iRand <= 910 Then
                Return "NH"  'New Hampshire
            ElseIf iRand <= 921 Then
                Return "VT"  'Vermont
            ElseIf iRand <= 931 Then
                Return "MA"  'Massachusetts
            ElseIf iRand <= 941 Then
                Return "RI"  'Rhode Island
            ElseIf iRand <= 953 Then
                Return "CT"  'Connecticut
            ElseIf iRand <= 972 Then
                Return "NJ"  'New Jersey
            ElseIf iRand <= 982 Then
                Return "DE"  'Delaware
            ElseIf iRand <= 1000 Then
                Return "MD"  'Maryland
            Else
                Return "MI"
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns a region number for a two-letter code by checking membership in five fixed lists,
    ''' with 6 for anything else. The lists share no code, so the order of the ElseIf tests does not
    ''' change the result. Every code GetAnyState can return appears in one list: 14 in group 1, 9
    ''' in group 2, 6 in group 3, 9 in group 4 and 12 in group 5. Its results therefore always map
    ''' to 1 through 5.
    ''' </summary>
    Public Function GetRegionByGroup(sState As String) As Integer
        ' Every branch below assigns iTo, so the starting 0 is never returned.
        Dim iTo As Integer = 0
        ' Or, unlike OrElse, evaluates every comparison on the line even after one matches; the
        ' result is the same. DC is listed here although GetAnyState never produces it, so this
        ' entry only matters for codes that come from elsewhere.
        If sState = "CT" Or sState = "DC" Or sState = "DE" Or sState = "MA" Or sState = "MD" Or sState = "ME" Or sState = "NC" Or sState = "NH" Or sState = "NJ" Or sState = "NY" Or sState = "PA" Or sState = "RI" Or sState = "VA" Or sState = "VT" Or sState = "WV" Then
            iTo = 1
        ElseIf sState = "AL" Or sState = "AR" Or sState = "GA" Or sState = "FL" Or sState = "KY" Or sState = "LA" Or sState = "MS" Or sState = "SC" Or sState = "TN" Then
            ' Example: "FL" fails the group 1 test, matches this list, and returns 2.
            iTo = 2
        ElseIf sState = "IL" Or sState = "IN" Or sState = "MI" Or sState = "MN" Or sState = "OH" Or sState = "WI" Then
            ' Example: "MI", which GetAnyState also returns from each table's above-1000 branch,
            ' lands here and returns 3.
            iTo = 3
        ElseIf sState = "CO" Or sState = "IA" Or sState = "KS" Or sState = "MO" Or sState = "ND" Or sState = "NE" Or sState = "OK" Or sState = "SD" Or sState = "TX" Then
            ' Example: "TX" fails groups 1 to 3 and returns 4 here. CO is grouped with these
            ' states rather than with the western list below.
            iTo = 4
        ElseIf sState = "AK" Or sState = "AZ" Or sState = "CA" Or sState = "HI" Or sState = "ID" Or sState = "MT" Or sState = "NM" Or sState = "NV" Or sState = "OR" Or sState = "UT" Or sState = "WA" Or sState = "WY" Then
            ' Example: "AK" and "HI" both return 5, alongside the rest of the western codes.
            iTo = 5
        Else
            ' Any string that equals none of the listed codes returns 6. This includes a code with
            ' extra spaces, since each test compares the whole string.
            iTo = 6
        End If
        Return iTo
    End Function
    Public Function GetRegionByMatch(sHomeState As String, sOtherState As String) As Boolean

    End Function
End Module
