Namespace API20.Tag

    ''' <summary>
    ''' tag.getSimilar: the tags most often given together with this one, first the closest.
    ''' </summary>
    Public Class TagGetSimilar
        Inherits Base.TagRankingRequest

        Public Sub New(ByVal tag As String, ByVal limit As Integer)
            MyBase.New("tag.getSimilar")
            AddParam("tag", tag)
            AddParam("limit", limit)
        End Sub

    End Class

    ''' <summary>
    ''' tag.getTopTags: the most used tags of the whole service.
    ''' </summary>
    Public Class TagGetTopTags
        Inherits Base.TagRankingRequest

        Public Sub New()
            MyBase.New("tag.getTopTags")
        End Sub

    End Class

    ''' <summary>
    ''' tag.getTopAlbums: the albums most tagged with the tag.
    ''' </summary>
    Public Class TagGetTopAlbums
        Inherits Base.ListRequest(Of Types.AlbumInfo)

        Public Sub New(ByVal tag As String)
            MyBase.New("tag.getTopAlbums", "album", Function(a) New Types.AlbumInfo(a))
            AddParam("tag", tag)
        End Sub

    End Class

    ''' <summary>
    ''' tag.getTopArtists: the artists most tagged with the tag.
    ''' </summary>
    Public Class TagGetTopArtists
        Inherits Base.ListRequest(Of Types.ArtistInfo)

        Public Sub New(ByVal tag As String)
            MyBase.New("tag.getTopArtists", "artist", Function(a) New Types.ArtistInfo(a))
            AddParam("tag", tag)
        End Sub

    End Class

    ''' <summary>
    ''' tag.getTopTracks: the tracks most tagged with the tag.
    ''' </summary>
    Public Class TagGetTopTracks
        Inherits Base.ListRequest(Of Types.Track)

        Public Sub New(ByVal tag As String)
            MyBase.New("tag.getTopTracks", "track", Function(t) New Types.Track(t))
            AddParam("tag", tag)
        End Sub

    End Class

    ''' <summary>
    ''' tag.getWeeklyArtistChart: the tag's artists ranked by the week's plays; a chart of Nothing
    ''' is the latest week.
    ''' </summary>
    Public Class TagGetWeeklyArtistChart
        Inherits Base.NamedRequest(Of Types.ChartInfo)

        Public Sub New(ByVal tag As String, ByVal chart As Types.ChartInfo, ByVal limit As Integer)
            MyBase.New("tag.getWeeklyArtistChart", Function(x) New Types.ChartInfo(x))
            AddParam("tag", tag)
            If chart IsNot Nothing Then
                AddParam("from", Types.ToUnixTime(chart.From))
                AddParam("to", Types.ToUnixTime(chart.To))
            End If
            AddParam("limit", limit)
        End Sub

    End Class

    ''' <summary>
    ''' tag.search: a page of the tags whose name holds the text.
    ''' </summary>
    Public Class TagSearch
        Inherits Base.PagedRequest(Of Types.TagSearchResult)

        Public Sub New(ByVal tag As String, ByVal page As Integer, ByVal limit As Integer)
            MyBase.New("tag.search", Function(x) New Types.TagSearchResult(x), "tag", tag, page, limit)
        End Sub

    End Class

End Namespace
