' Compares two TasteOMeterData values by building a compare request, giving it the inherited auth
' data and session, starting it and returning its result.
Imports LastFmLib.API20
Imports LastFmLib.API20.TasteOMeter

Namespace General.LastFmMethods
	''' <summary>
	''' Compares the given users
	''' </summary>
	Public Class LastFmTasteOMeterMethods
		Inherits LastFmMethodsBase

		''' <summary>
		''' No return type is declared, so callers get the result typed as Object.
		''' </summary>
		Public Function Compare(ByVal token1 As Types.TasteOMeterData, ByVal token2 As Types.TasteOMeterData)
			Dim request = New TasteOMeterCompare(token1, token2)
			SetVariablesForRequest(request)
			request.Start()
			Return request.Result
		End Function
	End Class
End Namespace
