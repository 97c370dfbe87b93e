' Stand-in for MiscUtils (RandomGen): random integers, both bounds inclusive.
Namespace MiscUtils
    Public Class RandomGen
        ' One generator for all instances, seeded from the clock once; locked because the game also
        ' calls it from timer threads.
        Private Shared ReadOnly _rnd As New Random()

        ''' <summary>A random Integer in [low, high], both inclusive. high &lt; low gives low.</summary>
        Public Function randomRange(low As Integer, high As Integer) As Integer
            If high <= low Then Return low
            SyncLock _rnd
                Return CInt(low + CLng(Math.Floor(_rnd.NextDouble() * (CLng(high) - low + 1))))
            End SyncLock
        End Function
    End Class
End Namespace
