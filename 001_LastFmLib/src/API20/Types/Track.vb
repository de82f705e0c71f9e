Namespace API20.Types

    ''' <summary>
    ''' A track: its artist and title, and what a list of tracks says of it (duration in seconds,
    ''' counts, match, rank).
    ''' </summary>
    Public Class Track
        Inherits BaseInfo

        Protected m_artist As String
        Protected m_album As String
        Protected m_duration As Integer

        Public Sub New(ByVal artist As String, ByVal title As String)
            m_artist = artist
            m_name = title
        End Sub

        Public Sub New(ByVal x As XElement)
            MyBase.New(x)
            m_artist = ArtistName(x)
            m_duration = ToInt(x.<duration>.Value)
        End Sub

        ''' <summary>
        ''' A track of an XSPF track list (playlist.fetch): title, creator, album, duration in ms.
        ''' </summary>
        Friend Shared Function FromXspf(ByVal x As XElement) As Track
            Dim ns As XNamespace = x.Name.Namespace
            Dim t As New Track(x.Element(ns + "creator")?.Value, x.Element(ns + "title")?.Value)
            t.m_album = x.Element(ns + "album")?.Value
            t.m_duration = ToInt(x.Element(ns + "duration")?.Value) \ 1000
            t.m_url = ToUri(x.Element(ns + "info")?.Value)
            Return t
        End Function

        Public ReadOnly Property Artist() As String
            Get
                Return m_artist
            End Get
        End Property

        ''' <summary>
        ''' The track's name (the same as Name).
        ''' </summary>
        Public ReadOnly Property Title() As String
            Get
                Return m_name
            End Get
        End Property

        ''' <summary>
        ''' The album title where the answer gives it, else Nothing.
        ''' </summary>
        Public ReadOnly Property Album() As String
            Get
                Return m_album
            End Get
        End Property

        ''' <summary>
        ''' Seconds; 0 when the answer does not say.
        ''' </summary>
        Public ReadOnly Property Duration() As Integer
            Get
                Return m_duration
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return m_artist & " - " & m_name
        End Function

    End Class

    ''' <summary>
    ''' A track of track.getInfo: with its album, top tags and, when asked for a user, whether the
    ''' user loves it (UserLoved) and the user's plays (UserPlaycount).
    ''' </summary>
    Public Class TrackInformation
        Inherits Track

        Private m_topTags As List(Of TagInfo)
        Private m_userLoved As Boolean

        Public Sub New(ByVal x As XElement)
            MyBase.New(x)
            ' track.getInfo gives the duration in milliseconds
            m_duration \= 1000
            m_album = x.<album>.<title>.Value
            m_topTags = x.<toptags>.<tag>.Select(Function(t) New TagInfo(t)).ToList
            m_userLoved = x.<userloved>.Value = "1"
        End Sub

        Public ReadOnly Property TopTags() As List(Of TagInfo)
            Get
                Return m_topTags
            End Get
        End Property

        Public ReadOnly Property UserLoved() As Boolean
            Get
                Return m_userLoved
            End Get
        End Property

    End Class

End Namespace
