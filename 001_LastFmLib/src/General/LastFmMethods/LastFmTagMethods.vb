Imports LastFmLib.API20
Imports LastFmLib.API20.Tag
Imports LastFmLib.API20.Base
Imports LastFmLib.API20.Types

Namespace General.LastFmMethods
	''' <summary>
	''' Exposes methods to query Last.Fm tags
	''' </summary>
	Public Class LastFmTagMethods
		Inherits LastFmMethodsBase

        ''' <summary>
        ''' Searches for tags similar to this one. Returns tags ranked by similaritry to the input tag
        ''' </summary>
        ''' <param name="tag">The input tag name</param>
        ''' <param name="limit">The maximum number of total results to return. Defaults to 50.</param>
        ''' <returns>A <see cref="RankingList(Of TagInfo)"></see> object with type of <see cref="TagInfo"></see></returns>
        Public Function GetSimilar(ByVal tag As String, Optional ByVal limit As Integer = 0) As RankingList(Of TagInfo)
			' A limit of 0, the default, is forwarded unchanged. The documented default of 50
			' results is not applied in this method.
			Dim request = New TagGetSimilar(tag, limit)
			SetVariablesForRequest(request)
			request.Start()
			Return request.Result
		End Function

        ''' <summary>
        ''' Fetches the top albums tagged by this tag
        ''' </summary>
		''' <param name="tag">The name of the tag in question</param>
        Public Function GetTopAlbums(ByVal tag As String) As List(Of API20.Types.AlbumInfo)
            ' Only the tag is given. The request gets no page or limit from here, so callers
            ' cannot page through the results with this method.
            Dim request = New TagGetTopAlbums(tag)
            SetVariablesForRequest(request)
            request.Start()
            Return request.Result
        End Function

		''' <summary>
		''' Search for the top 50 artists in the given tag
		''' </summary>
		''' <param name="tag">The tag name in question.</param>
		Public Function GetTopArtists(ByVal tag As String) As List(Of ArtistInfo)
			Dim request = New TagGetTopArtists(tag)
			SetVariablesForRequest(request)
			request.Start()
			Return request.Result
		End Function

		''' <summary>
		''' Search for the top 50 tags for this tag.
		''' </summary>
		''' <param name="tag">The tag name in question.</param>
        Public Function GetTopTags(ByVal tag As String) As RankingList(Of TagInfo)
			Dim request = New TagGetTopTags()
            SetVariablesForRequest(request)
            request.Start()
            Return request.Result
		End Function

        ''' <summary>
        ''' Search for the top 50 tracks for this tag.
        ''' </summary>
        ''' <param name="tag">The tag name in question.</param>
        Public Function GetTopTracks(ByVal tag As String) As List(Of Track)
            Dim request = New TagGetTopTracks(tag)
            SetVariablesForRequest(request)
            request.Start()
            Return request.Result
        End Function

		''' <summary>
		''' Generates a weekly artist chart for the given tag.
		''' </summary>
		''' <param name="tag">The name of the tag in question</param>
        Public Function GetWeeklyArtistChart(ByVal tag As String) As ChartInfo
            ' Only the tag comes from the caller. The other two request arguments are fixed here
            ' and cannot be changed through this method.
            Dim request = New TagGetWeeklyArtistChart(tag, Nothing, 50)
            SetVariablesForRequest(request)
            request.Start()
            Return request.Result
		End Function

        Public Function Search(ByVal tag As String, Optional ByVal page As Integer = 0, Optional ByVal limit As Integer = 0) As TagSearchResult
			' The tag, page and limit are forwarded unchanged, including the zero defaults.
			Dim request = New TagSearch(tag, page, limit)
			SetVariablesForRequest(request)
			request.Start()
			Return request.Result
		End Function
	End Class
End Namespace
