''' <summary>
''' Holds thirteen public integer fields and no behaviour; nothing in this class sets or checks
''' them.
''' </summary>
Public Class clsConfig
    Public iAwards As Integer
    Public iPlayers As Integer
    Public iCoaches As Integer
    Public iTeams As Integer
    Public iConferences As Integer
    Public iCurrentStats As Integer
    Public iTourneyStats As Integer
    Public iInjuries As Integer
    Public iRecruitPool As Integer
    Public iRecruitReports As Integer
    Public iTransfers As Integer
    Public iSuggestions As Integer
    Public iPlays As Integer
End Class
