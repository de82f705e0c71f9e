Namespace API20.Types

    ''' <summary>
    ''' A track of a radio playlist, read from its xspf track element (with or without the xspf
    ''' namespace): where it streams from, and what it is.
    ''' </summary>
    Public Class PlaylistTrack

        Private m_title As String
        Private m_artist As String
        Private m_album As String
        Private m_duration As Integer
        Private m_location As Uri

        Friend Sub New(ByVal xTrack As XElement)
            Dim ns As XNamespace = xTrack.Name.Namespace
            m_title = xTrack.Element(ns + "title").Value
            m_artist = xTrack.Element(ns + "creator").Value
            m_album = CStr(xTrack.Element(ns + "album"))
            m_duration = CInt(Val(CStr(xTrack.Element(ns + "duration"))))
            m_location = New Uri(xTrack.Element(ns + "location").Value)
        End Sub

        ''' <summary>
        ''' The tracks of an xspf playlist element.
        ''' </summary>
        Friend Shared Function ReadXspf(ByVal xPlaylist As XElement) As List(Of PlaylistTrack)
            Dim ns As XNamespace = xPlaylist.Name.Namespace
            Return xPlaylist.Element(ns + "trackList").Elements(ns + "track").Select(Function(x) New PlaylistTrack(x)).ToList
        End Function

        Public ReadOnly Property Title() As String
            Get
                Return m_title
            End Get
        End Property

        Public ReadOnly Property Artist() As String
            Get
                Return m_artist
            End Get
        End Property

        Public ReadOnly Property Album() As String
            Get
                Return m_album
            End Get
        End Property

        ''' <summary>
        ''' Milliseconds.
        ''' </summary>
        Public ReadOnly Property Duration() As Integer
            Get
                Return m_duration
            End Get
        End Property

        ''' <summary>
        ''' The first location of the track, where its audio streams from.
        ''' </summary>
        Public ReadOnly Property DefaultStreamLocation() As Uri
            Get
                Return m_location
            End Get
        End Property

    End Class

End Namespace
