Option Explicit On


''' <summary>
''' Module members are shared: one strengths and weaknesses pair per program.
''' </summary>
Module modRatePlayers
#Region "Public Variables"
	'These will be populated with strings that indicate Strengths and Weaknesses of team members.
	Private sStrengths As String
	''' <summary>
	''' Both stay Nothing until assigned, so readers must handle Nothing.
	''' </summary>
	Private sWeaknesses As String

#End Region

End Module
