' Declares three private structures nested in the partial gamescreen class, holding coach
' settings, the state of one possession, and referee tendencies; being value types, a copy
' assigned to another variable does not share later changes.
Imports System.Data.SQLite
Imports ElectricUI

Partial Public Class gamescreen
    Inherits BasePageHandler
    Implements ICustomPageBackground

    ''' <summary>
    ''' No ranges are enforced here, so a default instance has every Integer at zero and both
    ''' strings Nothing.
    ''' </summary>
    Private Structure typCoach
        Dim TeamID As Integer
        Dim CoachName As String
        Dim OffSkill As Integer
        Dim DefSkill As Integer
        Dim Temper As Integer
        Dim CoachPhoto As String
        Dim DefIntensity As Integer
        Dim CrashDefReb As Integer
        Dim CrashOffReb As Integer
    End Structure

    ''' <summary>
    ''' Mixes numeric settings, string tags and Boolean flags; each field starts at zero, False or
    ''' Nothing until assigned.
    ''' </summary>
    Private Structure typPossession
        Dim DefenseSet As Integer
        Dim DefensePressure As Integer
        Dim OffensePace As Integer
        Dim OffenseSet As Integer
        Dim SpecificPlay As Boolean
        Dim MatchedPlay As Boolean
        Dim PlayStage As Integer
        Dim PlayVersion As Integer
        Dim PlayerDecision As String
        Dim DesiredLocation As String
        Dim PlayResult As String
        Dim PassTarget As Integer
        Dim IsShootingFoul As Boolean
        Dim FoulShotsLeft As Integer
        Dim PassesNeeded As Integer
        Dim PressStage As Integer
        Dim PlayFlag As String
        Dim NewPlayStarted As Boolean
        Dim PassedOffDrive As Boolean
        Dim PassedOffDouble As Boolean
        Dim SecondChance As Boolean
        Dim MadeRightPass As Boolean
    End Structure

    ''' <summary>
    ''' Home and visitor figures are kept as separate paired fields rather than indexed by side.
    ''' </summary>
    Private Structure typRef
        Dim RefID As Integer
        Dim RefName As String
        Dim HomeFavor As Integer
        Dim VisitorFavor As Integer
        Dim Tolerance As Integer
        Dim FoulRate As Integer
        Dim HomeTimesWorked As Integer
        Dim VisitorTimesWorked As Integer
        Dim HomeTechs As Integer
        Dim VisitorTechs As Integer
    End Structure

End Class
