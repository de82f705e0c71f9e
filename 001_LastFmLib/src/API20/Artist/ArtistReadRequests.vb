Namespace API20.Artist

    ''' <summary>
    ''' artist.getInfo by name or mbid: stats (with the session, the user's plays too), similar
    ''' artists, tags and the biography in the language asked for.
    ''' </summary>
    Public Class ArtistGetInfo
        Inherits Base.NamedRequest(Of Types.ArtistInfo)

        Public Sub New(ByVal artist As String, ByVal lang As String)
            Me.New(lang)
            AddParam("artist", artist)
        End Sub

        Public Sub New(ByVal mbid As Guid, ByVal lang As String)
            Me.New(lang)
            AddParam("mbid", mbid.ToString)
        End Sub

        Private Sub New(ByVal lang As String)
            MyBase.New("artist.getInfo", Function(x) New Types.ArtistInfo(x), "username")
            AddLangParam(lang)
        End Sub

    End Class

    ''' <summary>
    ''' artist.getEvents: the artist's coming events.
    ''' </summary>
    Public Class ArtistGetEvents
        Inherits Base.ListRequest(Of Types.MusicEvent)

        Public Sub New(ByVal artist As String)
            MyBase.New("artist.getEvents", "event", Function(e) New Types.MusicEvent(e))
            AddParam("artist", artist)
        End Sub

    End Class

    ''' <summary>
    ''' artist.getImages: a page of the artist's pictures.
    ''' </summary>
    Public Class ArtistGetImages
        Inherits Base.PagedRequest(Of Types.ArtistImagesResult)

        Public Sub New(ByVal artist As String, ByVal page As Integer, ByVal limit As Integer)
            MyBase.New("artist.getImages", Function(x) New Types.ArtistImagesResult(x), "artist", artist, page, limit)
        End Sub

    End Class

    ''' <summary>
    ''' artist.getShouts: a page of the shouts on the artist's page, newest first.
    ''' </summary>
    Public Class ArtistGetShouts
        Inherits Base.PagedRequest(Of Types.ShoutsResult)

        Public Sub New(ByVal artist As String, ByVal page As Integer, ByVal limit As Integer)
            MyBase.New("artist.getShouts", Function(x) New Types.ShoutsResult(x), "artist", artist, page, limit)
        End Sub

    End Class

    ''' <summary>
    ''' artist.getSimilar: the artists that share the most tags with this one, first the closest
    ''' (Match); a limit of 0 means all.
    ''' </summary>
    Public Class ArtistGetSimilar
        Inherits Base.ListRequest(Of Types.ArtistInfo)

        Public Sub New(ByVal artist As String, ByVal limit As Integer)
            MyBase.New("artist.getSimilar", "artist", Function(a) New Types.ArtistInfo(a))
            AddParam("artist", artist)
            AddParam("limit", limit)
        End Sub

    End Class

    ''' <summary>
    ''' artist.getTags: the tags the session user gave an artist.
    ''' </summary>
    Public Class ArtistGetTags
        Inherits Base.ListRequest(Of Types.TagInfo)

        Public Sub New(ByVal artist As String)
            MyBase.New("artist.getTags", "tag", Function(t) New Types.TagInfo(t), "user")
            AddParam("artist", artist)
        End Sub

    End Class

    ''' <summary>
    ''' artist.getTopAlbums: the artist's albums, most played first.
    ''' </summary>
    Public Class ArtistGetTopAlbums
        Inherits Base.ListRequest(Of Types.AlbumInfo)

        Public Sub New(ByVal artist As String)
            MyBase.New("artist.getTopAlbums", "album", Function(a) New Types.AlbumInfo(a))
            AddParam("artist", artist)
        End Sub

    End Class

    ''' <summary>
    ''' artist.getTopFans: the users who played the artist most (Count is their weight).
    ''' </summary>
    Public Class ArtistGetTopFans
        Inherits Base.ListRequest(Of Types.TopFan)

        Public Sub New(ByVal artist As String)
            MyBase.New("artist.getTopFans", "user", Function(u) New Types.TopFan(u))
            AddParam("artist", artist)
        End Sub

    End Class

    ''' <summary>
    ''' artist.getTopTags: the tags most given to the artist.
    ''' </summary>
    Public Class ArtistGetTopTags
        Inherits Base.TagRankingRequest

        Public Sub New(ByVal artist As String)
            MyBase.New("artist.getTopTags")
            AddParam("artist", artist)
        End Sub

    End Class

    ''' <summary>
    ''' artist.getTopTracks: the artist's tracks, most played first.
    ''' </summary>
    Public Class ArtistGetTopTracks
        Inherits Base.ListRequest(Of Types.Track)

        Public Sub New(ByVal artist As String)
            MyBase.New("artist.getTopTracks", "track", Function(t) New Types.Track(t))
            AddParam("artist", artist)
        End Sub

    End Class

    ''' <summary>
    ''' artist.search: a page of the artists whose name holds the text.
    ''' </summary>
    Public Class ArtistSearch
        Inherits Base.PagedRequest(Of Types.ArtistSearchResult)

        Public Sub New(ByVal artist As String, ByVal page As Integer, ByVal limit As Integer)
            MyBase.New("artist.search", Function(x) New Types.ArtistSearchResult(x), "artist", artist, page, limit)
        End Sub

    End Class

End Namespace
