Imports LastFmLib.API20
Imports LastFmLib.API20.Library
Imports LastFmLib.API20.Base
Imports LastFmLib.API20.Types

Namespace General.LastFmMethods
	''' <summary>
	''' Exposes methods to query/change the currently logged in users Last.Fm Library
	''' </summary>
	Public Class LastFmLibraryMethods
		Inherits LastFmMethodsBase

		''' <summary>
		''' Adds an album to the Last.Fm library.
		''' </summary>
		''' <param name="artist">The artist name in question</param>
		''' <param name="album">The album name to add</param>
        Public Function AddAlbum(ByVal artist As String, ByVal album As String) As Boolean
            ' The artist and album strings go to the request unchanged. Nothing here trims them or
            ' checks for empty or null values.
            Dim request = New LibraryAddAlbum(artist, album)
            ' The login and session are attached before Start, so the request runs with this
            ' instance's AuthData and Session rather than whatever the global settings hold now.
            SetVariablesForRequest(request)
            request.Start()
            ' Result is read straight after Start, so this relies on Start having completed the
            ' request by the time it returns.
            Return request.Result
        End Function

		''' <summary>
		''' Adds an artist to a users Last.Fm library.
		''' </summary>
		''' <param name="artist">The artist name to add</param>
        Public Function AddArtist(ByVal artist As String) As Boolean
            Dim request = New LibraryAddArtist(artist)
            SetVariablesForRequest(request)
            request.Start()
            Return request.Result
        End Function

		''' <summary>
		''' Adds a track to a users Last.Fm library.
		''' </summary>
		''' <param name="track">The track to add</param>
        Public Function AddTrack(ByVal track As Track) As Boolean
            Dim request = New LibraryAddTrack(track)
            SetVariablesForRequest(request)
            request.Start()
            Return request.Result
        End Function

        ''' <summary>
        ''' This overload takes plain strings and builds the request from them directly, without
        ''' first wrapping them in a Track.
        ''' </summary>
        Public Function AddTrack(ByVal artist As String, ByVal title As String) As Boolean
            Dim request = New LibraryAddTrack(artist, title)
            SetVariablesForRequest(request)
            request.Start()
            Return request.Result
        End Function

        ''' <summary>
        ''' Fetch the albums in a user's library.
        ''' </summary>
        ''' <param name="user">The name of the user</param>
        ''' <param name="page">The page number to fetch. Defaults to 1.</param>
        ''' <param name="limit">The number of items per page. Defaults to 50.</param>
        Public Function GetAlbums(ByVal user As String, Optional ByVal page As Integer = 0, Optional ByVal limit As Integer = 0) As List(Of AlbumInfo)
            ' A page or limit of 0, the default, is passed to the request as 0. Nothing in this
            ' method turns it into page 1 or 50 items.
            Dim request = New LibraryGetAlbums(user, page, limit)
            SetVariablesForRequest(request)
            request.Start()
            Return request.Result
        End Function

        ''' <summary>
        ''' Return all artists in a user's library.
        ''' </summary>
        ''' <param name="user">The user name</param>
        ''' <param name="page">The fetching page. Defaults to the first page.</param>
        ''' <param name="limit">The number of artists per page. Defaults to 50.</param>
        Public Function GetArtists(ByVal user As String, Optional ByVal page As Integer = 0, Optional ByVal limit As Integer = 0) As List(Of ArtistInfo)
            ' The zero defaults for page and limit are forwarded unchanged, as in GetAlbums.
            Dim request = New LibraryGetArtists(user, page, limit)
            SetVariablesForRequest(request)
            request.Start()
            Return request.Result
        End Function

        ''' <summary>
        ''' Return all the tracks in a user's library.
        ''' </summary>
        ''' <param name="user">The user name</param>
        ''' <param name="page">The fetching page. Defaults to the first page.</param>
        ''' <param name="limit">The number of tracks per page. Defaults to 50.</param>
        Public Function GetTracks(ByVal user As String, Optional ByVal page As Integer = 0, Optional ByVal limit As Integer = 0) As List(Of Track)
            ' The zero defaults for page and limit are forwarded unchanged, as in GetAlbums.
            Dim request = New LibraryGetTracks(user, page, limit)
            SetVariablesForRequest(request)
            request.Start()
            Return request.Result
        End Function
    End Class
End Namespace
