Imports LastFmLib.API20
Imports LastFmLib.API20.Playlists
Imports LastFmLib.API20.Base
Imports LastFmLib.API20.Types

Namespace General.LastFmMethods
	''' <summary>
	''' Exposes methods to query/change the currently logged in users Last.Fm playlists
	''' </summary>
	Public Class LastFmPlaylistMethods
		Inherits LastFmMethodsBase

        ''' <summary>
        ''' Adds a track to a previously created playlists.
        ''' </summary>
        ''' <param name="playlistId">The playlistId to add the track to</param>
        ''' <param name="track">The track to add</param>
        Public Function AddTrack(ByVal playlistId As Integer, ByVal track As Track) As Boolean
            ' The playlistId is not checked here, so zero or negative ids reach the request
            ' exactly as given.
            Dim request = New PlaylistAddTrack(playlistId, track)
            SetVariablesForRequest(request)
            request.Start()
            Return request.Result
        End Function

        ''' <summary>
        ''' Adds a track to a previously created playlists.
        ''' </summary>
        ''' <param name="playlistId">The playlistId to add the track to</param>
        ''' <param name="artist">The artist name to add</param>
        ''' <param name="title">The track title to add</param>
        Public Function AddTrack(ByVal playlistId As Integer, ByVal artist As String, ByVal title As String) As Boolean
            ' This uses the same request type as the Track overload, built from the artist and
            ' title strings instead of a Track object.
            Dim request = New PlaylistAddTrack(playlistId, artist, title)
            SetVariablesForRequest(request)
            request.Start()
            Return request.Result
        End Function

        ''' <summary>
        ''' Create a new playlist
        ''' </summary>
        ''' <param name="title">The title of the playlist to create</param>
        ''' <param name="description">(Optional) The description of the playlist</param>
        ''' <remarks>the description is not checked by Last.fm and can contain any amount of characters</remarks>
        ''' <returns>The new playlist</returns>
        Public Function Create(Optional ByVal title As String = "", Optional ByVal description As String = "") As SimplePlaylist
            ' Both arguments default to empty strings and are passed on as they are, so a call
            ' with no arguments still sends a create request. The returned SimplePlaylist is what
            ' Fetch expects its Uri to come from.
            Dim request = New PlaylistCreate(title, description)
            SetVariablesForRequest(request)
            request.Start()
            Return request.Result
        End Function

		''' <summary>
		''' Returns metadata and tracks for a playlist.
		''' </summary>
		''' <param name="url">The Uri of the playlist, use the ResourceUri property of a <see cref="SimplePlaylist"></see> object to </param>
        Public Function Fetch(ByVal url As System.Uri) As Playlist
            ' This takes a Uri, not a numeric id. The ResourceUri of a SimplePlaylist is the
            ' documented source for it, and nothing here checks the Uri for null.
            Dim request = New PlaylistFetch(url)
            SetVariablesForRequest(request)
            request.Start()
            Return request.Result
		End Function
	End Class
End Namespace
