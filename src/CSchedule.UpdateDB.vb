' Records a tournament result as one Champions row, taking the season from League and the team
' names from TeamList, then passing a parameterized INSERT to g_gameDB.preparedInsert.
Option Strict Off
Imports ElectricUI.Au.DataAccess
Partial Class CSchedule
	''' <summary>
	''' intWinner and intLoser index TeamList directly, so each must be a valid position there; the
	''' winner's index is also stored as ChampID, and intType is stored as TournID.
	''' </summary>
	Private Sub UpdateDB(ByVal intWinner As Integer, ByVal intLoser As Integer, ByVal intType As Integer, ByVal intWinScore As Integer, ByVal intLoseScore As Integer)
		Dim theCmd As String
		Dim params As List(Of insertParameterSQLite)
		params = New List(Of insertParameterSQLite)

		params = New List(Of insertParameterSQLite)
		params.Add(New insertParameterSQLite() With {.name = "@SeasonID", .value = League.SeasonID})
		params.Add(New insertParameterSQLite() With {.name = "@ChampID", .value = intWinner})
		params.Add(New insertParameterSQLite() With {.name = "@ChampSchool", .value = TeamList.Item(intWinner).GetSchoolName()})
		params.Add(New insertParameterSQLite() With {.name = "@ChampMascot", .value = TeamList.Item(intWinner).GetMascotName()})
		' Only the loser's school name is kept, with no mascot or team ID.
		params.Add(New insertParameterSQLite() With {.name = "@Loser", .value = TeamList.Item(intLoser).GetSchoolName()})
		params.Add(New insertParameterSQLite() With {.name = "@ChampScore", .value = intWinScore})
		params.Add(New insertParameterSQLite() With {.name = "@LoserScore", .value = intLoseScore})
		params.Add(New insertParameterSQLite() With {.name = "@TournID", .value = intType})

		' Each placeholder matches a parameter name added above, so renaming either side means
		' renaming the other.
		theCmd = "INSERT INTO Champions (SeasonID, ChampID, ChampSchool, ChampMascot, Loser, ChampScore, LoserScore, TournID) VALUES (@SeasonID, @ChampID, @ChampSchool, @ChampMascot, @Loser, @ChampScore, @LoserScore, @TournID)"


		g_gameDB.preparedInsert(theCmd, params, Nothing)
	End Sub
End Class
