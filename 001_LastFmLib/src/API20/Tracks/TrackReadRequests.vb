Namespace API20.Tracks

    ''' <summary>
    ''' A read call about one track, named by artist and title or by mbid.
    ''' </summary>
    Public MustInherit Class TrackReadRequest(Of T)
        Inherits Base.NamedRequest(Of T)

        Protected Sub New(ByVal method As String, ByVal read As Func(Of XElement, T), ByVal track As Types.Track, Optional ByVal userParam As String = Nothing)
            MyBase.New(method, read, userParam)
            AddParam("artist", track.Artist)
            AddParam("track", track.Title)
        End Sub

        Protected Sub New(ByVal method As String, ByVal read As Func(Of XElement, T), ByVal mbid As Guid, Optional ByVal userParam As String = Nothing)
            MyBase.New(method, read, userParam)
            AddParam("mbid", mbid.ToString)
        End Sub

    End Class

    ''' <summary>
    ''' track.getInfo: with the session, the user's plays and whether the user loves the track.
    ''' </summary>
    Public Class TrackGetInfo
        Inherits TrackReadRequest(Of Types.TrackInformation)

        Public Sub New(ByVal track As Types.Track)
            MyBase.New("track.getInfo", Function(x) New Types.TrackInformation(x), track, "username")
        End Sub

        Public Sub New(ByVal mbid As Guid)
            MyBase.New("track.getInfo", Function(x) New Types.TrackInformation(x), mbid, "username")
        End Sub

    End Class

    ''' <summary>
    ''' track.getSimilar: tracks of the same and of similar artists and tags, first the closest (Match).
    ''' </summary>
    Public Class TrackGetSimilar
        Inherits TrackReadRequest(Of List(Of Types.Track))

        Public Sub New(ByVal track As Types.Track)
            MyBase.New("track.getSimilar", ListOf("track", Function(t) New Types.Track(t)), track)
        End Sub

        Public Sub New(ByVal mbid As Guid)
            MyBase.New("track.getSimilar", ListOf("track", Function(t) New Types.Track(t)), mbid)
        End Sub

    End Class

    ''' <summary>
    ''' track.getTopFans: the users who played the track most (Count is their weight).
    ''' </summary>
    Public Class TrackGetTopFans
        Inherits TrackReadRequest(Of List(Of Types.TopFan))

        Public Sub New(ByVal track As Types.Track)
            MyBase.New("track.getTopFans", ListOf("user", Function(u) New Types.TopFan(u)), track)
        End Sub

        Public Sub New(ByVal mbid As Guid)
            MyBase.New("track.getTopFans", ListOf("user", Function(u) New Types.TopFan(u)), mbid)
        End Sub

    End Class

    ''' <summary>
    ''' track.getTopTags: the tags most given to the track.
    ''' </summary>
    Public Class TrackGetTopTags
        Inherits TrackReadRequest(Of Types.RankingList(Of Types.TagInfo))

        Public Sub New(ByVal track As Types.Track)
            MyBase.New("track.getTopTags", TagRanking(), track)
        End Sub

        Public Sub New(ByVal mbid As Guid)
            MyBase.New("track.getTopTags", TagRanking(), mbid)
        End Sub

    End Class

    ''' <summary>
    ''' track.search: a page of the tracks whose title holds the text (of the artist, if given).
    ''' </summary>
    Public Class TrackSearch
        Inherits Base.PagedRequest(Of Types.TrackSearchResult)

        ''' <summary>
        ''' Searches for the track's title, among the track's artist's tracks when it has one.
        ''' </summary>
        Public Sub New(ByVal track As Types.Track, ByVal page As Integer, ByVal limit As Integer)
            Me.New(track.Title, page, limit)
            AddParam("artist", track.Artist)
        End Sub

        ''' <summary>
        ''' Searches for a title. The page is given as text; when it is not a page number above 0,
        ''' the page that holds the result at startIndex (0 first) is asked for.
        ''' </summary>
        Public Sub New(ByVal title As String, ByVal page As String, ByVal limit As Integer, ByVal startIndex As Integer)
            Me.New(title, If(Val(page) > 0, CInt(Val(page)), startIndex \ If(limit > 0, limit, 30) + 1), limit)
        End Sub

        Private Sub New(ByVal title As String, ByVal page As Integer, ByVal limit As Integer)
            MyBase.New("track.search", Function(x) New Types.TrackSearchResult(x), "track", title, page, limit)
        End Sub

    End Class

End Namespace
