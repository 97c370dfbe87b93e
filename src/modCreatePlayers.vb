' Declares private module-level state, a clsPlayer instance and a type string, plus AI credit,
' point and percentage counters that the module's code shares.
Option Strict Off
Option Explicit On

Partial Module modCreatePlayers
	Private oPlayer As clsPlayer
	Private sType As String

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'AI Player variables:
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private lCreditsAvail As Integer
	Private dPointsAvail As Double
	Private iPctUsed As Integer
End Module
