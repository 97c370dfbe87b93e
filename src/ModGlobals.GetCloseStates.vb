Imports System.Data.SQLite

Partial Module ModGlobals

    ''' <summary>
    ''' The result starts False and can only change to True, so a home code with no Case, or any
    ''' unrecognised value, returns False unless it equals the other code. Every Case label and list
    ''' entry is a two-letter uppercase code, and matching is by plain string equality.
    ''' </summary>
    Public Function GetCloseStates(sHomeState As String, sOtherState As String) As Boolean
        'Returns TRUE/FALSE if State 1 is rated 'CLOSE' to State 2

        GetCloseStates = False

        ' Any two identical strings return True here before any list is checked, even strings that
        ' are not state codes. DC with MD is the only cross pair decided here, and only in that
        ' order.
        If sHomeState = sOtherState Or (sHomeState = "DC" And sOtherState = "MD") Then
            '        WE CONSIDER THAT ALL STATES ARE 'CLOSE' TO THEMSELVES
            '        ALSO, DC is always close to Maryland
            GetCloseStates = True
            ' Nothing below sets False, so this early exit only skips the lookup; without it the
            ' result would still be True.
            Exit Function
        End If

        ' Only the home state's list is consulted, so swapping the arguments can change the
        ' answer. ("KY","MD") is True because Kentucky lists MD, but ("MD","KY") is False because
        ' the MD/DC list has no KY. Adding a pair under one Case does not add it under the other.
        Select Case sHomeState
            ' This branch is left empty so that AK and HI return False for every other code. No
            ' list below names AK or HI either, so they are never close to another state from
            ' either side.
            Case "AK", "HI"
                '        ALASKA AND HAWAII - NOTHING ELSE IS CLOSE TO THEM.
            Case "WA"
                '        Washington is connected to Idaho and Oregon and Montana
                If sOtherState = "ID" Or sOtherState = "OR" Or sOtherState = "MT" Then GetCloseStates = True
            Case "OR"
                '        OREGON IS CONNECTED TO IDAHO AND WASHINGTON AND NEVADA AND CALIFORNIA
                If sOtherState = "ID" Or sOtherState = "WA" Or sOtherState = "NV" Or sOtherState = "CA" Or sOtherState = "MT" Then GetCloseStates = True

            Case "CA"
                '        CALIFORNIA IS CONNECTED TO OREGON AND ARIZONA AND UTAH AND NEVADA
                If sOtherState = "OR" Or sOtherState = "AZ" Or sOtherState = "UT" Or sOtherState = "NV" Then GetCloseStates = True

            Case "ID"
                '        IDAHO IS CONNECTED TO OREGON AND WASHINGTON AND UTAH AND NEVADA AND
                '        WYOMING AND MONTANA
                If sOtherState = "OR" Or sOtherState = "WA" Or sOtherState = "UT" Or sOtherState = "NV" Or sOtherState = "WY" Or sOtherState = "MT" Then GetCloseStates = True

            Case "NV"
                '        NEVADA IS CONNECTED TO CALIFORNIA AND ARIZONA AND UTAH AND IDAHO AND OREGON
                If sOtherState = "CA" Or sOtherState = "AZ" Or sOtherState = "UT" Or sOtherState = "ID" Or sOtherState = "OR" Then GetCloseStates = True

            Case "UT"
                '        UTAH IS CONNECTED TO CALIFORNIA AND ARIZONA AND NEVADA AND IDAHO
                '        AND NEW MEXICO AND COLORADO AND WYOMING
                If sOtherState = "CA" Or sOtherState = "AZ" Or sOtherState = "NV" Or sOtherState = "ID" Or sOtherState = "NM" Or sOtherState = "CO" Or sOtherState = "WY" Then GetCloseStates = True

            Case "AZ"
                '        ARIZONA IS CONNECTED TO COLORADO AND NEW MEXICO AND UTAH AND NEVADA AND CALIFORNIA
                If sOtherState = "CO" Or sOtherState = "NM" Or sOtherState = "UT" Or sOtherState = "NV" Or sOtherState = "CA" Then GetCloseStates = True

            Case "MT"
                '        MONTANA IS CONNECTED TO WASHINGTON AND OREGON AND IDAHO AND NORTH DAKOTA
                '        AND SOUTH DAKOTA AND WYOMING
                If sOtherState = "WA" Or sOtherState = "OR" Or sOtherState = "ID" Or sOtherState = "SD" Or sOtherState = "ND" Or sOtherState = "WY" Then GetCloseStates = True

            Case "WY"
                '        WYOMING IS CONNECTED TO MONTANA AND IDAHO AND SOUTH DAKOTA AND NORTH DAKOTA
                '        AND UTAH AND COLORADO AND NEBRASKA
                If sOtherState = "MT" Or sOtherState = "ID" Or sOtherState = "SD" Or sOtherState = "ND" Or sOtherState = "UT" Or sOtherState = "CO" Or sOtherState = "NE" Then GetCloseStates = True

            Case "CO"
                '        COLORADO IS CONNECTED TO OKLAHOMA AND KANSAS AND NEBRASKA AND SOUTH DAKOTA
                '        AND WYOMING AND UTAH AND ARIZONA AND NEW MEXICO
                If sOtherState = "OK" Or sOtherState = "KS" Or sOtherState = "NE" Or sOtherState = "SD" Or sOtherState = "WY" Or sOtherState = "UT" Or sOtherState = "AZ" Or sOtherState = "NM" Then GetCloseStates = True

            Case "NM"
                '        NEW MEXICO IS CONNECTED TO OKLAHOMA AND TEXAS AND KANSAS AND COLORADO
                '        AND UTAH AND ARIZONA
                If sOtherState = "OK" Or sOtherState = "TX" Or sOtherState = "KS" Or sOtherState = "CO" Or sOtherState = "UT" Or sOtherState = "AZ" Then GetCloseStates = True

            Case "ND"
                '        NORTH DAKOTA IS CONNECTED TO SOUTH DAKOTA AND MONTANA AND MINNESOTA AND
                '        NEBRASKA AND WYOMING AND IOWA
                If sOtherState = "SD" Or sOtherState = "MT" Or sOtherState = "MN" Or sOtherState = "WY" Or sOtherState = "NE" Or sOtherState = "IA" Then GetCloseStates = True

            Case "SD"
                '        SOUTH DAKOTA IS CONNECTED TO NORTH DAKOTA AND MONTANA AND MINNESOTA AND
                '        IOWA AND NEBRASKA AND WYOMING AND COLORADO AND KANSAS
                If sOtherState = "ND" Or sOtherState = "MT" Or sOtherState = "MN" Or sOtherState = "WY" Or sOtherState = "CO" Or sOtherState = "KS" Or sOtherState = "NE" Or sOtherState = "IA" Then GetCloseStates = True

            Case "NE"
                '        NEBRASKA IS CONNECTED TO IOWA AND NORTH DAKOTA AND SOUTH DAKOTA AND
                '        WYOMING AND KANSAS AND MISSOURI AND MINNESOTA AND OKLAHOMA
                If sOtherState = "IA" Or sOtherState = "ND" Or sOtherState = "SD" Or sOtherState = "WY" Or sOtherState = "KS" Or sOtherState = "MO" Or sOtherState = "MN" Or sOtherState = "OK" Then GetCloseStates = True

            Case "KS"
                '        KANSAS IS CONNECTED TO IOWA AND NEBRASKA AND COLORADO AND OKLAHOMA
                '        AND MISSOURI AND SOUTH DAKOTA AND ARKANSAS AND NEW MEXICO
                If sOtherState = "IA" Or sOtherState = "NE" Or sOtherState = "CO" Or sOtherState = "OK" Or sOtherState = "MO" Or sOtherState = "SD" Or sOtherState = "AR" Or sOtherState = "NM" Then GetCloseStates = True

            Case "OK"
                '        OKLAHOMA IS CONNECTED TO TEXAS AND LOUISIANA AND ARKANSAS AND KANSAS
                '        AND COLORADO AND NEW MEXICO AND MISSISSIPPI AND MISSOURI AND IOWA AND NEBRASKA
                If sOtherState = "TX" Or sOtherState = "LA" Or sOtherState = "AR" Or sOtherState = "KS" Or sOtherState = "CO" Or sOtherState = "NM" Or sOtherState = "MS" Or sOtherState = "MO" Or sOtherState = "IA" Or sOtherState = "NE" Then GetCloseStates = True

            Case "TX"
                '        TEXAS IS CONNECTED TO LOUISANA AND OKLAHOMA AND ARKANSAS AND NEW MEXICO
                '        AND KANSAS
                If sOtherState = "LA" Or sOtherState = "OK" Or sOtherState = "AR" Or sOtherState = "NM" Or sOtherState = "KS" Then GetCloseStates = True

            Case "MN"
                '        MINNESOTA IS CONNECTED TO WISCONSIN AND NORTH DAKOTA AND SOUTH DAKOTA AND
                '        NEBRASKA AND IOWA AND ILLINOIS AND MICHIGAN AND MISSOURI
                If sOtherState = "WI" Or sOtherState = "ND" Or sOtherState = "SD" Or sOtherState = "NE" Or sOtherState = "IL" Or sOtherState = "MI" Or sOtherState = "IA" Or sOtherState = "MO" Then GetCloseStates = True

            Case "IA"
                '        IOWA IS CONNECTED TO WISCONSIN AND ILLINOIS AND SOUTH DAKOTA AND NEBRASKA
                '        AND KANSAS AND ARKANSAS AND WISCONSIN AND MISSOURI AND MINNESOTA AND NORTH DAKOTA
                If sOtherState = "IL" Or sOtherState = "WI" Or sOtherState = "MN" Or sOtherState = "SD" Or sOtherState = "NE" Or sOtherState = "KS" Or sOtherState = "MO" Or sOtherState = "MI" Or sOtherState = "IN" Or sOtherState = "ND" Or sOtherState = "AR" Then GetCloseStates = True

            Case "MO"
                '        MISSOURI IS CONNECTED TO ILLINOIS AND IOWA AND NEBRASKA AND KANSAS
                '        AND OKLAHOMA AND ARKANSAS AND TENNESSEE AND KENTUCKY AND MISSISSIPPI
                '        AND MINNESOTA AND WISCONSIN AND INDIANA
                If sOtherState = "TN" Or sOtherState = "IL" Or sOtherState = "IA" Or sOtherState = "NE" Or sOtherState = "KS" Or sOtherState = "OK" Or sOtherState = "AR" Or sOtherState = "MS" Or sOtherState = "IN" Or sOtherState = "MN" Or sOtherState = "WI" Or sOtherState = "LA" Or sOtherState = "KY" Then GetCloseStates = True

            Case "AR"
                '        ARKANSAS IS CONNECTED TO MISSOURI AND KANSAS AND OKLAHOMA AND TEXAS AND
                '        LOUISIANA AND MISSISSIPPI AND TENNESSEE AND KENTUCKY AND ALABAMA AND ILLINOIS
                '        AND INDIANA AND IOWA
                If sOtherState = "LA" Or sOtherState = "MS" Or sOtherState = "TN" Or sOtherState = "KY" Or sOtherState = "MO" Or sOtherState = "KS" Or sOtherState = "OK" Or sOtherState = "TX" Or sOtherState = "AL" Or sOtherState = "IL" Or sOtherState = "IN" Or sOtherState = "IA" Then GetCloseStates = True

            Case "LA"
                '        LOUISIANA IS CONNECTED TO ARKANSAS AND MISSISSIPPI AND TEXAS AND OKLAHOMA
                '        AND TEXAS AND MISSOURI AND ALABAMA AND TENNESSEE
                If sOtherState = "AL" Or sOtherState = "MS" Or sOtherState = "AR" Or sOtherState = "OK" Or sOtherState = "TX" Or sOtherState = "TN" Or sOtherState = "MO" Then GetCloseStates = True

            Case "WI"
                '        WISCONSIN IS CONNECTED TO MINNESOTA AND MICHIGAN AND ILLINOIS AND IOWA
                If sOtherState = "IL" Or sOtherState = "MI" Or sOtherState = "IN" Or sOtherState = "IA" Or sOtherState = "MO" Or sOtherState = "OH" Or sOtherState = "MN" Then GetCloseStates = True

            Case "IL"
                '        ILLINOIS IS CONNECTED TO WISCONSIN MICHIGAN KENTUCKY AND INDIANA AND IOWA
                '        AND MISSOURI AND KENTUCKY AND TENNESSEE AND INDIANA AND OHIO AND ARKANSAS
                '        AND WEST VIRGINIA AND MINNESOTA
                If sOtherState = "MI" Or sOtherState = "WI" Or sOtherState = "IA" Or sOtherState = "MO" Or sOtherState = "TN" Or sOtherState = "KY" Or sOtherState = "IN" Or sOtherState = "OH" Or sOtherState = "AR" Or sOtherState = "MN" Or sOtherState = "WV" Then GetCloseStates = True

            ' KY is the first list to name DC. Every list that names MD also names DC, so with any
            ' of these homes Maryland and DC give the same answer.
            Case "KY"
                '        KENTUCKY IS CONNECTED TO TENNESSEE AND NORTH CAROLINA AND VIRGINAI AND
                '        WEST VIRGINAI AND OHIO AND INDIANA AND ILLINOIS AND MISSOURI AND ALABAMA
                '        AND GEORGIA AND SOUTH CAROLINA AND MICHIGAN
                If sOtherState = "TN" Or sOtherState = "NC" Or sOtherState = "VA" Or sOtherState = "WV" Or sOtherState = "OH" Or sOtherState = "IN" Or sOtherState = "IL" Or sOtherState = "MO" Or sOtherState = "AL" Or sOtherState = "GA" Or sOtherState = "SC" Or sOtherState = "MI" Or sOtherState = "PA" Or sOtherState = "MS" Or sOtherState = "AR" Or sOtherState = "MD" Or sOtherState = "DC" Then GetCloseStates = True

            Case "TN"
                '        TENNESSEE IS CONNECTED TO KENTUCKY AND NORTH CAROLINA AND VIRGINIA AND
                '        WEST VIRGINAI AND OHIO AND INDIANA AND ILLINOIS AND MISSOURI AND ARKANSAS
                '        AND MISSISSIPPI AND ALABAMA AND GEORGIA AND SOUTH CAROLINA AND LOUSIANA
                If sOtherState = "KY" Or sOtherState = "NC" Or sOtherState = "WV" Or sOtherState = "OH" Or sOtherState = "IN" Or sOtherState = "IL" Or sOtherState = "MO" Or sOtherState = "AL" Or sOtherState = "GA" Or sOtherState = "SC" Or sOtherState = "VA" Or sOtherState = "LA" Or sOtherState = "AR" Or sOtherState = "MS" Then GetCloseStates = True

            Case "MS"
                '        MISSISSIPPI IS CONNECTED TO GEORGIA AND TENNESSEE AND ARKANSAS AND ALABAMA
                '        AND LOUSIANA AND KENTUCKY AND MISSOURI AND FLORIDA AND OKLAHOMA
                If sOtherState = "GA" Or sOtherState = "TN" Or sOtherState = "AR" Or sOtherState = "AL" Or sOtherState = "LA" Or sOtherState = "KY" Or sOtherState = "MO" Or sOtherState = "FL" Or sOtherState = "OK" Then GetCloseStates = True

            Case "MI"
                '        MICHIGAN IS CONNECTED TO ILLINOIS AND WISCONSIN AND OHIO AND WEST VIRGINIA
                '        AND PENNSYLVANIA AND NEW YORK AND IOWA AND KENTUCKY AND INDIANA AND MINNESOTA
                If sOtherState = "IL" Or sOtherState = "WI" Or sOtherState = "OH" Or sOtherState = "WV" Or sOtherState = "PA" Or sOtherState = "NY" Or sOtherState = "IA" Or sOtherState = "KY" Or sOtherState = "IN" Or sOtherState = "MN" Or sOtherState = "MD" Or sOtherState = "DC" Then GetCloseStates = True

            Case "IN"
                '        INNDIANA IS CONNECTED TO OHIO AND MICHIGAN AND WISCONSIN AND WEST VIRGINIA
                '        AND KENTUCKY AND TENNESSEE AND MISSOURI AND ILLINOIS AND VIRGINIA
                '        AND PENNSYLVANIA AND IOWA AND ARKANSAS
                If sOtherState = "OH" Or sOtherState = "MI" Or sOtherState = "WI" Or sOtherState = "IL" Or sOtherState = "MO" Or sOtherState = "TN" Or sOtherState = "KY" Or sOtherState = "WV" Or sOtherState = "IA" Or sOtherState = "VA" Or sOtherState = "PA" Or sOtherState = "AR" Or sOtherState = "MD" Or sOtherState = "DC" Then GetCloseStates = True

            Case "OH"
                '        OHIO IS CONNECTED TO PENNSYLVANIA AND WEST VIRIGINA AND KENTUCKY AND INDIANA
                '        AND MICHIGAN AND NEW YORK AND NEW JERSEY AND DELADWARE AND WISCONSIN AND VIRGINIA
                '        AND NORTH CAROLINA AND TENNESSEE AND ILLINOIS AND SOUTH CAROLINA
                If sOtherState = "PA" Or sOtherState = "WV" Or sOtherState = "KY" Or sOtherState = "IN" Or sOtherState = "MI" Or sOtherState = "NY" Or sOtherState = "NJ" Or sOtherState = "DE" Or sOtherState = "WI" Or sOtherState = "VA" Or sOtherState = "NC" Or sOtherState = "TN" Or sOtherState = "IL" Or sOtherState = "SC" Or sOtherState = "MD" Or sOtherState = "DC" Then GetCloseStates = True

            Case "AL"
                '        ALABAMA IS CONNECTED TO FLORIDA AND GEORGIA AND SOUTH CAROLINA AND
                '        NORTH CAROLINA AND KENTUCKY AND TENNESSEE AND ARKANSAS AND LOUISIANA AND MISSISSIPPI
                If sOtherState = "FL" Or sOtherState = "GA" Or sOtherState = "SC" Or sOtherState = "NC" Or sOtherState = "KY" Or sOtherState = "TN" Or sOtherState = "AR" Or sOtherState = "LA" Or sOtherState = "MS" Then GetCloseStates = True

            Case "GA"
                '        GEORGIA IS CONNECTED TO WEST VIRGINAI AND VIRGINIA AND SOUTH CAROLINA AND
                '        NORTH CAROLINA AND KENTUCKY AND TENNESSEE AND ALABAMA AND MISSISSIPPI AND FLORIDA
                If sOtherState = "WV" Or sOtherState = "VA" Or sOtherState = "SC" Or sOtherState = "NC" Or sOtherState = "KY" Or sOtherState = "TN" Or sOtherState = "AL" Or sOtherState = "MS" Or sOtherState = "FL" Then GetCloseStates = True

            Case "FL"
                '        FLORIDA IS CONNECTED TO NORTH CAROLINA AND SOUTH CAROLINA AND ALABAMA AND
                '        GEORGIA AND MISSISSIPPI
                If sOtherState = "NC" Or sOtherState = "SC" Or sOtherState = "AL" Or sOtherState = "GA" Or sOtherState = "MS" Then GetCloseStates = True

            Case "NY"
                '        NEW YORK IS CONNECTED TO NEW HAMPSHIRE AND VERMONT AND MASSACHUSETTS AND
                '        RHODE ISLAND AND NEW JERSEY AND DELEWARE AND MARYLAND AND CONNECTICUT AND
                '        PENNSYLVANIA AND VIRGINIA AND WEST VIRGINIA AND OHIO AND MAINE AND MICHIGAN
                If sOtherState = "NH" Or sOtherState = "VT" Or sOtherState = "MA" Or sOtherState = "RI" Or sOtherState = "NJ" Or sOtherState = "DE" Or sOtherState = "MD" Or sOtherState = "CT" Or sOtherState = "PA" Or sOtherState = "VA" Or sOtherState = "WV" Or sOtherState = "OH" Or sOtherState = "ME" Or sOtherState = "MI" Or sOtherState = "DC" Then GetCloseStates = True

            Case "PA"
                '        PENNSYLVANIA IS CONNECTED TO NEW HAMPSHIRE AND VERMONT AND MASSACHUSETTS AND
                '        RHODE ISLAND AND NEW JERSEY AND NEW YORK AND DELEWARE AND MARYLAND AND CONNECTICUT AND
                '        VIRGINIA AND WEST VIRGINIA AND OHIO AND NORTH CAROLINA AND MICHIGAN
                If sOtherState = "NH" Or sOtherState = "VT" Or sOtherState = "MA" Or sOtherState = "RI" Or sOtherState = "NJ" Or sOtherState = "NY" Or sOtherState = "MD" Or sOtherState = "CT" Or sOtherState = "DE" Or sOtherState = "VA" Or sOtherState = "WV" Or sOtherState = "OH" Or sOtherState = "NC" Or sOtherState = "MI" Or sOtherState = "IN" Or sOtherState = "KY" Or sOtherState = "DC" Then GetCloseStates = True

            Case "WV"
                '        WEST VIRGINAI IS CONNECTED TO VIRGINAI AND NORTH CAROLNIA AND SOUTH CAROLINA AND
                '        KENTUCKY AND OHIO AND PENNSYLVANIA AND NEW YORK AND INDIANA AND NEW JERSEY
                '        AND DELEWARE AND MARYLAND AND TENNESSEE AND MICHIGAN AND CONNECTICUT
                '        AND GEORGIA AND ILLINOIS
                If sOtherState = "VA" Or sOtherState = "NC" Or sOtherState = "SC" Or sOtherState = "KY" Or sOtherState = "OH" Or sOtherState = "PA" Or sOtherState = "NY" Or sOtherState = "IN" Or sOtherState = "NJ" Or sOtherState = "DE" Or sOtherState = "MD" Or sOtherState = "TN" Or sOtherState = "MI" Or sOtherState = "CT" Or sOtherState = "GA" Or sOtherState = "IL" Or sOtherState = "DC" Then GetCloseStates = True

            Case "VA"
                '        VIRGINIA IS CONNECTED TO WEST VIRGINIA AND NORTH CAROLINA AND SOUTH
                '        CAROLINA AND KENTUCKY AND OHIO AND PENNSYLVANIA AND NEW YORK AND
                '        CONNECTICUT AND NEW JERSEY AND DELEWARE AND MARYLAND AND RHODE ISLAND
                '        AND MASSACHUSETTS AND INDIANA AND TENNESSEE AND GEORGIA
                If sOtherState = "WV" Or sOtherState = "NC" Or sOtherState = "SC" Or sOtherState = "KY" Or sOtherState = "OH" Or sOtherState = "PA" Or sOtherState = "NY" Or sOtherState = "CT" Or sOtherState = "NJ" Or sOtherState = "DE" Or sOtherState = "MD" Or sOtherState = "RI" Or sOtherState = "MA" Or sOtherState = "IN" Or sOtherState = "TN" Or sOtherState = "GA" Or sOtherState = "DC" Then GetCloseStates = True

            Case "NC"
                '        NORTH CAROLINA IS CONNECTED TO VIRGINIA AND MARYLAND AND DELEWARE AND
                '        NEW JERSEY AND PENNSYLVANIA AND WEST VIRGINAI AND OHIO AND KENTICKY
                '        AND TENNESSEE AND GEORGIA AND SOUTH CAROLINA AND FLORIDA AND ALABAMA
                If sOtherState = "VA" Or sOtherState = "MD" Or sOtherState = "DE" Or sOtherState = "NJ" Or sOtherState = "PA" Or sOtherState = "WV" Or sOtherState = "OH" Or sOtherState = "KY" Or sOtherState = "TN" Or sOtherState = "GA" Or sOtherState = "SC" Or sOtherState = "FL" Or sOtherState = "AL" Or sOtherState = "DC" Then GetCloseStates = True

            Case "SC"
                '        SOUTH CAROLINA IS CONNECTED TO VIRGINIA AND GEORGIA AND FLORIDA AND NORTH CAROLINA
                '        AND ALABAMA AND TENNESSEE AND KENTUCKY AND WEST VIRGINAI AND OHIO AND DELEWARE
                '        AND MARYLAND
                If sOtherState = "VA" Or sOtherState = "GA" Or sOtherState = "FL" Or sOtherState = "NC" Or sOtherState = "AL" Or sOtherState = "TN" Or sOtherState = "KY" Or sOtherState = "WV" Or sOtherState = "OH" Or sOtherState = "DE" Or sOtherState = "MD" Or sOtherState = "DC" Then GetCloseStates = True

            Case "ME"
                '        MAINE IS CONNECTED TO NEW HAMPSHIRE AND VERMONT AND MASSACHUSETTS AND
                '        RHODE ISLAND AND NEW YORK AND NEW JERSEY AND CONNECTICUT
                If sOtherState = "NH" Or sOtherState = "VT" Or sOtherState = "MA" Or sOtherState = "RI" Or sOtherState = "NY" Or sOtherState = "NJ" Or sOtherState = "CT" Then GetCloseStates = True

            Case "NH"
                '        NEW HAMPSHIRE IS CONNECTED TO MAINE AND VERMONT AND MASSACHUSETTS AND
                '        RHODE ISLAND AND NEW YORK AND NEW JERSEY AND DELEWARE AND MARYLAND AND
                '        CONNECTICUT AND PENNSYLVANIA
                If sOtherState = "ME" Or sOtherState = "VT" Or sOtherState = "MA" Or sOtherState = "RI" Or sOtherState = "NY" Or sOtherState = "NJ" Or sOtherState = "DE" Or sOtherState = "MD" Or sOtherState = "CT" Or sOtherState = "PA" Or sOtherState = "DC" Then GetCloseStates = True

            Case "VT"
                '        VERMONT IS CONNECTED TO MAINE AND NEW HAMPSHIRE AND MASSACHUSETTS AND
                '        RHODE ISLAND AND NEW YORK AND MARYLAND AND DELEWARE AND CONNECTICUT
                '        AND NEW JERSEY AND PENNSYLVANIA
                If sOtherState = "ME" Or sOtherState = "NH" Or sOtherState = "MA" Or sOtherState = "MD" Or sOtherState = "RI" Or sOtherState = "NY" Or sOtherState = "NJ" Or sOtherState = "DE" Or sOtherState = "CT" Or sOtherState = "PA" Or sOtherState = "DC" Then GetCloseStates = True

            Case "MA"
                '        MASSACHUSETTS IS CONNECTED TO MAINE AND NEW HAMPSHIRE AND VERMONT AND
                '        RHODE ISLAND AND NEY YORK AND NEW JERSEY AND DELEWARE AND MARYLAND AND
                '        CONNECTICUT AND PENNSYLVANIA AND MAINE
                If sOtherState = "ME" Or sOtherState = "NH" Or sOtherState = "VT" Or sOtherState = "MD" Or sOtherState = "RI" Or sOtherState = "NY" Or sOtherState = "NJ" Or sOtherState = "DE" Or sOtherState = "CT" Or sOtherState = "PA" Or sOtherState = "DC" Then GetCloseStates = True

            Case "RI"
                '        RHODE ISLAND IS CONNECTED TO MAINE AND NEW HAMPSHIRE AND VERMONT AND
                '        MARYLAND AND MASSACHUSETTS AND NEW YORK AND NEW JERSEY AND DELEWARE
                '        AND CONNECTICUT AND WEST VIRGINAI AND VIRGINIA AND PENNSYLVANIA
                If sOtherState = "ME" Or sOtherState = "NH" Or sOtherState = "VT" Or sOtherState = "MD" Or sOtherState = "MA" Or sOtherState = "NY" Or sOtherState = "NJ" Or sOtherState = "DE" Or sOtherState = "CT" Or sOtherState = "WV" Or sOtherState = "VA" Or sOtherState = "PA" Or sOtherState = "DC" Then GetCloseStates = True

            Case "CT"
                '        CONNECTICUT IS CONNECTED TO MAINE AND NEW HAMPSHIRE AND VERMONT AND
                '        MASSACHUSETTS AND RHODE ISLAND AND NEW YORK AND NEW JERSEY AND DELEWARE
                '        AND MARYLAND AND WEST VIRGINAI AND VIRGINIA AND PENNSYLVANIA
                If sOtherState = "ME" Or sOtherState = "NH" Or sOtherState = "VT" Or sOtherState = "MA" Or sOtherState = "RI" Or sOtherState = "NY" Or sOtherState = "NJ" Or sOtherState = "DE" Or sOtherState = "MD" Or sOtherState = "WV" Or sOtherState = "VA" Or sOtherState = "PA" Or sOtherState = "DC" Then GetCloseStates = True

            Case "NJ"
                '        NEW JERSEY IS CONNECTED TO NEW HAMPSHIRE AND VERMONT AND MASSACHUSETTS
                '        AND RHODE ISLAND AND NEW YORK AND DELEWARE AND MARYLAND AND CONNECTICUT
                '        AND PENNSYLVANIA AND VIRGINIA AND WEST VIRGINIA AND NORTH CAROLINA AND OHIO
                If sOtherState = "NH" Or sOtherState = "VT" Or sOtherState = "MA" Or sOtherState = "RI" Or sOtherState = "NY" Or sOtherState = "DE" Or sOtherState = "MD" Or sOtherState = "CT" Or sOtherState = "PA" Or sOtherState = "VA" Or sOtherState = "WV" Or sOtherState = "NC" Or sOtherState = "OH" Or sOtherState = "DC" Then GetCloseStates = True

            Case "DE"
                '        DELAWARE IS CONNECTED TO MAINE AND NEW HAMPSHIRE AND VERMONT AND MASSACHUSETTS
                '        AND RHODE ISLAND AND NEW YORK AND NEW JERSEY AND CONNECTICUT AND MARYLAND
                '        AND WEST VIRGINA AND VIRGINIA AND PENNSYLVANIA AND NORTH CAROLINA
                If sOtherState = "ME" Or sOtherState = "NH" Or sOtherState = "VT" Or sOtherState = "MA" Or sOtherState = "RI" Or sOtherState = "NY" Or sOtherState = "NJ" Or sOtherState = "CT" Or sOtherState = "MD" Or sOtherState = "WV" Or sOtherState = "VA" Or sOtherState = "PA" Or sOtherState = "NC" Or sOtherState = "DC" Then GetCloseStates = True

            ' MD and DC share one list, so a DC home gets exactly Maryland's neighbours. Neither
            ' MD nor DC is in that list, so ("MD","DC") returns False, while ("DC","MD") returns
            ' True at the first check.
            Case "MD", "DC"
                ' Or evaluates every comparison, even after one has matched. Each is a plain
                ' string test, so the result is the same as with OrElse.
                If sOtherState = "MI" Or sOtherState = "NH" Or sOtherState = "VT" Or sOtherState = "MA" Or sOtherState = "RI" Or sOtherState = "NY" Or sOtherState = "NJ" Or sOtherState = "DE" Or sOtherState = "CT" Or sOtherState = "WV" Or sOtherState = "VA" Or sOtherState = "PA" Or sOtherState = "OH" Or sOtherState = "NC" Then GetCloseStates = True
                '        MARYLAND IS CONNECTED TO MICHIGAN AND NEW HAMPSHIRE AND VERMONT AND MASSACHUSETTS
                '        AND RHODE ISLAND AND NEW YORK AND NEW JERSEY AND DELEWARE AND CONNECTICUT
                '        AND WEST VIRGINIA AND VIRGINALAND PENNSYLVANIA AND OHIO AND NORTH CAROLINA
        End Select


    End Function

End Module
