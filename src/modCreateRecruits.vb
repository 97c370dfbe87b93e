' Declares module-private fields and one shared Random instance for this partial module.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module modCreateRecruits
	
	
	Dim sPlayer As String
	Dim lCreditsAvail As Integer
	Dim iPctUsed As Integer
	Private RandomClass As New Random
	
End Module
