Namespace API20.Playlists

    ''' <summary>
    ''' playlist.fetch: a playlist with its tracks (XSPF), by its lastfm:// Uri.
    ''' </summary>
    Public Class PlaylistFetch
        Inherits Base.BaseElementRequest(Of Types.Playlist)

        Public Sub New(ByVal url As Uri)
            MyBase.New(Function(x) New Types.Playlist(x))
            AddParam("playlistURL", url.ToString)
        End Sub

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "playlist.fetch"
            End Get
        End Property

    End Class

End Namespace
