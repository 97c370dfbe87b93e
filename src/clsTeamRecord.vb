''' <summary>
''' Holds one team's record lists as 32 clsTeamRecordInd slots, each carrying name, home, opponent,
''' team, value and year per record category named by sRecord. Slots 1 to 30 form the list, slot 0
''' is scratch for staging and swapping, and the methods here never touch slot 31. The shifting and
''' sorting methods read the array directly, so every slot they touch must already exist through
''' Item or they raise NullReferenceException.
''' </summary>
Public Class clsTeamRecord
    Public TeamID As Integer
    Private mvarRecords(31) As clsTeamRecordInd
    Default Public Property Item(ByVal iIndex As Integer) As clsTeamRecordInd
        Get
            ' Creating the slot on first read means reading Item(i) is enough to allocate slot i
            ' for the methods below.
            If mvarRecords(iIndex) Is Nothing Then
                mvarRecords(iIndex) = New clsTeamRecordInd
            End If
            Item = mvarRecords(iIndex)
        End Get
        Set(value As clsTeamRecordInd)
            Me.mvarRecords(iIndex) = value
        End Set
    End Property
    ''' <summary>
    ''' Inserts the entry staged in slot 0 at position iSpot for one category: slots iSpot to 29
    ''' move down one, the old slot 30 is lost, and slot 0 is copied into iSpot. E.g. iSpot = 3
    ''' copies 29 to 30, 28 to 29 through 3 to 4, then 0 to 3; with iSpot = 30 only that final copy
    ''' runs.
    ''' </summary>
    Public Sub CascadeRecords(sRecord As String, iSpot As Integer)
        Dim i As Integer
        ' Runs from the bottom up so each slot is copied before it is overwritten; ascending order
        ' would spread slot iSpot over every later slot.
        For i = 29 To iSpot Step -1
            Me.mvarRecords(i + 1).SetRecordFirstName(sRecord, Me.mvarRecords(i).GetRecordFirstName(sRecord))
            Me.mvarRecords(i + 1).SetRecordLastName(sRecord, Me.mvarRecords(i).GetRecordLastName(sRecord))
            Me.mvarRecords(i + 1).SetRecordHome(sRecord, Me.mvarRecords(i).GetRecordHome(sRecord))
            Me.mvarRecords(i + 1).SetRecordOpp(sRecord, Me.mvarRecords(i).GetRecordOpp(sRecord))
            Me.mvarRecords(i + 1).SetRecordTeam(sRecord, Me.mvarRecords(i).GetRecordTeam(sRecord))
            Me.mvarRecords(i + 1).SetRecordValue(sRecord, Me.mvarRecords(i).GetRecordValue(sRecord))
            Me.mvarRecords(i + 1).SetRecordYear(sRecord, Me.mvarRecords(i).GetRecordYear(sRecord))
        Next
        Me.mvarRecords(iSpot).SetRecordFirstName(sRecord, Me.mvarRecords(0).GetRecordFirstName(sRecord))
        Me.mvarRecords(iSpot).SetRecordLastName(sRecord, Me.mvarRecords(0).GetRecordLastName(sRecord))
        Me.mvarRecords(iSpot).SetRecordHome(sRecord, Me.mvarRecords(0).GetRecordHome(sRecord))
        Me.mvarRecords(iSpot).SetRecordOpp(sRecord, Me.mvarRecords(0).GetRecordOpp(sRecord))
        Me.mvarRecords(iSpot).SetRecordTeam(sRecord, Me.mvarRecords(0).GetRecordTeam(sRecord))
        Me.mvarRecords(iSpot).SetRecordValue(sRecord, Me.mvarRecords(0).GetRecordValue(sRecord))
        Me.mvarRecords(iSpot).SetRecordYear(sRecord, Me.mvarRecords(0).GetRecordYear(sRecord))
    End Sub
    ''' <summary>
    ''' Removes the entry at iSpot for one category by moving slots iSpot+1 to 30 up one; slot 30 is
    ''' left unchanged, so it then matches slot 29. E.g. iSpot = 5 copies 6 to 5 through 30 to 29.
    ''' </summary>
    Public Sub ReorderRecords(sRecord As String, iSpot As Integer)
        Dim i As Integer
        For i = iSpot To 29
            Me.mvarRecords(i).SetRecordFirstName(sRecord, Me.mvarRecords(i + 1).GetRecordFirstName(sRecord))
            Me.mvarRecords(i).SetRecordLastName(sRecord, Me.mvarRecords(i + 1).GetRecordLastName(sRecord))
            Me.mvarRecords(i).SetRecordHome(sRecord, Me.mvarRecords(i + 1).GetRecordHome(sRecord))
            Me.mvarRecords(i).SetRecordOpp(sRecord, Me.mvarRecords(i + 1).GetRecordOpp(sRecord))
            Me.mvarRecords(i).SetRecordTeam(sRecord, Me.mvarRecords(i + 1).GetRecordTeam(sRecord))
            Me.mvarRecords(i).SetRecordValue(sRecord, Me.mvarRecords(i + 1).GetRecordValue(sRecord))
            Me.mvarRecords(i).SetRecordYear(sRecord, Me.mvarRecords(i + 1).GetRecordYear(sRecord))
        Next
    End Sub
    ''' <summary>
    ''' Bubble-sorts slots 1 to 30 into descending order of value for one category, using slot 0 as
    ''' swap space, so whatever was staged there is overwritten. Thirty passes over the 29
    ''' neighbouring pairs suffice for 30 entries, and equal values are not swapped, so their order
    ''' is kept.
    ''' </summary>
    Public Sub OrderRecords(sRecord As String)
        Dim i As Integer
        Dim j As Integer
        For j = 1 To 30
            For i = 1 To 29
                ' E.g. values 5, 9, 7 in slots 1 to 3: the first pass swaps 5 with 9, then 5 with
                ' 7, giving 9, 7, 5.
                If Me.mvarRecords(i).GetRecordValue(sRecord) < Me.mvarRecords(i + 1).GetRecordValue(sRecord) Then
                    Me.mvarRecords(0).SetRecordFirstName(sRecord, Me.mvarRecords(i).GetRecordFirstName(sRecord))
                    Me.mvarRecords(0).SetRecordLastName(sRecord, Me.mvarRecords(i).GetRecordLastName(sRecord))
                    Me.mvarRecords(0).SetRecordHome(sRecord, Me.mvarRecords(i).GetRecordHome(sRecord))
                    Me.mvarRecords(0).SetRecordOpp(sRecord, Me.mvarRecords(i).GetRecordOpp(sRecord))
                    Me.mvarRecords(0).SetRecordTeam(sRecord, Me.mvarRecords(i).GetRecordTeam(sRecord))
                    Me.mvarRecords(0).SetRecordValue(sRecord, Me.mvarRecords(i).GetRecordValue(sRecord))
                    Me.mvarRecords(0).SetRecordYear(sRecord, Me.mvarRecords(i).GetRecordYear(sRecord))

                    Me.mvarRecords(i).SetRecordFirstName(sRecord, Me.mvarRecords(i + 1).GetRecordFirstName(sRecord))
                    Me.mvarRecords(i).SetRecordLastName(sRecord, Me.mvarRecords(i + 1).GetRecordLastName(sRecord))
                    Me.mvarRecords(i).SetRecordHome(sRecord, Me.mvarRecords(i + 1).GetRecordHome(sRecord))
                    Me.mvarRecords(i).SetRecordOpp(sRecord, Me.mvarRecords(i + 1).GetRecordOpp(sRecord))
                    Me.mvarRecords(i).SetRecordTeam(sRecord, Me.mvarRecords(i + 1).GetRecordTeam(sRecord))
                    Me.mvarRecords(i).SetRecordValue(sRecord, Me.mvarRecords(i + 1).GetRecordValue(sRecord))
                    Me.mvarRecords(i).SetRecordYear(sRecord, Me.mvarRecords(i + 1).GetRecordYear(sRecord))

                    Me.mvarRecords(i + 1).SetRecordFirstName(sRecord, Me.mvarRecords(0).GetRecordFirstName(sRecord))
                    Me.mvarRecords(i + 1).SetRecordLastName(sRecord, Me.mvarRecords(0).GetRecordLastName(sRecord))
                    Me.mvarRecords(i + 1).SetRecordHome(sRecord, Me.mvarRecords(0).GetRecordHome(sRecord))
                    Me.mvarRecords(i + 1).SetRecordOpp(sRecord, Me.mvarRecords(0).GetRecordOpp(sRecord))
                    Me.mvarRecords(i + 1).SetRecordTeam(sRecord, Me.mvarRecords(0).GetRecordTeam(sRecord))
                    Me.mvarRecords(i + 1).SetRecordValue(sRecord, Me.mvarRecords(0).GetRecordValue(sRecord))
                    Me.mvarRecords(i + 1).SetRecordYear(sRecord, Me.mvarRecords(0).GetRecordYear(sRecord))
                End If
            Next
        Next
    End Sub
End Class
