Namespace API20.Types

    ''' <summary>
    ''' A page of album.search matches.
    ''' </summary>
    Public Class AlbumSearchResult
        Inherits PagedList(Of AlbumInfo)

        Public Sub New(ByVal x As XElement)
            MyBase.New(x, x.<albummatches>.<album>, Function(a) New AlbumInfo(a))
        End Sub

    End Class

    ''' <summary>
    ''' A page of artist.search matches.
    ''' </summary>
    Public Class ArtistSearchResult
        Inherits PagedList(Of ArtistInfo)

        Public Sub New(ByVal x As XElement)
            MyBase.New(x, x.<artistmatches>.<artist>, Function(a) New ArtistInfo(a))
        End Sub

    End Class

    ''' <summary>
    ''' A page of tag.search matches.
    ''' </summary>
    Public Class TagSearchResult
        Inherits PagedList(Of TagInfo)

        Public Sub New(ByVal x As XElement)
            MyBase.New(x, x.<tagmatches>.<tag>, Function(t) New TagInfo(t))
        End Sub

    End Class

    ''' <summary>
    ''' A page of track.search matches.
    ''' </summary>
    Public Class TrackSearchResult
        Inherits PagedList(Of Track)

        Public Sub New(ByVal x As XElement)
            MyBase.New(x, x.<trackmatches>.<track>, Function(t) New Track(t))
        End Sub

    End Class

End Namespace
