' Runs one transfer-recruiting session for the league and then tells the human coaches what comes
' next. InitializeTransfers drives the work: ScoutPlayers spends budget on transfer contacts,
' CPUTransfers places scholarship offers for computer-run teams, and TransferDecisions turns
' points and offers into signings and rebuilds each transfer's top-ten ranking. That order
' matters, because contact slots 21-30 written by ScoutPlayers are read and then cleared by
' TransferDecisions, and offers made by CPUTransfers are resolved in the same call. The methods
' share the global TeamList, PlayerList, TransferList and CoachList, plus the sTransferLine field,
' which TransferDecisions builds and InitializeTransfers mails out. League.GameDate chooses which
' follow-up notices are written and moves the thresholds used while scouting and offering.
Imports ElectricUI.Au.DataAccess

''' <summary>
''' Apart from sTransferLine the class keeps no state between calls; each method works directly on
''' the global lists, so results depend on the order the methods run in.
''' </summary>
Public Class CTransfers
    ''' <summary>
    ''' HTML list of the players who signed during the current call, one player link followed by
    ''' "&lt;br&gt;" per signing. TransferDecisions resets it to "" and appends to it, and
    ''' InitializeTransfers embeds it in every human coach's "Players Transferring" email, so it
    ''' must be built before that email loop runs.
    ''' </summary>
    Private sTransferLine As String

    ''' <summary>
    ''' Handles the session for the current League.GameDate. Scouting, CPU offers and decisions are
    ''' resolved first. On session days 22 through 50 it then advances the calendar and writes the
    ''' next session's notices. On any other day it closes the period with walk-ons and summer
    ''' emails. It ends by mailing the signing list and, unless a skip flag is set, loading a page
    ''' in the UI.
    ''' </summary>
    Public Sub InitializeTransfers()
        Dim sSQL, sBody, sSubject As String
        Dim X As Integer
        ' Every insert below builds a new parameter list first, so parameters from one email never
        ' carry over into the next insert.
        Dim params As New List(Of insertParameterSQLite)

        ' ScoutPlayers must run first: it fills the contact slots 21-30 that TransferDecisions
        ' converts into recruiting points further down in this same call.
        ScoutPlayers()
        ' CPUTransfers records computer teams' offers before decisions are made, so those offers
        ' are resolved in this same session instead of waiting for the next one.
        CPUTransfers()
        ' TransferDecisions signs players, rebuilds sTransferLine, deletes signed entries and
        ' clears contact slots; everything after this point reads the updated rosters and list.
        TransferDecisions()

        ' Day 22 schedules transfer session #2 four days later: 22 + 4 = 26, which is the Day
        ' written into both emails of this branch and the GameDate value that the next ElseIf
        ' tests for.
        If League.GameDate = 22 Then 'transfer session #2
            ' The step passed here, the Day value in the emails, and the next branch's test value
            ' must agree (22 + 4 = 26); if they drift apart, notices and sessions fall out of
            ' step.
            AdvanceDate(4)
            For X = 1 To CoachList.Count
                ' Only coaches who are human, hold a team (TeamID > 0) and have Level 1 receive a
                ' session notice; CoachList is walked from index 1 to Count.
                If CoachList.Item(X).IsHuman = True And CoachList.Item(X).TeamID > 0 And CoachList.Item(X).Level = 1 Then
                    'ok we have someone active with a team so let's start with the news stories
                    If League.UseTransferPortal = True Then
                        ' The portal setting only changes the wording: portal text says transfers
                        ' can play at once, the other text says they sit out a season. Both point
                        ' the coach to the advance button.
                        sSubject = "Transfer Portal Session #2"
                        sBody = "Coach - it is time for the second transfer session of the week. Remember under new rules transfers are able to immediately play. To begin transfer portal session #2 click the advance button in the left side menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages."
                    Else
                        sSubject = "Transfer Session #2"
                        sBody = "Coach - it is time for the second transfer session of the week. Remember players who transfer schools are required to sit out one season. To begin transfer recruiting session #2 click the advance button in the left side menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages."
                    End If
                    params = New List(Of insertParameterSQLite)
                    params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                    params.Add(New insertParameterSQLite With {.name = "@Subject", .value = sSubject})
                    params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                    ' Dated 26, the day the next session falls on after the four-day advance, not
                    ' the current day.
                    params.Add(New insertParameterSQLite With {.name = "@Day", .value = 26})
                    ' CoachID and TeamID tie the email to this coach and team in the coach's own
                    ' Emails table.
                    params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(X).CoachID})
                    params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(X).TeamID})
                    ' Coach notices use type "transfersession"; the commissioner copy below uses
                    ' "transfersessionrun", so the two kinds can be told apart in the Emails
                    ' table.
                    params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfersession"})
                    sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    ' g_ownerDB holds one database per coach keyed by CoachID, so each notice is
                    ' inserted into that coach's own database.
                    g_ownerDB.Item(CoachList.Item(X).CoachID).preparedInsert(sSQL, params, Nothing)
                    ' The sound plays only when the recipient is the coach currently loaded, so
                    ' notices for other coaches in a multiplayer league are silent.
                    If CoachList.Item(X).CoachID = League.CoachLoaded Then
                        PlayNonLoopSound("app\sound\email.wav")
                    End If
                End If
            Next X
            ' The commissioner note is written once per session, after the coach loop, and takes
            ' its subject from whatever sSubject held at the end of that loop.
            sBody = "As Commissioner you have the ability to advance through the season. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes from the email. If this is a single player league you can advance through all the stages without entering the commissioner's office." & "<br><br>" & "To run transfer session #2 click the advance button in the left side menu."
            params = New List(Of insertParameterSQLite)
            params.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
            params.Add(New insertParameterSQLite With {.name = "@Subject", .value = sSubject})
            params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
            params.Add(New insertParameterSQLite With {.name = "@Day", .value = 26})
            ' CoachID 0 and TeamID 0 mark a league-wide message; it goes to g_commishDB rather
            ' than to any coach's database.
            params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfersessionrun"})
            sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
            g_commishDB.preparedInsert(sSQL, params, Nothing)
        ElseIf League.GameDate = 26 Then 'transfer session #3
            ' Session #3 comes three days after day 26: 26 + 3 = 29, the Day on both emails and
            ' the value tested by the next branch.
            AdvanceDate(3)
            For X = 1 To CoachList.Count
                If CoachList.Item(X).IsHuman = True And CoachList.Item(X).TeamID > 0 And CoachList.Item(X).Level = 1 Then
                    'ok we have someone active with a team so let's start with the news stories
                    If League.UseTransferPortal = True Then
                        sSubject = "Transfer Portal Session #3"
                        ' Sessions alternate between a three-day and a four-day step, so the text
                        ' alternates between a week summary and a "second session of the week"
                        ' reminder.
                        sBody = "Coach - hopefully the first week of transfer recruiting went well for your team. Remember under new rules transfers are able to immediately play. To begin transfer portal session #3 click the advance button in the left side menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages."
                    Else
                        sSubject = "Transfer Session #3"
                        sBody = "Coach - hopefully the first week of transfer recruiting went well for your team. Remember players who transfer schools are required to sit out one season. To begin transfer recruiting session #3 click the advance button in the left side menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages."
                    End If
                    params = New List(Of insertParameterSQLite)
                    params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                    params.Add(New insertParameterSQLite With {.name = "@Subject", .value = sSubject})
                    params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                    ' Dated 29 to match the day reached after the three-day advance.
                    params.Add(New insertParameterSQLite With {.name = "@Day", .value = 29})
                    params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(X).CoachID})
                    params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(X).TeamID})
                    params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfersession"})
                    sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    g_ownerDB.Item(CoachList.Item(X).CoachID).preparedInsert(sSQL, params, Nothing)
                    If CoachList.Item(X).CoachID = League.CoachLoaded Then
                        PlayNonLoopSound("app\sound\email.wav")
                    End If
                End If
            Next X
            sBody = "As Commissioner you have the ability to advance through the season. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes from the email. If this is a single player league you can advance through all the stages without entering the commissioner's office." & "<br><br>" & "To run transfer session #3 click the advance button in the left side menu."
            params = New List(Of insertParameterSQLite)
            params.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
            params.Add(New insertParameterSQLite With {.name = "@Subject", .value = sSubject})
            params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
            params.Add(New insertParameterSQLite With {.name = "@Day", .value = 29})
            params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfersessionrun"})
            sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
            g_commishDB.preparedInsert(sSQL, params, Nothing)
        ElseIf League.GameDate = 29 Then 'transfer session #4
            ' Session #4: 29 + 4 = 33, matching the Day values and the next branch's test.
            AdvanceDate(4)
            For X = 1 To CoachList.Count
                If CoachList.Item(X).IsHuman = True And CoachList.Item(X).TeamID > 0 And CoachList.Item(X).Level = 1 Then
                    'ok we have someone active with a team so let's start with the news stories
                    If League.UseTransferPortal = True Then
                        sSubject = "Transfer Portal Session #4"
                        sBody = "Coach - it is time for the second transfer session of the week. Remember under new rules transfers are able to immediately play. To begin transfer portal session #4 click the advance button in the left side menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages."
                    Else
                        sSubject = "Transfer Session #4"
                        sBody = "Coach - it is time for the second transfer session of the week. Remember players who transfer schools are required to sit out one season. To begin transfer recruiting session #4 click the advance button in the left side menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages."
                    End If
                    params = New List(Of insertParameterSQLite)
                    params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                    params.Add(New insertParameterSQLite With {.name = "@Subject", .value = sSubject})
                    params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                    params.Add(New insertParameterSQLite With {.name = "@Day", .value = 33})
                    params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(X).CoachID})
                    params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(X).TeamID})
                    params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfersession"})
                    sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    g_ownerDB.Item(CoachList.Item(X).CoachID).preparedInsert(sSQL, params, Nothing)
                    If CoachList.Item(X).CoachID = League.CoachLoaded Then
                        PlayNonLoopSound("app\sound\email.wav")
                    End If
                End If
            Next X
            sBody = "As Commissioner you have the ability to advance through the season. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes from the email. If this is a single player league you can advance through all the stages without entering the commissioner's office." & "<br><br>" & "To run transfer session #4 click the advance button in the left side menu."
            params = New List(Of insertParameterSQLite)
            params.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
            params.Add(New insertParameterSQLite With {.name = "@Subject", .value = sSubject})
            params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
            params.Add(New insertParameterSQLite With {.name = "@Day", .value = 33})
            params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfersessionrun"})
            sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
            g_commishDB.preparedInsert(sSQL, params, Nothing)
        ElseIf League.GameDate = 33 Then 'transfer session #5
            ' Session #5: 33 + 3 = 36. From day 36 on, ScoutPlayers and CPUTransfers widen the
            ' CreditsPot window they accept.
            AdvanceDate(3)
            For X = 1 To CoachList.Count
                If CoachList.Item(X).IsHuman = True And CoachList.Item(X).TeamID > 0 And CoachList.Item(X).Level = 1 Then
                    'ok we have someone active with a team so let's start with the news stories
                    If League.UseTransferPortal = True Then
                        sSubject = "Transfer Portal Session #5"
                        sBody = "Coach - hopefully the second week of transfer recruiting went well for your team. Remember under new rules transfers are able to immediately play. To begin transfer portal session #5 click the advance button in the left side menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages."
                    Else
                        sSubject = "Transfer Session #5"
                        sBody = "Coach - hopefully the second week of transfer recruiting went well for your team. Remember players who transfer schools are required to sit out one season. To begin transfer recruiting session #5 click the advance button in the left side menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages."
                    End If
                    params = New List(Of insertParameterSQLite)
                    params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                    params.Add(New insertParameterSQLite With {.name = "@Subject", .value = sSubject})
                    params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                    params.Add(New insertParameterSQLite With {.name = "@Day", .value = 36})
                    params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(X).CoachID})
                    params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(X).TeamID})
                    params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfersession"})
                    sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    g_ownerDB.Item(CoachList.Item(X).CoachID).preparedInsert(sSQL, params, Nothing)
                    If CoachList.Item(X).CoachID = League.CoachLoaded Then
                        PlayNonLoopSound("app\sound\email.wav")
                    End If
                End If
            Next X
            sBody = "As Commissioner you have the ability to advance through the season. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes from the email. If this is a single player league you can advance through all the stages without entering the commissioner's office." & "<br><br>" & "To run transfer session #5 click the advance button in the left side menu."
            params = New List(Of insertParameterSQLite)
            params.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
            params.Add(New insertParameterSQLite With {.name = "@Subject", .value = sSubject})
            params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
            params.Add(New insertParameterSQLite With {.name = "@Day", .value = 36})
            params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfersessionrun"})
            sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
            g_commishDB.preparedInsert(sSQL, params, Nothing)
        ElseIf League.GameDate = 36 Then 'transfer session #6
            ' Session #6: 36 + 4 = 40. From day 40 CPUTransfers switches to smaller random score
            ' ranges.
            AdvanceDate(4)
            For X = 1 To CoachList.Count
                If CoachList.Item(X).IsHuman = True And CoachList.Item(X).TeamID > 0 And CoachList.Item(X).Level = 1 Then
                    'ok we have someone active with a team so let's start with the news stories
                    If League.UseTransferPortal = True Then
                        sSubject = "Transfer Portal Session #6"
                        sBody = "Coach - it is time for the second transfer session of the week. Remember under new rules transfers are able to immediately play. To begin transfer portal session #6 click the advance button in the left side menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages."
                    Else
                        sSubject = "Transfer Session #6"
                        sBody = "Coach - it is time for the second transfer session of the week. Remember players who transfer schools are required to sit out one season. To begin transfer recruiting session #6 click the advance button in the left side menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages."
                    End If
                    params = New List(Of insertParameterSQLite)
                    params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                    params.Add(New insertParameterSQLite With {.name = "@Subject", .value = sSubject})
                    params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                    params.Add(New insertParameterSQLite With {.name = "@Day", .value = 40})
                    params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(X).CoachID})
                    params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(X).TeamID})
                    params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfersession"})
                    sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    g_ownerDB.Item(CoachList.Item(X).CoachID).preparedInsert(sSQL, params, Nothing)
                    If CoachList.Item(X).CoachID = League.CoachLoaded Then
                        PlayNonLoopSound("app\sound\email.wav")
                    End If
                End If
            Next X
            sBody = "As Commissioner you have the ability to advance through the season. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes from the email. If this is a single player league you can advance through all the stages without entering the commissioner's office." & "<br><br>" & "To run transfer session #6 click the advance button in the left side menu."
            params = New List(Of insertParameterSQLite)
            params.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
            params.Add(New insertParameterSQLite With {.name = "@Subject", .value = sSubject})
            params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
            params.Add(New insertParameterSQLite With {.name = "@Day", .value = 40})
            params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfersessionrun"})
            sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
            g_commishDB.preparedInsert(sSQL, params, Nothing)
        ElseIf League.GameDate = 40 Then 'transfer session #7
            ' Session #7: 40 + 3 = 43.
            AdvanceDate(3)
            For X = 1 To CoachList.Count
                If CoachList.Item(X).IsHuman = True And CoachList.Item(X).TeamID > 0 And CoachList.Item(X).Level = 1 Then
                    'ok we have someone active with a team so let's start with the news stories
                    If League.UseTransferPortal = True Then
                        sSubject = "Transfer Portal Session #7"
                        sBody = "Coach - hopefully the third week of transfer recruiting went well for your team. Remember under new rules transfers are able to immediately play. To begin transfer portal session #7 click the advance button in the left side menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages."
                    Else
                        sSubject = "Transfer Session #7"
                        sBody = "Coach - hopefully the third week of transfer recruiting went well for your team.  Remember players who transfer schools are required to sit out one season. To begin transfer recruiting session #7 click the advance button in the left side menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages."
                    End If
                    params = New List(Of insertParameterSQLite)
                    params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                    params.Add(New insertParameterSQLite With {.name = "@Subject", .value = sSubject})
                    params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                    params.Add(New insertParameterSQLite With {.name = "@Day", .value = 43})
                    params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(X).CoachID})
                    params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(X).TeamID})
                    params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfersession"})
                    sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    g_ownerDB.Item(CoachList.Item(X).CoachID).preparedInsert(sSQL, params, Nothing)
                    If CoachList.Item(X).CoachID = League.CoachLoaded Then
                        PlayNonLoopSound("app\sound\email.wav")
                    End If
                End If
            Next X
            sBody = "As Commissioner you have the ability to advance through the season. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes from the email. If this is a single player league you can advance through all the stages without entering the commissioner's office." & "<br><br>" & "To run transfer session #7 click the advance button in the left side menu."
            params = New List(Of insertParameterSQLite)
            params.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
            params.Add(New insertParameterSQLite With {.name = "@Subject", .value = sSubject})
            params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
            params.Add(New insertParameterSQLite With {.name = "@Day", .value = 43})
            params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfersessionrun"})
            sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
            g_commishDB.preparedInsert(sSQL, params, Nothing)
        ElseIf League.GameDate = 43 Then 'transfer session #8
            ' Session #8: 43 + 4 = 47. From day 47 CPUTransfers allows one more player per
            ' position.
            AdvanceDate(4)
            For X = 1 To CoachList.Count
                If CoachList.Item(X).IsHuman = True And CoachList.Item(X).TeamID > 0 And CoachList.Item(X).Level = 1 Then
                    'ok we have someone active with a team so let's start with the news stories
                    If League.UseTransferPortal = True Then
                        sSubject = "Transfer Portal Session #8"
                        sBody = "Coach - it is time for the second transfer session of the week. Remember under new rules transfers are able to immediately play. To begin transfer portal session #8 click the advance button in the left side menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages."
                    Else
                        sSubject = "Transfer Session #8"
                        sBody = "Coach - it is time for the second transfer session of the week. Remember players who transfer schools are required to sit out one season. To begin transfer recruiting session #8 click the advance button in the left side menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages."
                    End If
                    params = New List(Of insertParameterSQLite)
                    params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                    params.Add(New insertParameterSQLite With {.name = "@Subject", .value = sSubject})
                    params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                    params.Add(New insertParameterSQLite With {.name = "@Day", .value = 47})
                    params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(X).CoachID})
                    params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(X).TeamID})
                    params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfersession"})
                    sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    g_ownerDB.Item(CoachList.Item(X).CoachID).preparedInsert(sSQL, params, Nothing)
                    If CoachList.Item(X).CoachID = League.CoachLoaded Then
                        PlayNonLoopSound("app\sound\email.wav")
                    End If
                End If
            Next X
            sBody = "As Commissioner you have the ability to advance through the season. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes from the email. If this is a single player league you can advance through all the stages without entering the commissioner's office." & "<br><br>" & "To run transfer session #8 click the advance button in the left side menu."
            params = New List(Of insertParameterSQLite)
            params.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
            params.Add(New insertParameterSQLite With {.name = "@Subject", .value = sSubject})
            params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
            params.Add(New insertParameterSQLite With {.name = "@Day", .value = 47})
            params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfersessionrun"})
            sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
            g_commishDB.preparedInsert(sSQL, params, Nothing)
        ElseIf League.GameDate = 47 Then 'transfer session #9
            ' Session #9: 47 + 3 = 50; the body text warns that this is the last week of sessions.
            AdvanceDate(3)
            For X = 1 To CoachList.Count
                If CoachList.Item(X).IsHuman = True And CoachList.Item(X).TeamID > 0 And CoachList.Item(X).Level = 1 Then
                    'ok we have someone active with a team so let's start with the news stories
                    If League.UseTransferPortal = True Then
                        sSubject = "Transfer Portal Session #9"
                        sBody = "Coach - hopefully the fourth week of transfer recruiting went well for your team - just as a reminder this will be the last week of transfer sessions. Remember under new rules transfers are able to immediately play. To begin transfer portal session #9 click the advance button in the left side menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages."
                    Else
                        sSubject = "Transfer Session #9"
                        sBody = "Coach - hopefully the fourth week of transfer recruiting went well for your team - just as a reminder this will be the last week of transfer sessions.  Remember players who transfer schools are required to sit out one season. To begin transfer recruiting session #9 click the advance button in the left side menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages."
                    End If
                    params = New List(Of insertParameterSQLite)
                    params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                    params.Add(New insertParameterSQLite With {.name = "@Subject", .value = sSubject})
                    params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                    params.Add(New insertParameterSQLite With {.name = "@Day", .value = 50})
                    params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(X).CoachID})
                    params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(X).TeamID})
                    params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfersession"})
                    sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    g_ownerDB.Item(CoachList.Item(X).CoachID).preparedInsert(sSQL, params, Nothing)
                    If CoachList.Item(X).CoachID = League.CoachLoaded Then
                        PlayNonLoopSound("app\sound\email.wav")
                    End If
                End If
            Next X
            sBody = "As Commissioner you have the ability to advance through the season. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes from the email. If this is a single player league you can advance through all the stages without entering the commissioner's office." & "<br><br>" & "To run transfer session #9 click the advance button in the left side menu."
            params = New List(Of insertParameterSQLite)
            params.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
            params.Add(New insertParameterSQLite With {.name = "@Subject", .value = sSubject})
            params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
            params.Add(New insertParameterSQLite With {.name = "@Day", .value = 50})
            params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfersessionrun"})
            sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
            g_commishDB.preparedInsert(sSQL, params, Nothing)
        ElseIf League.GameDate = 50 Then 'transfer session #10
            ' Session #10: 50 + 3 = 53. No branch tests for 53, so the call made on that day falls
            ' into the Else below and closes the transfer period.
            AdvanceDate(3)
            For X = 1 To CoachList.Count
                If CoachList.Item(X).IsHuman = True And CoachList.Item(X).TeamID > 0 And CoachList.Item(X).Level = 1 Then
                    'ok we have someone active with a team so let's start with the news stories
                    If League.UseTransferPortal = True Then
                        sSubject = "Transfer Portal Session #10"
                        sBody = "Coach - it is time for the second transfer session of the week. Remember under new rules transfers are able to immediately play. To begin transfer portal session #10 click the advance button in the left side menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages."
                    Else
                        sSubject = "Transfer Session #10"
                        sBody = "Coach - it is time for the second transfer session of the week. Remember players who transfer schools are required to sit out one season. To begin transfer recruiting session #10 click the advance button in the left side menu. You can also click the <b>skip sessions</b> button to sim through the remaining stages."
                    End If
                    params = New List(Of insertParameterSQLite)
                    params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                    params.Add(New insertParameterSQLite With {.name = "@Subject", .value = sSubject})
                    params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                    params.Add(New insertParameterSQLite With {.name = "@Day", .value = 53})
                    params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(X).CoachID})
                    params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                    params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(X).TeamID})
                    params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfersession"})
                    sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                    g_ownerDB.Item(CoachList.Item(X).CoachID).preparedInsert(sSQL, params, Nothing)
                    If CoachList.Item(X).CoachID = League.CoachLoaded Then
                        PlayNonLoopSound("app\sound\email.wav")
                    End If
                End If
            Next X
            sBody = "As Commissioner you have the ability to advance through the season. Remember that if you are running a MultiPlayer league make sure you have imported all the team files prior to running any processes from the email. If this is a single player league you can advance through all the stages without entering the commissioner's office." & "<br><br>" & "To run transfer session #10 click the advance button in the left side menu."
            params = New List(Of insertParameterSQLite)
            params.Add(New insertParameterSQLite With {.name = "@From", .value = "DDS:CB 2024 Developer"})
            params.Add(New insertParameterSQLite With {.name = "@Subject", .value = sSubject})
            params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
            params.Add(New insertParameterSQLite With {.name = "@Day", .value = 53})
            params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
            params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfersessionrun"})
            sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
            g_commishDB.preparedInsert(sSQL, params, Nothing)
        Else
            ' Any day not listed above ends the transfer phase. Walk-ons run after
            ' TransferDecisions, so they only pad rosters that are still under 15 after the final
            ' signings.
            MakeWalkons()
            AdvanceDate(3)
            ' Summer emails are created after the date has moved forward by three days.
            MakeSummerEmails()
        End If
        ' Every human coach gets the signing list, including coaches without a team; unlike the
        ' session notices, Level is not checked here.
        For X = 1 To CoachList.Count
            If CoachList.Item(X).IsHuman = True Then
                'ok we have someone active with a team so let's start with the news stories
                If CoachList.Item(X).TeamID > 0 Then
                    sBody = "The following players are transferring schools for this coming season: " & "<br><br>" & sTransferLine & "<br><br><br>" & "Athletic Director" & "<br>" & TeamList.Item(CoachList.Item(X).TeamID).GetSchoolName
                Else
                    ' Coaches without a team get the list with no signature. If nobody signed this
                    ' session, sTransferLine is empty and the list section of the email is blank.
                    sBody = "The following players are transferring schools for this coming season: " & "<br><br>" & sTransferLine
                End If
                params = New List(Of insertParameterSQLite)
                params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                params.Add(New insertParameterSQLite With {.name = "@Subject", .value = "Players Transferring"})
                params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                ' Day is League.GameDate as it reads at this point, after the AdvanceDate call in
                ' the branch above, unlike the fixed Day numbers used in the session notices.
                params.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(X).CoachID})
                params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(X).TeamID})
                ' Type "transferlist" separates this list email from the session notices and from
                ' the individual signing emails of type "transfers".
                params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transferlist"})
                sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                g_ownerDB.Item(CoachList.Item(X).CoachID).preparedInsert(sSQL, params, Nothing)
                If CoachList.Item(X).CoachID = League.CoachLoaded Then
                    PlayNonLoopSound("app\sound\email.wav")
                End If
            End If
        Next X
        ' Navigation state is reset before any page change; sLastForm copies the "NO" marker, so
        ' neither the current nor the previous form refers to the page that started the session.
        EmptyBackStack = True
        sActiveForm = "NO"
        sLastForm = sActiveForm
        ' Navigation is skipped whenever SummerSkip or TransferSkip is set, so skip runs can chain
        ' several sessions without loading pages.
        If SummerSkip = False And TransferSkip = False Then
            ' UserLoaded > 0 indexes CoachList: a coach with a team goes to dashboard.html, a
            ' coach without one to office.html. A value of 0 leads to the commissioner's office,
            ' and negative values load no page.
            If UserLoaded > 0 Then 'try to go back to coach office if possible
                If CoachList.Item(UserLoaded).TeamID > 0 Then
                    g_webUI.GoToPage("dashboard.html", True)
                Else
                    g_webUI.GoToPage("office.html", True)
                End If
            ElseIf UserLoaded = 0 Then
                g_webUI.GoToPage("commishoffice.html", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pads every team with fewer than 15 players up to 15 walk-ons, placing each one at the
    ''' position the team has fewest of. It counts current players per position (1-5), then for each
    ''' missing spot picks the least-filled position, takes the first player record with no team,
    ''' and calls CreateWalkOn. Ratings and the roster setup are then refreshed for that team.
    ''' </summary>
    Private Sub MakeWalkons()
        ' Z(1..5) counts players per position for the current team; Z(0) is not used. A, B and C
        ' are scratch values for the minimum search.
        Dim X, Y, Z(5), A, B, C, iPlayer As Integer
        ' One CRosterSetup instance is reused for every padded team.
        Dim rl As New CRosterSetup

        For X = 1 To TeamList.Count
            If TeamList.Item(X).NumPlayers < 15 Then
                ' The counts are reset for each team, because Z is shared across the whole team
                ' loop.
                For Y = 1 To 5
                    Z(Y) = 0
                Next Y
                For Y = 1 To TeamList.Item(X).NumPlayers
                    ' Roster slots that read 0 are empty and skipped; otherwise the player's
                    ' Position (1-5) selects the counter to increase.
                    If TeamList.Item(X).GetCurrentPlayers(Y) > 0 Then
                        Z(PlayerList.Item(TeamList.Item(X).GetCurrentPlayers(Y)).Position) = Z(PlayerList.Item(TeamList.Item(X).GetCurrentPlayers(Y)).Position) + 1
                    End If
                Next Y
                ' Runs from NumPlayers + 1 to 15, so exactly 15 - NumPlayers walk-ons are created;
                ' for example 12 players leads to 3 walk-ons.
                For Y = TeamList.Item(X).NumPlayers + 1 To 15
                    ' A starts at 10 and the test is a strict <, so the lowest-numbered position
                    ' with the fewest players wins. Counts [3,2,2,4,3] give B = 2. If every count
                    ' is 10 or more, B keeps the value it already had.
                    A = 10
                    For C = 1 To 5
                        If Z(C) < A Then
                            B = C
                            A = Z(C)
                        End If
                    Next C
                    ' Finds the first PlayerList entry whose TeamID is 0. Setting C to
                    ' PlayerList.Count ends the loop after this pass. If no free entry exists,
                    ' iPlayer keeps the value it already had.
                    For C = 1 To PlayerList.Count
                        If PlayerList.Item(C).TeamID = 0 Then
                            iPlayer = C
                            C = PlayerList.Count
                        End If
                    Next C
                    ' A prestige sum of 50 or more passes 0 as the second argument, a lower sum
                    ' passes -1; the other arguments are the same. Example: current 30 +
                    ' historical 25 = 55 passes 0.
                    If TeamList.Item(X).CurrentPrestige + TeamList.Item(X).HistoricalPrestige >= 50 Then
                        CreateWalkOn(B, 0, TeamList.Item(X).TeamID, False, iPlayer)
                    Else
                        CreateWalkOn(B, -1, TeamList.Item(X).TeamID, False, iPlayer)
                    End If
                    ' Counting the new player keeps later picks balanced: after a walk-on at
                    ' position 2, counts [3,3,2,4,3] send the next one to position 3.
                    Z(B) = Z(B) + 1
                Next Y
                ' In single-player leagues only human-owned teams are re-rated; in multiplayer
                ' leagues every padded team is re-rated.
                If League.IsMPLeague = False Then
                    If TeamList.Item(X).HumanOwned = True Then
                        Call RatePlayers(TeamList.Item(X).TeamID, TeamList.Item(X).TeamID)
                    End If
                Else
                    Call RatePlayers(TeamList.Item(X).TeamID, TeamList.Item(X).TeamID)
                End If
                ' The roster setup runs with True once per padded team, after all of that team's
                ' walk-ons exist.
                rl.Initialize(TeamList.Item(X).TeamID, True) 's is startup for initialize routine
            End If
        Next X

    End Sub
    ''' <summary>
    ''' Spends budget on transfer contacts. Human teams' slots 1-20 (filled at random when
    ''' AutoOffseason is on) are rated through RateIndivPlayer, and then slots 1-20 are cleared for
    ''' every team. Computer-run teams then sample TransferList and put up to ten contacts into
    ''' slots 21-30, priced by tier, which TransferDecisions later turns into recruiting points.
    ''' </summary>
    Private Sub ScoutPlayers()
        Dim X, Y, C, T As Integer
        Dim bFound As Boolean
        ' Marks TransferList indices already drawn for the current team. Only indices 1-1500 can
        ' be marked; larger indices can be drawn but are ignored.
        Dim bDone1500(1500) As Boolean
        ' iFree1, iFree2 and iFree3 count the remaining cheap, middle and expensive contact slots;
        ' iMinCred and iMaxCred bound the CreditsPot a team will contact.
        Dim iPrestige, iMaxCred, iMinCred, iFree1, iFree2, iFree3 As Integer

        For X = 1 To TeamList.Count
            If TeamList.Item(X).HumanOwned = True Then
                ' Under AutoOffseason, human teams get up to 20 random contacts at 200 each. Each
                ' draw happens only while the budget is above 10000 and more than 20 transfers
                ' exist. C is drawn independently each time, so the same transfer can land in two
                ' slots.
                If League.AutoOffseason = True Then
                    For Y = 1 To 20
                        If TeamList.Item(X).CurrentBudget > 10000 And TransferList.Count > 20 Then
                            C = RandomRange(1, TransferList.Count)
                            ' Slots 1-20 hold the PlayerID of the chosen transfer, not its
                            ' position in TransferList.
                            TeamList.Item(X).SetTransferContact(TransferList.Item(C).PlayerID, Y)
                            TeamList.Item(X).CurrentBudget = TeamList.Item(X).CurrentBudget - 200
                        End If
                    Next Y
                End If
                ' Every non-zero slot is rated before the clear below wipes it, so a human team's
                ' picks affect one session only.
                For Y = 1 To 20
                    If TeamList.Item(X).GetTransferContact(Y) > 0 Then
                        Call RateIndivPlayer(TeamList.Item(X).TeamID, TeamList.Item(X).GetTransferContact(Y))
                    End If
                Next Y
            End If
            ' Slots 1-20 are cleared for every team, human-owned or not.
            For Y = 1 To 20
                TeamList.Item(X).SetTransferContact(0, Y)
            Next Y
        Next X

        For X = 1 To TeamList.Count
            With TeamList.Item(X)
                ' Same eligibility as in CPUTransfers: computer-owned teams, every team when
                ' AutoOffseason is on, and any team whose first coach is not human. GetCoachID(1)
                ' is used directly as a CoachList index.
                If .HumanOwned = False Or League.AutoOffseason = True Or CoachList.Item(.GetCoachID(1)).IsHuman = False Then
                    If TransferList.Count > 0 Then
                        ' The draw marks are reset per team, so different teams may contact the
                        ' same transfer.
                        For Y = 1 To 1500
                            bDone1500(Y) = False
                        Next Y
                        C = 0
                        ' Five cheap slots (21-25 at 100), three middle slots (26-28 at 500) and
                        ' two expensive slots (29-30 at 1000) give at most ten contacts and 4000
                        ' spent per team per session.
                        iFree1 = 5
                        iFree2 = 3
                        iFree3 = 2
                        ' Teams with a budget at or below 15% of OrigBudget scout nothing.
                        ' Example: OrigBudget 40000 means the budget must be above 6000.
                        If .CurrentBudget > TeamList.Item(X).OrigBudget * 0.15 Then
                            iPrestige = .CurrentPrestige + .HistoricalPrestige
                            ' Prestige bands set the CreditsPot window a team targets: a sum of 70
                            ' or more accepts 300 to 8000, a sum under 20 accepts anything up to
                            ' 250 (minimum -1000).
                            If iPrestige >= 70 Then
                                iMaxCred = 8000
                                iMinCred = 300
                            ElseIf iPrestige >= 55 Then
                                iMaxCred = 650
                                iMinCred = 250
                            ElseIf iPrestige >= 35 Then
                                iMaxCred = 500
                                iMinCred = 175
                            ElseIf iPrestige >= 20 Then
                                iMaxCred = 400
                                iMinCred = 100
                            Else
                                iMaxCred = 250
                                iMinCred = -1000
                            End If
                            ' From day 36 the window widens: +25/-50 on day 36, +50/-100 on day
                            ' 40, +50/-150 on day 43, +100/-200 on day 47, and +100/-250 on any
                            ' later day. Example: a sum of 60 on day 40 accepts 250 - 100 = 150 up
                            ' to 650 + 50 = 700.
                            If League.GameDate >= 36 Then
                                If League.GameDate = 36 Then
                                    iMaxCred = iMaxCred + 25
                                    iMinCred = iMinCred - 50
                                ElseIf League.GameDate = 40 Then
                                    iMaxCred = iMaxCred + 50
                                    iMinCred = iMinCred - 100
                                ElseIf League.GameDate = 43 Then
                                    iMaxCred = iMaxCred + 50
                                    iMinCred = iMinCred - 150
                                ElseIf League.GameDate = 47 Then
                                    iMaxCred = iMaxCred + 100
                                    iMinCred = iMinCred - 200
                                Else
                                    iMaxCred = iMaxCred + 100
                                    iMinCred = iMinCred - 250
                                End If
                            End If
                            ' Random draws without repetition within the first 1500 indices; C
                            ' counts distinct indices drawn, whether or not they lead to a
                            ' contact.
                            bFound = True
                            While bFound = True
                                T = RandomRange(1, TransferList.Count)
                                ' An index above 1500 cannot be marked, so it is skipped without
                                ' counting toward C.
                                If T <= 1500 Then
                                    If bDone1500(T) = False Then
                                        bDone1500(T) = True
                                        C = C + 1
                                        ' CreditsPot must fall inside the window, both ends
                                        ' included.
                                        If PlayerList.Item(TransferList.Item(T).PlayerID).CreditsPot <= iMaxCred And PlayerList.Item(TransferList.Item(T).PlayerID).CreditsPot >= iMinCred Then
                                            ' If this team is among the player's top three, the
                                            ' expensive slots are used first, then the middle
                                            ' ones, then the cheap ones. GetTopTen is compared
                                            ' against X, the team's TeamList position.
                                            If TransferList.Item(T).GetTopTen(1) = X Or TransferList.Item(T).GetTopTen(2) = X Or TransferList.Item(T).GetTopTen(3) = X Then
                                                If iFree3 > 0 Then
                                                    iFree3 = iFree3 - 1
                                                    ' Slot arithmetic: after the decrement, iFree3 going
                                                    ' 2→1 gives slot 29 and 1→0 gives slot 30. 28 -
                                                    ' iFree2 gives 26, 27, 28 and 25 - iFree1 gives 21
                                                    ' to 25. These ranges must stay aligned with the Y ≤
                                                    ' 25 and Y ≤ 28 tiers in TransferDecisions.
                                                    TeamList.Item(X).SetTransferContact(T, 30 - iFree3)
                                                    ' Slots 21-30 hold T, the TransferList index, which
                                                    ' TransferDecisions uses directly to look the entry
                                                    ' up.
                                                    TeamList.Item(X).CurrentBudget = TeamList.Item(X).CurrentBudget - 1000
                                                ElseIf iFree2 > 0 Then
                                                    iFree2 = iFree2 - 1
                                                    TeamList.Item(X).SetTransferContact(T, 28 - iFree2)
                                                    TeamList.Item(X).CurrentBudget = TeamList.Item(X).CurrentBudget - 500
                                                ElseIf iFree1 > 0 Then
                                                    iFree1 = iFree1 - 1
                                                    TeamList.Item(X).SetTransferContact(T, 25 - iFree1)
                                                    TeamList.Item(X).CurrentBudget = TeamList.Item(X).CurrentBudget - 100
                                                End If
                                            ElseIf TransferList.Item(T).GetTopTen(4) = X Or TransferList.Item(T).GetTopTen(5) = X Or TransferList.Item(T).GetTopTen(6) = X Or TransferList.Item(T).GetTopTen(7) = X Or TransferList.Item(T).GetTopTen(8) = X Or TransferList.Item(T).GetTopTen(9) = X Or TransferList.Item(T).GetTopTen(10) = X Then
                                                ' A player ranked 4-10 can take an expensive slot
                                                ' only after more than 30 distinct draws, which
                                                ' leaves the early expensive slots for top-three
                                                ' players.
                                                If iFree3 > 0 And C > 30 Then
                                                    iFree3 = iFree3 - 1
                                                    TeamList.Item(X).SetTransferContact(T, 30 - iFree3)
                                                    TeamList.Item(X).CurrentBudget = TeamList.Item(X).CurrentBudget - 1000
                                                ElseIf iFree2 > 0 Then
                                                    iFree2 = iFree2 - 1
                                                    TeamList.Item(X).SetTransferContact(T, 28 - iFree2)
                                                    TeamList.Item(X).CurrentBudget = TeamList.Item(X).CurrentBudget - 500
                                                ElseIf iFree1 > 0 Then
                                                    iFree1 = iFree1 - 1
                                                    TeamList.Item(X).SetTransferContact(T, 25 - iFree1)
                                                    TeamList.Item(X).CurrentBudget = TeamList.Item(X).CurrentBudget - 100
                                                End If
                                            Else
                                                ' An unranked player can take a middle slot only
                                                ' after more than 50 draws and never an expensive
                                                ' one; otherwise only a cheap slot.
                                                If iFree2 > 0 And C > 50 Then
                                                    iFree2 = iFree2 - 1
                                                    TeamList.Item(X).SetTransferContact(T, 28 - iFree2)
                                                    TeamList.Item(X).CurrentBudget = TeamList.Item(X).CurrentBudget - 500
                                                ElseIf iFree1 > 0 Then
                                                    iFree1 = iFree1 - 1
                                                    TeamList.Item(X).SetTransferContact(T, 25 - iFree1)
                                                    TeamList.Item(X).CurrentBudget = TeamList.Item(X).CurrentBudget - 100
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                ' Sampling stops after 500 distinct draws, once every entry has
                                ' been drawn, or when all ten slots are used. Example: with 20
                                ' transfers the loop ends when C reaches 20.
                                If C >= 500 Or C >= TransferList.Count Then
                                    bFound = False
                                ElseIf iFree1 = 0 And iFree2 = 0 And iFree3 = 0 Then
                                    bFound = False
                                End If
                            End While
                        End If
                    End If
                End If
            End With
        Next
    End Sub
    ''' <summary>
    ''' Makes scholarship offers for computer-run teams, highest prestige first, so an offer from a
    ''' stronger team can keep weaker teams away from the same player. For each team it counts
    ''' players per position and players with InjuryID 56, derives a CreditsPot window from prestige
    ''' and date, and for each available scholarship picks the best-scoring eligible transfer.
    ''' Offers are only flagged on the transfer entry here; TransferDecisions resolves them.
    ''' </summary>
    Private Sub CPUTransfers()
        ' Z(1..5) counts players per position for the current team, including offers made during
        ' this call.
        Dim X, Y, A, C, Z(5), iPrestige As Integer
        Dim bNoInjured As Boolean
        Dim iInjured, iLowDamage, iHighDamage As Integer
        Dim iSearchTransfer, iSearchPlayer, iScoreValue, iScoreWinner, iRandomValue As Integer
        ' iBestOffer is indexed by TransferList position (up to 1500); iSaveTeam and iPSort are
        ' indexed by sorted rank and sized for up to 363 teams.
        Dim iBestOffer(1500), iSaveTeam(363), iPSort(363), K As Integer

        For X = 1 To TeamList.Count
            iSaveTeam(X) = 0
            iPSort(X) = 0
        Next X
        ' iSaveTeam(rank) holds a TeamList index and iPSort(rank) holds that team's prestige sum;
        ' the sort swaps them together so they stay paired.
        For X = 1 To TeamList.Count
            iSaveTeam(X) = X
            iPSort(X) = TeamList.Item(X).CurrentPrestige + TeamList.Item(X).HistoricalPrestige
        Next X
        ' Each pass moves larger sums toward rank 1. A swap needs a strict >, so equal sums keep
        ' list order. Example: sums [40, 75, 60] end as [75, 60, 40] with iSaveTeam [2, 3, 1].
        For X = 1 To TeamList.Count
            For Y = TeamList.Count To X + 1 Step -1
                If iPSort(Y) > iPSort(Y - 1) Then
                    K = iSaveTeam(Y)
                    iSaveTeam(Y) = iSaveTeam(Y - 1)
                    iSaveTeam(Y - 1) = K
                    K = iPSort(Y)
                    iPSort(Y) = iPSort(Y - 1)
                    iPSort(Y - 1) = K
                End If
            Next Y
        Next
        ' iBestOffer(C) holds the highest prestige sum of any team that offered to transfer entry C
        ' during this call.
        For X = 1 To 1500
            iBestOffer(X) = 0
        Next X
        For X = 1 To TeamList.Count
            ' Same eligibility test as in ScoutPlayers, applied to teams in prestige order.
            If TeamList.Item(iSaveTeam(X)).HumanOwned = False Or League.AutoOffseason = True Or CoachList.Item(TeamList.Item(iSaveTeam(X)).GetCoachID(1)).IsHuman = False Then
                For Y = 1 To 5
                    Z(Y) = 0
                Next Y
                iHighDamage = 0
                iLowDamage = 0
                iInjured = 0
                For Y = 1 To TeamList.Item(iSaveTeam(X)).NumPlayers
                    ' Players whose InjuryID equals 56 are counted; three or more stop all offers
                    ' from this team in this session.
                    If PlayerList.Item(TeamList.Item(iSaveTeam(X)).GetCurrentPlayers(Y)).InjuryID = 56 Then
                        iInjured = iInjured + 1
                    End If
                Next Y
                ' iPrestige comes from the sorted array and equals this team's prestige sum.
                iPrestige = iPSort(X)
                ' Same bands as ScoutPlayers, stored in iHighDamage and iLowDamage; the two
                ' methods must stay in step for contacts and offers to target the same players.
                If iPrestige >= 70 Then
                    iHighDamage = 8000
                    iLowDamage = 300
                ElseIf iPrestige >= 55 Then
                    iHighDamage = 650
                    iLowDamage = 250
                ElseIf iPrestige >= 35 Then
                    iHighDamage = 500
                    iLowDamage = 175
                ElseIf iPrestige >= 20 Then
                    iHighDamage = 400
                    iLowDamage = 100
                Else
                    iHighDamage = 250
                    iLowDamage = -1000
                End If
                ' Same day-based widening as in ScoutPlayers; any day past 47 gets the +100/-250
                ' step.
                If League.GameDate >= 36 Then
                    If League.GameDate = 36 Then
                        iHighDamage = iHighDamage + 25
                        iLowDamage = iLowDamage - 50
                    ElseIf League.GameDate = 40 Then
                        iHighDamage = iHighDamage + 50
                        iLowDamage = iLowDamage - 100
                    ElseIf League.GameDate = 43 Then
                        iHighDamage = iHighDamage + 50
                        iLowDamage = iLowDamage - 150
                    ElseIf League.GameDate = 47 Then
                        iHighDamage = iHighDamage + 100
                        iLowDamage = iLowDamage - 200
                    Else
                        iHighDamage = iHighDamage + 100
                        iLowDamage = iLowDamage - 250
                    End If
                End If
                'let's see if we have enough players not to worry - try getting everyone in their primary then spread over the rest
                For Y = 1 To TeamList.Item(iSaveTeam(X)).NumPlayers
                    ' Position counts start from the current roster; each offer made below adds
                    ' one, so the position cap also covers new commitments.
                    Z(PlayerList.Item(TeamList.Item(iSaveTeam(X)).GetCurrentPlayers(Y)).Position) = Z(PlayerList.Item(TeamList.Item(iSaveTeam(X)).GetCurrentPlayers(Y)).Position) + 1
                Next Y
                If TeamList.Item(iSaveTeam(X)).ScholarshipsAvail > 0 Then
                    ' The For limit is read once, so decreasing ScholarshipsAvail inside the loop
                    ' does not shorten it; the loop runs once for each scholarship available at
                    ' the start.
                    For Y = 1 To TeamList.Item(iSaveTeam(X)).ScholarshipsAvail
                        iSearchPlayer = 0
                        iSearchTransfer = 0
                        iScoreWinner = -1000
                        ' Offers continue only while the current roster plus offers so far stays
                        ' at or below 15 and fewer than 3 are counted. Example: 13 players and 4
                        ' scholarships means Y = 1 and 2 can offer; Y = 3 gives 16 and is skipped.
                        If TeamList.Item(iSaveTeam(X)).NumPlayers + Y <= 15 And iInjured < 3 Then
                            For C = 1 To TransferList.Count
                                bNoInjured = True
                                With PlayerList.Item(TransferList.Item(C).PlayerID)
                                    ' Position cap: a player is skipped if the team already has
                                    ' more than 3 at his position, or more than 4 from day 47.
                                    If (League.GameDate < 47 And Z(.Position) > 3) Or (League.GameDate >= 47 And Z(.Position) > 4) Then
                                        bNoInjured = False
                                    End If
                                    ' CreditsPot must lie within iLowDamage to iHighDamage, both
                                    ' ends included.
                                    If .CreditsPot > iHighDamage Or .CreditsPot < iLowDamage Then
                                        bNoInjured = False
                                    End If
                                    ' A team never makes a second offer to the same player.
                                    If TransferList.Item(C).GetScholarshipOffer(iSaveTeam(X)) = True Then
                                        bNoInjured = False
                                    End If
                                    ' A GPA below 1.5 rules a player out only for teams whose
                                    ' Academics is above 3.
                                    If .GPA < 1.5 And TeamList.Item(iSaveTeam(X)).Academics > 3 Then
                                        bNoInjured = False
                                    End If
                                    ' A team whose prestige plus a tenth of it is below the best
                                    ' offer already made drops out, unless it is the player's top
                                    ' choice. Example: a sum of 50 gives 50 + 5 = 55; after a team
                                    ' with 60 has offered, 55 < 60, so the weaker team skips the
                                    ' player. Teams run in descending order, so the blocking offer
                                    ' comes from an earlier team.
                                    If iPrestige + Int(iPrestige / 10) < iBestOffer(C) Then
                                        If TransferList.Item(C).GetTopTen(1) <> iSaveTeam(X) Then
                                            bNoInjured = False
                                        End If
                                    End If
                                    If bNoInjured = True Then
                                        ' Random part: before day 40, players with CreditsPot
                                        ' under 500 draw 1-50 and the rest 50-100; from day 40 the
                                        ' ranges are 1-20 and 1-60, so later sessions give chance
                                        ' less weight.
                                        If League.GameDate < 40 Then
                                            If .CreditsPot < 500 Then
                                                iRandomValue = RandomRange(1, 50)
                                            Else
                                                iRandomValue = RandomRange(50, 100)
                                            End If
                                        Else
                                            If .CreditsPot < 500 Then
                                                iRandomValue = RandomRange(1, 20)
                                            Else
                                                iRandomValue = RandomRange(1, 60)
                                            End If
                                        End If
                                        iScoreValue = 0
                                        ' Top-ten bonus: rank A adds Int(random × 3 × (11 - A) /
                                        ' 100); on day 29, ranks 1-3 use 10 instead of 3. Example:
                                        ' random 40 at rank 1 gives Int(40 × 3 × 10 / 100) = 12,
                                        ' or 40 on day 29. iScoreValue is overwritten, so only the
                                        ' last matching rank counts.
                                        For A = 1 To 10
                                            If League.GameDate = 29 And A <= 3 Then
                                                If TransferList.Item(C).GetTopTen(A) = iSaveTeam(X) Then iScoreValue = Int(iRandomValue * 10 * ((11 - A) / 100))
                                            Else
                                                If TransferList.Item(C).GetTopTen(A) = iSaveTeam(X) Then iScoreValue = Int(iRandomValue * 3 * ((11 - A) / 100))
                                            End If
                                        Next A
                                        ' The highest CreditsPot + random + bonus wins, and a
                                        ' strict > keeps the first transfer on a tie. iScoreWinner
                                        ' starts at -1000, so totals at or below -1000 never win.
                                        If .CreditsPot + iRandomValue + iScoreValue > iScoreWinner Then
                                            iScoreWinner = .CreditsPot + iRandomValue + iScoreValue
                                            iSearchPlayer = TransferList.Item(C).PlayerID
                                            iSearchTransfer = C
                                        End If
                                    End If
                                End With
                            Next C
                            ' When no transfer qualified, the scholarship stays unspent and
                            ' nothing is recorded.
                            If iSearchPlayer > 0 Then
                                TeamList.Item(iSaveTeam(X)).ScholarshipsAvail = TeamList.Item(iSaveTeam(X)).ScholarshipsAvail - 1
                                Z(PlayerList.Item(iSearchPlayer).Position) = Z(PlayerList.Item(iSearchPlayer).Position) + 1
                                ' The offer is stored under the team's TeamID, while the check
                                ' above reads it with the TeamList index iSaveTeam(X); both
                                ' lookups rely on TeamID equalling the list position.
                                TransferList.Item(iSearchTransfer).SetScholarshipOffer(True, TeamList.Item(iSaveTeam(X)).TeamID)
                                ' Without the transfer portal each offer counts toward the same
                                ' limit of 3 as the counted players, so a team makes at most 3
                                ' minus that count offers per session. With the portal only roster
                                ' space and scholarships limit offers.
                                If League.UseTransferPortal = False Then
                                    iInjured = iInjured + 1
                                End If
                                ' Raises the best-offer prestige for this transfer, which the
                                ' check above uses to hold weaker teams off for the rest of this
                                ' call.
                                If iPrestige > iBestOffer(iSearchTransfer) Then
                                    iBestOffer(iSearchTransfer) = iPrestige
                                End If
                            End If
                        End If
                    Next Y 'filling spots
                End If 'cpu teams that need scholies
            End If 'for cpu teams
        Next X 'team list
    End Sub
    ''' <summary>
    ''' Turns scouting contacts into points, resolves this session's offers into signings, and
    ''' prepares TransferList for the next session. On days 22 and 26 a transfer signs with the
    ''' highest of his top three teams that has offered and has room. On later days the offering
    ''' team with the most points wins, subject to prestige gates. Signed entries are deleted, each
    ''' remaining entry's top ten is rebuilt from points, and every team's roster setup is re-run
    ''' with contact slots cleared.
    ''' </summary>
    Private Sub TransferDecisions()
        Dim rl As New CRosterSetup
        Dim X, Y, A, B, C, Z, BB, iBestPoints As Integer
        Dim bFound As Boolean
        ' Scratch lists kept in descending order by insertion; they are reused for the sixth-best
        ' credits search and for the top-ten rebuild.
        Dim iTopValue(10), iTopID(10) As Integer
        Dim params As New List(Of insertParameterSQLite)
        Dim sSQL, sBody As String
        ' Here iSaveTeam holds each team's sixth-highest player Credits, and iSort counts per team
        ' the players with 300 or more credits signed during this call.
        Dim iSaveTeam(363) As Integer
        Dim iSort(363) As Integer
        ' bData(1..3) records whether the player's first, second and third ranked teams are able
        ' to sign him now.
        Dim bData(3) As Boolean
        Dim bKeep As Boolean

        For X = 1 To TeamList.Count
            iSort(X) = 0
        Next X
        For X = 1 To TeamList.Count 'find out which teams offered most - most players in top 10 are a factor of how many players it had
            C = TeamList.Item(X).CurrentPrestige + TeamList.Item(X).HistoricalPrestige
            ' Only slots 21-30 earn points, because slots 1-20 were cleared in ScoutPlayers. Slots
            ' 21-25 add RandomRange(2, Int(0.1 × prestige) + 2..3), slots 26-28 RandomRange(3,
            ' Int(0.15 × prestige) + 3..4), and slots 29-30 RandomRange(5, Int(0.25 × prestige) +
            ' 5..8).
            For Y = 21 To 30
                If TeamList.Item(X).GetTransferContact(Y) > 0 Then
                    If Y <= 25 Then
                        Z = 2
                        A = Int(C * 0.1) + RandomRange(2, 3)
                    ElseIf Y <= 28 Then
                        Z = 3
                        A = Int(C * 0.15) + RandomRange(3, 4)
                    Else
                        Z = 5
                        A = Int(C * 0.25) + RandomRange(5, 8)
                    End If
                    ' Human-owned teams on difficulty 2 or 3 get lower bounds. Example: prestige
                    ' 60 in slot 29 with a draw of 6 gives A = 15 + 6 = 21; difficulty 3 makes Z =
                    ' 3 and A = Int(21 × 0.55) = 11, so the points come from RandomRange(3, 11).
                    If TeamList.Item(X).HumanOwned = True Then
                        If League.RecruitingDifficulty > 1 Then
                            If League.RecruitingDifficulty = 2 Then
                                Z = Z - 1
                                A = Int(A * 0.75)
                            ElseIf League.RecruitingDifficulty = 3 Then
                                Z = Z - 2
                                A = Int(A * 0.55)
                            End If
                        End If
                    End If
                    ' Points add up across sessions, stored on the transfer entry under the
                    ' TeamList index X.
                    B = TransferList.Item(TeamList.Item(X).GetTransferContact(Y)).GetPointsSpent(X) + RandomRange(Z, A)
                    TransferList.Item(TeamList.Item(X).GetTransferContact(Y)).SetPointsSpent(B, X)
                End If
            Next Y
        Next X
        sTransferLine = "" 'let's make our transfer line
        For X = 1 To TransferList.Count
            ' Days 22 and 26 resolve by ranking: the first three top-ten teams are checked in
            ' order and points are not compared.
            If League.GameDate = 22 Or League.GameDate = 26 Then 'we are doing offers and acceptance level stuff here
                ' A ranked team is usable only if its top-ten value is non-zero, it has made an
                ' offer, and it has fewer than 15 players.
                If TransferList.Item(X).GetTopTen(1) > 0 Then
                    If TransferList.Item(X).GetScholarshipOffer(TransferList.Item(X).GetTopTen(1)) = True And TeamList.Item(TransferList.Item(X).GetTopTen(1)).NumPlayers < 15 Then
                        bData(1) = True
                    Else
                        bData(1) = False
                    End If
                Else
                    bData(1) = False
                End If
                If TransferList.Item(X).GetTopTen(2) > 0 Then
                    If TransferList.Item(X).GetScholarshipOffer(TransferList.Item(X).GetTopTen(2)) = True And TeamList.Item(TransferList.Item(X).GetTopTen(2)).NumPlayers < 15 Then
                        bData(2) = True
                    Else
                        bData(2) = False
                    End If
                Else
                    bData(2) = False
                End If
                If TransferList.Item(X).GetTopTen(3) > 0 Then
                    If TransferList.Item(X).GetScholarshipOffer(TransferList.Item(X).GetTopTen(3)) = True And TeamList.Item(TransferList.Item(X).GetTopTen(3)).NumPlayers < 15 Then
                        bData(3) = True
                    Else
                        bData(3) = False
                    End If
                Else
                    bData(3) = False
                End If
                ' For players with at least 250 credits, a team that already signed a player with
                ' 300 or more credits in this call is passed over. Example: after a team lands a
                ' 320-credit transfer, a 260-credit player who ranks it first moves to his second
                ' choice.
                If PlayerList.Item(TransferList.Item(X).PlayerID).Credits >= 250 Then
                    If iSort(TransferList.Item(X).GetTopTen(1)) > 0 Then
                        bData(1) = False
                    End If
                    If iSort(TransferList.Item(X).GetTopTen(2)) > 0 Then
                        bData(2) = False
                    End If
                    If iSort(TransferList.Item(X).GetTopTen(3)) > 0 Then
                        bData(3) = False
                    End If
                End If
                ' The highest usable rank wins, and only one of the three branches signs the
                ' player.
                If bData(1) = True Then
                    A = TransferList.Item(X).GetTopTen(1)
                    If PlayerList.Item(TransferList.Item(X).PlayerID).Credits >= 300 Then
                        ' Counted toward the 250-credit check for entries handled later in this
                        ' loop.
                        iSort(A) = iSort(A) + 1
                    End If
                    'Player joins team - update his team info uisng the rosters thing in playerlist
                    'Stop all scholarship offers for this player and make scholarships available if team has none avail.
                    PlayerList.Item(TransferList.Item(X).PlayerID).TeamID = A
                    PlayerList.Item(TransferList.Item(X).PlayerID).Scholarship = True
                    TeamList.Item(A).NumPlayers = TeamList.Item(A).NumPlayers + 1
                    ' Every roster slot that reads 0 within the first NumPlayers positions
                    ' receives the player's ID.
                    For Y = 1 To TeamList.Item(A).NumPlayers
                        If TeamList.Item(A).GetCurrentPlayers(Y) = 0 Then
                            TeamList.Item(A).SetCurrentPlayers(TransferList.Item(X).PlayerID, Y)
                        End If
                    Next Y
                    params = New List(Of insertParameterSQLite)
                    ' The Transactions row records UniquePID, name, day, season and a readable
                    ' text, with TeamID 0, in the shared game database.
                    params.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(TransferList.Item(X).PlayerID).UniquePID})
                    params.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(TransferList.Item(X).PlayerID).GetFirstName & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetLastName})
                    params.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                    params.Add(New insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                    params.Add(New insertParameterSQLite With {.name = "@Transaction", .value = "Transferred to " & TeamList.Item(A).GetSchoolName & " on " & ConvertDate(League.GameDate)})
                    params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
                    sSQL = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                    g_gameDB.preparedInsert(sSQL, params, Nothing)
                    ' All other teams' offers are withdrawn, and a scholarship is returned only
                    ' when that team's NoScholYearsLeft is 0 or less. The signing team's own offer
                    ' flag is skipped.
                    For Y = 1 To TeamList.Count
                        If TeamList.Item(Y).TeamID <> A And TransferList.Item(X).GetScholarshipOffer(Y) = True Then
                            TransferList.Item(X).SetScholarshipOffer(False, Y)
                            If TeamList.Item(Y).NoScholYearsLeft <= 0 Then
                                TeamList.Item(Y).ScholarshipsAvail = TeamList.Item(Y).ScholarshipsAvail + 1
                            End If
                        End If
                    Next Y
                    ' Adds one player link with position, name, new school and the school in
                    ' TransferFrom.
                    sTransferLine = sTransferLine & "<a playerID=" & PlayerList.Item(TransferList.Item(X).PlayerID).PlayerID & " class='player-link'>" & ConvertPosition(PlayerList.Item(TransferList.Item(X).PlayerID).Position) & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetFirstName & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetLastName & "</a>" & " (" & TeamList.Item(A).GetSchoolName & " from " & TeamList.Item(TransferList.Item(X).TransferFrom).GetSchoolName & ")" & "<br>"
                    ' Only the team's first coach is emailed, and only when that coach is human;
                    ' the email goes to that coach's own database.
                    If CoachList.Item(TeamList.Item(A).GetCoachID(1)).IsHuman = True Then
                        sBody = "Coach - good news for you. " & PlayerList.Item(TransferList.Item(X).PlayerID).GetFirstName & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetLastName & " has accepted our scholarship and will be transferring to our school." & "<br><br><br>" & "Athletic Director" & "<br>" & TeamList.Item(A).GetSchoolName
                        params = New List(Of insertParameterSQLite)
                        params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                        params.Add(New insertParameterSQLite With {.name = "@Subject", .value = PlayerList.Item(TransferList.Item(X).PlayerID).GetFirstName & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetLastName})
                        params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                        params.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                        params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(A).GetCoachID(1)).CoachID})
                        params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(A).GetCoachID(1)).TeamID})
                        params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfers"})
                        sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        g_ownerDB.Item(CoachList.Item(TeamList.Item(A).GetCoachID(1)).CoachID).preparedInsert(sSQL, params, Nothing)
                        If CoachList.Item(TeamList.Item(A).GetCoachID(1)).CoachID = League.CoachLoaded Then
                            PlayNonLoopSound("app\sound\email.wav")
                        End If
                    End If
                    ' A PlayerID of 0 marks the entry for the deletion pass further down.
                    TransferList.Item(X).PlayerID = 0
                ElseIf bData(2) = True Then
                    ' Second choice; same signing steps as for the first choice, including the
                    ' 300-credit count and the withdrawal of other offers.
                    A = TransferList.Item(X).GetTopTen(2)
                    If PlayerList.Item(TransferList.Item(X).PlayerID).Credits >= 300 Then
                        iSort(A) = iSort(A) + 1
                    End If
                    PlayerList.Item(TransferList.Item(X).PlayerID).TeamID = A
                    PlayerList.Item(TransferList.Item(X).PlayerID).Scholarship = True
                    TeamList.Item(A).NumPlayers = TeamList.Item(A).NumPlayers + 1
                    For Y = 1 To TeamList.Item(A).NumPlayers
                        If TeamList.Item(A).GetCurrentPlayers(Y) = 0 Then
                            TeamList.Item(A).SetCurrentPlayers(TransferList.Item(X).PlayerID, Y)
                        End If
                    Next Y
                    params = New List(Of insertParameterSQLite)
                    params.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(TransferList.Item(X).PlayerID).UniquePID})
                    params.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(TransferList.Item(X).PlayerID).GetFirstName & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetLastName})
                    params.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                    params.Add(New insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                    params.Add(New insertParameterSQLite With {.name = "@Transaction", .value = "Transferred to " & TeamList.Item(A).GetSchoolName & " on " & ConvertDate(League.GameDate)})
                    params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
                    sSQL = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                    g_gameDB.preparedInsert(sSQL, params, Nothing)
                    For Y = 1 To TeamList.Count
                        If TeamList.Item(Y).TeamID <> A And TransferList.Item(X).GetScholarshipOffer(Y) = True Then
                            TransferList.Item(X).SetScholarshipOffer(False, Y)
                            If TeamList.Item(Y).NoScholYearsLeft <= 0 Then
                                TeamList.Item(Y).ScholarshipsAvail = TeamList.Item(Y).ScholarshipsAvail + 1
                            End If
                        End If
                    Next Y
                    sTransferLine = sTransferLine & "<a playerID=" & PlayerList.Item(TransferList.Item(X).PlayerID).PlayerID & " class='player-link'>" & ConvertPosition(PlayerList.Item(TransferList.Item(X).PlayerID).Position) & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetFirstName & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetLastName & "</a>" & " (" & TeamList.Item(A).GetSchoolName & " from " & TeamList.Item(TransferList.Item(X).TransferFrom).GetSchoolName & ")" & "<br>"
                    If CoachList.Item(TeamList.Item(A).GetCoachID(1)).IsHuman = True Then
                        sBody = "Coach - good news for you. " & PlayerList.Item(TransferList.Item(X).PlayerID).GetFirstName & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetLastName & " has accepted our scholarship and will be transferring to our school." & "<br><br><br>" & "Athletic Director" & "<br>" & TeamList.Item(A).GetSchoolName
                        params = New List(Of insertParameterSQLite)
                        params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                        params.Add(New insertParameterSQLite With {.name = "@Subject", .value = PlayerList.Item(TransferList.Item(X).PlayerID).GetFirstName & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetLastName})
                        params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                        params.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                        params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(A).GetCoachID(1)).CoachID})
                        params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(A).GetCoachID(1)).TeamID})
                        params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfers"})
                        sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        g_ownerDB.Item(CoachList.Item(TeamList.Item(A).GetCoachID(1)).CoachID).preparedInsert(sSQL, params, Nothing)
                        If CoachList.Item(TeamList.Item(A).GetCoachID(1)).CoachID = League.CoachLoaded Then
                            PlayNonLoopSound("app\sound\email.wav")
                        End If
                    End If
                    TransferList.Item(X).PlayerID = 0
                ElseIf bData(3) = True Then
                    ' Third choice; same signing steps as for the first choice.
                    A = TransferList.Item(X).GetTopTen(3)
                    If PlayerList.Item(TransferList.Item(X).PlayerID).Credits >= 300 Then
                        iSort(A) = iSort(A) + 1
                    End If
                    PlayerList.Item(TransferList.Item(X).PlayerID).TeamID = A
                    PlayerList.Item(TransferList.Item(X).PlayerID).Scholarship = True
                    TeamList.Item(A).NumPlayers = TeamList.Item(A).NumPlayers + 1
                    For Y = 1 To TeamList.Item(A).NumPlayers
                        If TeamList.Item(A).GetCurrentPlayers(Y) = 0 Then
                            TeamList.Item(A).SetCurrentPlayers(TransferList.Item(X).PlayerID, Y)
                        End If
                    Next Y
                    params = New List(Of insertParameterSQLite)
                    params.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(TransferList.Item(X).PlayerID).UniquePID})
                    params.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(TransferList.Item(X).PlayerID).GetFirstName & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetLastName})
                    params.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                    params.Add(New insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                    params.Add(New insertParameterSQLite With {.name = "@Transaction", .value = "Transferred to " & TeamList.Item(A).GetSchoolName & " on " & ConvertDate(League.GameDate)})
                    params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
                    sSQL = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                    g_gameDB.preparedInsert(sSQL, params, Nothing)
                    For Y = 1 To TeamList.Count
                        If TeamList.Item(Y).TeamID <> A And TransferList.Item(X).GetScholarshipOffer(Y) = True Then
                            TransferList.Item(X).SetScholarshipOffer(False, Y)
                            If TeamList.Item(Y).NoScholYearsLeft <= 0 Then
                                TeamList.Item(Y).ScholarshipsAvail = TeamList.Item(Y).ScholarshipsAvail + 1
                            End If
                        End If
                    Next Y
                    sTransferLine = sTransferLine & "<a playerID=" & PlayerList.Item(TransferList.Item(X).PlayerID).PlayerID & " class='player-link'>" & ConvertPosition(PlayerList.Item(TransferList.Item(X).PlayerID).Position) & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetFirstName & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetLastName & "</a>" & " (" & TeamList.Item(A).GetSchoolName & " from " & TeamList.Item(TransferList.Item(X).TransferFrom).GetSchoolName & ")" & "<br>"
                    If CoachList.Item(TeamList.Item(A).GetCoachID(1)).IsHuman = True Then
                        sBody = "Coach - good news for you. " & PlayerList.Item(TransferList.Item(X).PlayerID).GetFirstName & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetLastName & " has accepted our scholarship and will be transferring to our school." & "<br><br><br>" & "Athletic Director" & "<br>" & TeamList.Item(A).GetSchoolName
                        params = New List(Of insertParameterSQLite)
                        params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                        params.Add(New insertParameterSQLite With {.name = "@Subject", .value = PlayerList.Item(TransferList.Item(X).PlayerID).GetFirstName & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetLastName})
                        params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                        params.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                        params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(A).GetCoachID(1)).CoachID})
                        params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(A).GetCoachID(1)).TeamID})
                        params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfers"})
                        sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        g_ownerDB.Item(CoachList.Item(TeamList.Item(A).GetCoachID(1)).CoachID).preparedInsert(sSQL, params, Nothing)
                        If CoachList.Item(TeamList.Item(A).GetCoachID(1)).CoachID = League.CoachLoaded Then
                            PlayNonLoopSound("app\sound\email.wav")
                        End If
                    End If
                    TransferList.Item(X).PlayerID = 0
                Else 'else have to make the cpu do it if it can - reset the team ID and remove the scholarship also
                    'Player declines all teams
                    For Y = 1 To TeamList.Count
                        ' No ranked team can sign him, so every offer is withdrawn with
                        ' scholarship refunds. Offering teams that are not his former school and
                        ' still have room gain one point, which can lift them when the top ten is
                        ' rebuilt below.
                        If TransferList.Item(X).GetScholarshipOffer(Y) = True And TeamList.Item(Y).TeamID <> TransferList.Item(X).TransferFrom And TeamList.Item(Y).NumPlayers < 15 Then
                            B = TransferList.Item(X).GetPointsSpent(Y) + 1
                            TransferList.Item(X).SetPointsSpent(B, Y)
                            TransferList.Item(X).SetScholarshipOffer(False, Y)
                            If TeamList.Item(Y).NoScholYearsLeft <= 0 Then
                                TeamList.Item(Y).ScholarshipsAvail = TeamList.Item(Y).ScholarshipsAvail + 1
                            End If
                        ElseIf TransferList.Item(X).GetScholarshipOffer(Y) = True Then
                            TransferList.Item(X).SetScholarshipOffer(False, Y)
                            If TeamList.Item(Y).NoScholYearsLeft <= 0 Then
                                TeamList.Item(Y).ScholarshipsAvail = TeamList.Item(Y).ScholarshipsAvail + 1
                            End If
                        End If
                    Next Y
                End If
            Else
                ' From day 29 on, accumulated points decide. C ends up holding the winning TeamID,
                ' or 0 when nobody qualifies.
                C = 0
                iBestPoints = 0
                For Y = 1 To TeamList.Count
                    ' Each qualifying offer adds one point, then the team with the highest total
                    ' is chosen; a strict > gives ties to the lower TeamList index. Every offer is
                    ' cleared whether or not it wins.
                    If TransferList.Item(X).GetScholarshipOffer(Y) = True And TeamList.Item(Y).TeamID <> TransferList.Item(X).TransferFrom And TeamList.Item(Y).NumPlayers < 15 Then
                        B = TransferList.Item(X).GetPointsSpent(Y) + 1
                        TransferList.Item(X).SetPointsSpent(B, Y)
                        If TransferList.Item(X).GetPointsSpent(Y) > iBestPoints Then
                            iBestPoints = TransferList.Item(X).GetPointsSpent(Y)
                            ' C stores the TeamID, which later code uses as a TeamList index.
                            C = TeamList.Item(Y).TeamID
                        End If
                        TransferList.Item(X).SetScholarshipOffer(False, Y)
                        If TeamList.Item(Y).NoScholYearsLeft <= 0 Then
                            TeamList.Item(Y).ScholarshipsAvail = TeamList.Item(Y).ScholarshipsAvail + 1
                        End If
                    ElseIf TransferList.Item(X).GetScholarshipOffer(Y) = True Then
                        TransferList.Item(X).SetScholarshipOffer(False, Y)
                        If TeamList.Item(Y).NoScholYearsLeft <= 0 Then
                            TeamList.Item(Y).ScholarshipsAvail = TeamList.Item(Y).ScholarshipsAvail + 1
                        End If
                    End If
                Next Y
                ' Prestige gates: through day 36 a player with 300 or more credits refuses a
                ' winner whose sum is below 50, and through day 33 a player with 100 to 299
                ' credits refuses a sum below 15. Example: 320 credits on day 33 with a winner at
                ' 45 sets C to 0; the player stays listed and keeps his points. From day 40 no
                ' gate applies.
                If C > 0 And PlayerList.Item(TransferList.Item(X).PlayerID).Credits >= 300 And League.GameDate <= 36 Then
                    If TeamList.Item(C).HistoricalPrestige + TeamList.Item(C).CurrentPrestige < 50 Then
                        C = 0
                    End If
                ElseIf C > 0 And PlayerList.Item(TransferList.Item(X).PlayerID).Credits >= 100 And League.GameDate <= 33 Then
                    If TeamList.Item(C).HistoricalPrestige + TeamList.Item(C).CurrentPrestige < 15 Then
                        C = 0
                    End If
                End If
                If C > 0 Then
                    A = C
                    If PlayerList.Item(TransferList.Item(X).PlayerID).Credits >= 300 Then
                        iSort(A) = iSort(A) + 1
                    End If
                    ' The signing team is charged one scholarship here, after the loop above
                    ' returned scholarships for every offer it cleared.
                    TeamList.Item(A).ScholarshipsAvail = TeamList.Item(A).ScholarshipsAvail - 1
                    PlayerList.Item(TransferList.Item(X).PlayerID).TeamID = A
                    PlayerList.Item(TransferList.Item(X).PlayerID).Scholarship = True
                    TeamList.Item(A).NumPlayers = TeamList.Item(A).NumPlayers + 1
                    For Y = 1 To TeamList.Item(A).NumPlayers
                        If TeamList.Item(A).GetCurrentPlayers(Y) = 0 Then
                            TeamList.Item(A).SetCurrentPlayers(TransferList.Item(X).PlayerID, Y)
                        End If
                    Next Y
                    ' Only this branch gives the player a jersey number, using the new team and
                    ' his position.
                    PlayerList.Item(TransferList.Item(X).PlayerID).JerseyNum = MakeJerseyNumber(A, PlayerList.Item(TransferList.Item(X).PlayerID).Position)

                    params = New List(Of insertParameterSQLite)
                    params.Add(New insertParameterSQLite With {.name = "@PlayerID", .value = PlayerList.Item(TransferList.Item(X).PlayerID).UniquePID})
                    params.Add(New insertParameterSQLite With {.name = "@PlayerName", .value = PlayerList.Item(TransferList.Item(X).PlayerID).GetFirstName & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetLastName})
                    params.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                    params.Add(New insertParameterSQLite With {.name = "@Season", .value = League.SeasonID})
                    params.Add(New insertParameterSQLite With {.name = "@Transaction", .value = "Transferred to " & TeamList.Item(A).GetSchoolName & " on " & ConvertDate(League.GameDate)})
                    params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = 0})
                    sSQL = "INSERT INTO Transactions (PlayerID, PlayerName, Day, Season, [Transaction], TeamID) VALUES (@PlayerID, @PlayerName, @Day, @Season, @Transaction, @TeamID)"
                    g_gameDB.preparedInsert(sSQL, params, Nothing)

                    sTransferLine = sTransferLine & "<a playerID=" & PlayerList.Item(TransferList.Item(X).PlayerID).PlayerID & " class='player-link'>" & ConvertPosition(PlayerList.Item(TransferList.Item(X).PlayerID).Position) & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetFirstName & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetLastName & "</a>" & " (" & TeamList.Item(A).GetSchoolName & " from " & TeamList.Item(TransferList.Item(X).TransferFrom).GetSchoolName & ")" & "<br>"
                    If CoachList.Item(TeamList.Item(A).GetCoachID(1)).IsHuman = True Then
                        sBody = "Coach - good news for you. " & PlayerList.Item(TransferList.Item(X).PlayerID).GetFirstName & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetLastName & " has accepted our scholarship and will be transferring to our school." & "<br><br><br>" & "Athletic Director" & "<br>" & TeamList.Item(A).GetSchoolName
                        params = New List(Of insertParameterSQLite)
                        params.Add(New insertParameterSQLite With {.name = "@From", .value = "Athletic Director"})
                        params.Add(New insertParameterSQLite With {.name = "@Subject", .value = PlayerList.Item(TransferList.Item(X).PlayerID).GetFirstName & " " & PlayerList.Item(TransferList.Item(X).PlayerID).GetLastName})
                        params.Add(New insertParameterSQLite With {.name = "@Message", .value = sBody})
                        params.Add(New insertParameterSQLite With {.name = "@Day", .value = League.GameDate})
                        params.Add(New insertParameterSQLite With {.name = "@CoachID", .value = CoachList.Item(TeamList.Item(A).GetCoachID(1)).CoachID})
                        params.Add(New insertParameterSQLite With {.name = "@ActionNeeded", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@ActionTaken", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Read", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@Player", .value = 0})
                        params.Add(New insertParameterSQLite With {.name = "@TeamID", .value = CoachList.Item(TeamList.Item(A).GetCoachID(1)).TeamID})
                        params.Add(New insertParameterSQLite With {.name = "@Type", .value = "transfers"})
                        sSQL = "INSERT INTO Emails ([From], Subject, Message, Day, CoachID, ActionNeeded, ActionTaken, Read, Player, TeamID, Type) VALUES (@From, @Subject, @Message, @Day, @CoachID, @ActionNeeded, @ActionTaken, @Read, @Player, @TeamID, @Type)"
                        g_ownerDB.Item(CoachList.Item(TeamList.Item(A).GetCoachID(1)).CoachID).preparedInsert(sSQL, params, Nothing)
                        If CoachList.Item(TeamList.Item(A).GetCoachID(1)).CoachID = League.CoachLoaded Then
                            PlayNonLoopSound("app\sound\email.wav")
                        End If
                    End If
                    TransferList.Item(X).PlayerID = 0
                End If
            End If
        Next X
        ' Deletes signed entries. X is decremented so the entry that moves into the freed position
        ' is checked too. The For limit is fixed at the start, so the X <= Count test stops reads
        ' past the shrunken end. Example: entries 2 and 3 both 0; deleting 2 moves X back to 1,
        ' and the next pass deletes the former entry 3 at position 2.
        For X = 1 To TransferList.Count
            If X <= TransferList.Count Then
                If TransferList.Item(X).PlayerID = 0 Then
                    TransferList.Delete(X) 'removes all - helps keep size small and easier to compute
                    X = X - 1
                End If
            End If
        Next X
        ' Finds each team's sixth-highest player Credits, which sets the bar a 300-credit transfer
        ' must reach to keep full points from that team.
        For X = 1 To TeamList.Count
            iSaveTeam(X) = 0
            For Y = 1 To 10
                iTopValue(Y) = 0
            Next Y
            For Y = 1 To TeamList.Item(X).NumPlayers 'find top 5 credit players
                ' Inserts into a descending top six, shifting lower values down, and sets Z to 6
                ' to stop after the insertion. Credits of 0 or less never enter, so a team with
                ' fewer than six positive values gets 0.
                For Z = 1 To 6
                    If PlayerList.Item(TeamList.Item(X).GetCurrentPlayers(Y)).Credits > iTopValue(Z) Then
                        For BB = 6 To Z + 1 Step -1
                            iTopValue(BB) = iTopValue(BB - 1)
                        Next BB
                        iTopValue(Z) = PlayerList.Item(TeamList.Item(X).GetCurrentPlayers(Y)).Credits
                        Z = 6
                    End If
                Next Z
            Next Y
            iSaveTeam(X) = iTopValue(6)
        Next X
        'check those sorted values to see if valid and store
        For X = 1 To TransferList.Count 'sort the top 10 values for each player offer
            For Y = 1 To 10
                iTopValue(Y) = 0
                iTopID(Y) = 0
            Next Y

            ' bFound is True for players with at least 300 credits; only those can have points
            ' halved below.
            If PlayerList.Item(TransferList.Item(X).PlayerID).Credits >= 300 Then
                bFound = True
            Else
                bFound = False
            End If

            For Y = 1 To TeamList.Count 'find the top 10 teams that offered and put them in the order of most to least
                ' A team with no scholarships left loses all its points on this entry, so it drops
                ' out of the top ten.
                If TeamList.Item(Y).ScholarshipsAvail <= 0 Then
                    TransferList.Item(X).SetPointsSpent(0, Y)
                Else
                    If TransferList.Item(X).GetPointsSpent(Y) > 0 Then
                        ' The halved value is written back, so it compounds in every session where
                        ' the condition holds. Example: a 320-credit player, a team whose
                        ' sixth-best is 400, and 21 points give 10.
                        If bFound = True AndAlso PlayerList.Item(TransferList.Item(X).PlayerID).Credits < iSaveTeam(Y) Then
                            TransferList.Item(X).SetPointsSpent(Int(TransferList.Item(X).GetPointsSpent(Y) * 0.5), Y)
                        End If
                        ' Inserts the team into a top ten ordered by points, highest first; on a
                        ' tie the lower team index stays ahead, and teams with zero points are
                        ' left out.
                        For Z = 1 To 10
                            If TransferList.Item(X).GetPointsSpent(Y) > iTopValue(Z) Then
                                For BB = 10 To Z + 1 Step -1
                                    iTopValue(BB) = iTopValue(BB - 1)
                                    iTopID(BB) = iTopID(BB - 1)
                                Next BB
                                iTopValue(Z) = TransferList.Item(X).GetPointsSpent(Y)
                                ' iTopID stores the TeamID, which ScoutPlayers, CPUTransfers and
                                ' the first-sessions branch compare against TeamList positions.
                                iTopID(Z) = TeamList.Item(Y).TeamID
                                Z = 10
                            End If
                        Next Z
                    End If
                End If
            Next Y
            ' Compares each new ID with the ranks already written in this pass; a repeat is stored
            ' as 0. When fewer than ten teams have points, the trailing ranks are 0 as well.
            For Y = 1 To 10
                bKeep = True 'check for cancel out - team in 10 pick it twice due to half points for under 300 creds - if so cancel
                For Z = 1 To Y - 1
                    If TransferList.Item(X).GetTopTen(Z) = iTopID(Y) Then
                        bKeep = False
                    End If
                Next Z
                If bKeep = True Then
                    TransferList.Item(X).SetTopTen(iTopID(Y), Y)
                Else
                    TransferList.Item(X).SetTopTen(0, Y)
                End If
            Next Y
        Next X
        For X = 1 To TeamList.Count
            ' Re-runs the roster setup for every team with False, then clears slots 21-30 so the
            ' next session's ScoutPlayers starts with empty CPU contact slots.
            rl.Initialize(TeamList.Item(X).TeamID, False) 'false for second round file for startup players - reset transfer contacts here
            For Y = 21 To 30
                TeamList.Item(X).SetTransferContact(0, Y)
            Next Y
        Next X
    End Sub
End Class
