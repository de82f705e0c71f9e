Imports LastFmLib.API20
Imports LastFmLib.API20.Types
Imports LastFmLib.API20.Tracks
Imports LastFmLib.API20.Base

Namespace General.LastFmMethods
	''' <summary>
	''' Exposes methods to query/change Last.Fm tracks
	''' </summary>
	Public Class LastFmTrackMethods
		Inherits LastFmMethodsBase

		''' <summary>
		''' Tags a track using a list of user supplied tags.
		''' </summary>
		Public Overloads Function AddTags(ByVal track As Track, ByVal tags As List(Of String)) As Boolean
			' The tag list is forwarded as it is. Nothing here checks for a null or empty list or
			' for duplicate tags.
			Dim request = New TrackAddTags(track, tags)
			SetVariablesForRequest(request)
			request.Start()
			Return request.Result
		End Function

		''' <summary>
		''' Tags a track using a list of user supplied tags.
		''' </summary>
		Public Overloads Function AddTags(ByVal artist As String, ByVal title As String, ByVal tags As List(Of String)) As Boolean
			' The string overloads in this class wrap artist and title in a new Track and
			' delegate. That way each variant shares the request path of its Track overload.
			Return AddTags(New Track(artist, title), tags)
		End Function

		''' <summary>
		''' Ban a track from user radio streams. A banned track will never again be played for the user when listening to this particular radio station.
		''' </summary>
		Public Overloads Function Ban(ByVal track As Track) As Boolean
			Dim request = New TrackBan(track)
			SetVariablesForRequest(request)
			request.Start()
			Return request.Result
		End Function

		''' <summary>
		''' Ban a track from user radio streams. A banned track will never again be played for the user when listening to this particular radio station.
		''' </summary>
		Public Overloads Function Ban(ByVal artist As String, ByVal title As String) As Boolean
			' This delegates through a Track, so the ban follows the same path as the Track
			' overload.
			Return Ban(New Track(artist, title))
		End Function

		''' <summary>
		''' Get the metadata for a track on Last.fm using the artist and track name or a mbid.
		''' </summary>
		''' <param name="artist">The artist name in question</param>
		''' <param name="title">The track name in question</param>
		''' <returns>A new <see cref="TrackInformation"></see> object</returns>
		''' <remarks>If you supply any extra auth data, the result will contain some extra vars</remarks>
		Public Overloads Function GetInfo(ByVal artist As String, ByVal title As String) As TrackInformation
			' This delegates through a Track built from the names. The Guid overload is the path
			' that sends a MusicBrainz id instead.
			Return GetInfo(New Track(artist, title))
		End Function

		''' <summary>
		''' Get the metadata for a track on Last.fm using the artist and track name or a mbid.
		''' </summary>
		''' <param name="mbid">The MusicBrainz id of the track in question</param>
		''' <returns>A new <see cref="TrackInformation"></see> object</returns>
		''' <remarks>If you supply any extra auth data, the result will contain some extra vars</remarks>
		Public Overloads Function GetInfo(ByVal mbid As System.Guid) As TrackInformation
			' The Guid is handed to the request without any check. This overload never builds a
			' Track.
			Dim request = New TrackGetInfo(mbid)
			SetVariablesForRequest(request)
			request.Start()
			Return request.Result
		End Function

		''' <summary>
		''' Get the metadata for a track on Last.fm using the artist and track name or a mbid.
		''' </summary>
		''' <param name="track">The <see cref="Track"></see> object</param>
		''' <returns>A new <see cref="TrackInformation"></see> object</returns>
		''' <remarks>If you supply any extra auth data, the result will contain some extra vars</remarks>
		Public Overloads Function GetInfo(ByVal track As Track) As TrackInformation
			Dim request = New TrackGetInfo(track)
			SetVariablesForRequest(request)
			request.Start()
			Return request.Result
		End Function

		''' <summary>
		''' Get the similar tracks for this track on Last.fm, based on listening data or using the artist and track name or a mbid.
		''' </summary>
		Public Overloads Function GetSimilar(ByVal track As Track) As List(Of Track)
			Dim request = New TrackGetSimilar(track)
			SetVariablesForRequest(request)
			request.Start()
			Return request.Result
		End Function

		''' <summary>
		''' Get the similar tracks for this track on Last.fm, based on listening data or using the artist and track name or a mbid.
		''' </summary>
		Public Overloads Function GetSimilar(ByVal artist As String, ByVal title As String) As List(Of Track)
			Return GetSimilar(New Track(artist, title))
		End Function

        ''' <summary>
        ''' This is the id-based overload. Unlike the string overload, it passes the Guid straight
        ''' to the request and builds no Track.
        ''' </summary>
        Public Overloads Function GetSimilar(ByVal mbid As Guid) As List(Of Track)
            Dim request = New TrackGetSimilar(mbid)
            SetVariablesForRequest(request)
            request.Start()
            Return request.Result
        End Function

		''' <summary>
		''' Get the top fans for this track on Last.fm, based on listening data, or using the artist and track name.
		''' </summary>
		Public Overloads Function GetTopFans(ByVal track As Track) As List(Of TopFan)
			Dim request = New TrackGetTopFans(track)
			SetVariablesForRequest(request)
			request.Start()
			Return request.Result
		End Function

		''' <summary>
		''' Get the top fans for this track on Last.fm, based on listening data, or using the artist and track name.
		''' </summary>
		Public Overloads Function GetTopFans(ByVal artist As String, ByVal title As String) As List(Of TopFan)
			' This delegates through a Track, so it shares the request path of the Track overload.
			Return GetTopFans(New Track(artist, title))
		End Function

		''' <summary>
		''' Get the top fans for this track on Last.fm, based on listening data, or using the artist and track name.
		''' </summary>
		Public Overloads Function GetTopFans(ByVal mbid As System.Guid) As List(Of TopFan)
			' The Guid is forwarded without any check, and no Track is built.
			Dim request = New TrackGetTopFans(mbid)
			SetVariablesForRequest(request)
			request.Start()
			Return request.Result
		End Function

		''' <summary>
		''' Get the top tags for this track on Last.fm, ordered by tag count, from a track object
		''' </summary>
		Public Overloads Function GetTopTags(ByVal track As Track) As RankingList(Of TagInfo)
			Dim request = New TrackGetTopTags(track)
			SetVariablesForRequest(request)
			request.Start()
			Return request.Result
		End Function

		''' <summary>
		''' Get the top tags for this track on Last.fm, ordered by tag count, from a mbid
		''' </summary>
		Public Overloads Function GetTopTags(ByVal mbid As System.Guid) As RankingList(Of TagInfo)
			' The Guid is forwarded without any check, and no Track is built.
			Dim request = New TrackGetTopTags(mbid)
			SetVariablesForRequest(request)
			request.Start()
			Return request.Result
		End Function

		''' <summary>
		''' Get the top tags for this track on Last.fm, ordered by tag count, from an artist string and a title
		''' </summary>
		Public Overloads Function GetTopTags(ByVal artist As String, ByVal title As String) As RankingList(Of TagInfo)
			' This delegates through a Track, so the name-based and Track-based variants send the
			' same request.
			Return GetTopTags(New Track(artist, title))
		End Function

		''' <summary>
		''' Love a track for a user profile.
		''' </summary>
		Public Overloads Function Love(ByVal track As Track) As Boolean
			Dim request = New TrackLove(track)
			SetVariablesForRequest(request)
			request.Start()
			Return request.Result
		End Function

		''' <summary>
		''' Love a track for a user profile.
		''' </summary>
		Public Overloads Function Love(ByVal artist As String, ByVal title As String) As Boolean
			' This delegates through a Track, so it shares the request path of the Track overload.
			Return Love(New Track(artist, title))
		End Function

		''' <summary>
		''' Remove a user's tag from a track.
		''' </summary>
		Public Overloads Function RemoveTag(ByVal track As Track, ByVal tag As String) As Boolean
			' The tag string is forwarded unchanged. Nothing here checks it for null or empty.
			Dim request = New TrackRemoveTag(track, tag)
			SetVariablesForRequest(request)
			request.Start()
			Return request.Result
		End Function

		''' <summary>
		''' Remove a user's tag from a track.
		''' </summary>
		Public Overloads Function RemoveTag(ByVal artist As String, ByVal title As String, ByVal tag As String) As Boolean
			' This delegates through a Track, so it shares the request path of the Track overload.
			Return RemoveTag(New Track(artist, title), tag)
		End Function

		''' <summary>
		''' Search for a track by track name. Returns track matches sorted by relevance.
		''' </summary>
		''' <param name="track">The <see cref="Track"></see> object to search for</param>
		''' <param name="page">(Optional) The page number to fetch. Defaults to 1.</param>
		''' <param name="limit">(Optional) The number of results to fetch per page. Defaults to 30.</param>
        Public Overloads Function Search(ByVal track As Track, Optional ByVal page As Integer = 0, Optional ByVal limit As Integer = 0) As TrackSearchResult
            ' The page and limit are forwarded unchanged. A value of 0 is not turned into page 1
            ' or 30 results in this method.
            Dim request = New TrackSearch(track, page, limit)
            SetVariablesForRequest(request)
            request.Start()
            Return request.Result
		End Function

		''' <summary>
		''' Search for a track by track name. Returns track matches sorted by relevance.
		''' </summary>
		''' <param name="title">The track title to search for</param>
		''' <param name="page">(Optional) The page number to fetch. Defaults to 1.</param>
		''' <param name="limit">(Optional) The number of results to fetch per page. Defaults to 30.</param>
        Public Overloads Function Search(ByVal title As String, Optional ByVal page As Integer = 0, Optional ByVal limit As Integer = 0) As TrackSearchResult
            ' This builds the search from the title alone with a different request constructor. No
            ' Track object is created.
            Dim request = New TrackSearch(title, CStr(page), limit, 0)
            SetVariablesForRequest(request)
            request.Start()
            Return request.Result
		End Function

		''' <summary>
		''' Share a track with one or more Last.fm users or other friends. (Last.Fm v2.0)
		''' </summary>
		''' <param name="track">The track in question</param>
		''' <param name="recipients">The Last.Fm users or other friends to share this track with</param>
		''' <param name="msg">The optional message to be sent to the recipient(s).</param>
		Public Overloads Function Share(ByVal track As Track, ByVal recipients As List(Of String), Optional ByVal msg As String = "") As Boolean
			' The recipients list and msg are forwarded without any check for null, empty or
			' duplicate entries.
			Dim request = New TrackShare(track, recipients, msg)
			SetVariablesForRequest(request)
			request.Start()
			Return request.Result
		End Function

		''' <summary>
		''' Share a track with one or more Last.fm users or other friends. (Last.Fm v2.0)
		''' </summary>
		''' <param name="artist">The artist name</param>
		''' <param name="title">The track name</param>
		''' <param name="recipients">The Last.Fm users or other friends to share this track with</param>
		''' <param name="msg">The optional message to be sent to the recipient(s).</param>
		Public Overloads Function Share(ByVal artist As String, ByVal title As String, ByVal recipients As List(Of String), ByVal msg As String) As Boolean
			' Unlike the Track overload, msg is required here. Pass an empty string to send no
			' message.
			Return Share(New Track(artist, title), recipients, msg)
		End Function
	End Class
End Namespace
