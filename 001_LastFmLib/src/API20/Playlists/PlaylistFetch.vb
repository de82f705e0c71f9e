Namespace API20.Playlists

    ''' <summary>
    ''' playlist.fetch: a playlist with its tracks (XSPF), by its lastfm:// Uri.
    ''' </summary>
    Public Class PlaylistFetch
        Inherits Base.NamedRequest(Of Types.Playlist)

        Public Sub New(ByVal url As Uri)
            MyBase.New("playlist.fetch", Function(x) New Types.Playlist(x))
            AddParam("playlistURL", url.ToString)
        End Sub

    End Class

End Namespace
