''' <summary>
''' Plain record of one suggestion's IDs, length, expiry time and two earlier ratings, with no
''' behaviour.
''' </summary>
Public Class clsSuggestion
    Public SuggestionID As Integer
    Public TeamID As Integer
    Public SuggestedBy As Integer
    Public SuggestedTo As Integer
    Public Player As Integer
    Public Length As Integer
    Public TimeExpired As Integer
    Public OldRating As Integer
    Public OldRating2 As Integer
End Class
