Namespace API20.Types

    ''' <summary>
    ''' An album of album.getInfo (with release date, top tags and, when asked for, its tracks) or of
    ''' a list of albums.
    ''' </summary>
    Public Class AlbumInfo
        Inherits BaseInfo

        Private m_artist As String
        Private m_releaseDate As Date
        Private m_tracks As List(Of Track)
        Private m_topTags As List(Of TagInfo)

        Public Sub New(ByVal x As XElement)
            MyBase.New(x)
            m_artist = ArtistName(x)
            m_releaseDate = ToDate(x.<releasedate>.Value)
            m_tracks = x.<tracks>.<track>.Select(Function(t) New Track(t)).ToList
            m_topTags = x.<toptags>.<tag>.Select(Function(t) New TagInfo(t)).ToList
        End Sub

        Public ReadOnly Property Artist() As String
            Get
                Return m_artist
            End Get
        End Property

        ''' <summary>
        ''' Date.MinValue when the service has none.
        ''' </summary>
        Public ReadOnly Property ReleaseDate() As Date
            Get
                Return m_releaseDate
            End Get
        End Property

        ''' <summary>
        ''' The tracks in album order; empty unless the track list was asked for.
        ''' </summary>
        Public ReadOnly Property Tracks() As List(Of Track)
            Get
                Return m_tracks
            End Get
        End Property

        Public ReadOnly Property TopTags() As List(Of TagInfo)
            Get
                Return m_topTags
            End Get
        End Property

    End Class

End Namespace
