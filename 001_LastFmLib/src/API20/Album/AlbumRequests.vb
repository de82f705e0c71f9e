Namespace API20.Album

    ''' <summary>
    ''' album.addTags: the session user tags an album (up to 10 tags).
    ''' </summary>
    Public Class AlbumAddTags
        Inherits Base.BaseWriteRequest

        Public Sub New(ByVal artist As String, ByVal album As String, ByVal tags As List(Of String))
            MyBase.New("album.addTags")
            AddParam("artist", artist)
            AddParam("album", album)
            AddListParam("tags", tags)
        End Sub

    End Class

    ''' <summary>
    ''' album.removeTag: removes one of the session user's tags from an album.
    ''' </summary>
    Public Class AlbumRemoveTag
        Inherits Base.BaseWriteRequest

        Public Sub New(ByVal artist As String, ByVal album As String, ByVal tag As String)
            MyBase.New("album.removeTag")
            AddParam("artist", artist)
            AddParam("album", album)
            AddParam("tag", tag)
        End Sub

    End Class

    ''' <summary>
    ''' album.getInfo by artist and album or by mbid; with the session, the user's plays too. The
    ''' tracks stay in the result only when alsoGetTrackList is set.
    ''' </summary>
    Public Class AlbumGetInfo
        Inherits Base.NamedRequest(Of Types.AlbumInfo)

        Private m_alsoGetTrackList As Boolean

        Public Sub New(ByVal artist As String, ByVal album As String, ByVal alsoGetTrackList As Boolean, ByVal lang As String)
            Me.New(alsoGetTrackList, lang)
            AddParam("artist", artist)
            AddParam("album", album)
        End Sub

        Public Sub New(ByVal mbid As Guid, ByVal alsoGetTrackList As Boolean, ByVal lang As String)
            Me.New(alsoGetTrackList, lang)
            AddParam("mbid", mbid.ToString)
        End Sub

        Private Sub New(ByVal alsoGetTrackList As Boolean, ByVal lang As String)
            MyBase.New("album.getInfo", Function(x) New Types.AlbumInfo(x), "username")
            m_alsoGetTrackList = alsoGetTrackList
            AddLangParam(lang)
        End Sub

        Protected Overrides Sub ParseResult(ByVal lfm As XElement)
            MyBase.ParseResult(lfm)
            If Not m_alsoGetTrackList Then m_result.Tracks.Clear()
        End Sub

    End Class

    ''' <summary>
    ''' album.getTags: the tags the session user gave an album.
    ''' </summary>
    Public Class AlbumGetTags
        Inherits Base.ListRequest(Of Types.TagInfo)

        Public Sub New(ByVal artist As String, ByVal album As String)
            MyBase.New("album.getTags", "tag", Function(t) New Types.TagInfo(t), "user")
            AddParam("artist", artist)
            AddParam("album", album)
        End Sub

    End Class

    ''' <summary>
    ''' album.search: a page of the albums whose name holds the text; page and limit 0 mean the
    ''' service's defaults (1 and 30).
    ''' </summary>
    Public Class AlbumSearch
        Inherits Base.PagedRequest(Of Types.AlbumSearchResult)

        Public Sub New(ByVal album As String, ByVal page As Integer, ByVal limit As Integer)
            MyBase.New("album.search", Function(x) New Types.AlbumSearchResult(x), "album", album, page, limit)
        End Sub

    End Class

End Namespace
