Namespace API20.Types

    ''' <summary>
    ''' A user's playlist as playlist.create answers it: id, title (Name), description, size and the
    ''' Uri that playlist.fetch takes (ResourceUri).
    ''' </summary>
    Public Class SimplePlaylist
        Inherits BaseInfo

        Private m_id As Integer
        Private m_description As String
        Private m_size As Integer
        Private m_creator As String

        Public Sub New(ByVal x As XElement)
            MyBase.New(x)
            m_id = ToInt(x.<id>.Value)
            m_description = x.<description>.Value
            m_size = ToInt(x.<size>.Value)
            m_creator = x.<creator>.Value
        End Sub

        Public ReadOnly Property Id() As Integer
            Get
                Return m_id
            End Get
        End Property

        Public ReadOnly Property Description() As String
            Get
                Return m_description
            End Get
        End Property

        ''' <summary>
        ''' The number of tracks.
        ''' </summary>
        Public ReadOnly Property Size() As Integer
            Get
                Return m_size
            End Get
        End Property

        ''' <summary>
        ''' The url of the user who made it.
        ''' </summary>
        Public ReadOnly Property Creator() As String
            Get
                Return m_creator
            End Get
        End Property

        ''' <summary>
        ''' lastfm://playlist/ID, for playlist.fetch.
        ''' </summary>
        Public ReadOnly Property ResourceUri() As Uri
            Get
                Return New Uri("lastfm://playlist/" & m_id)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A playlist with its tracks, read from the XSPF playlist element of playlist.fetch.
    ''' </summary>
    Public Class Playlist

        Private m_title As String
        Private m_annotation As String
        Private m_creator As String
        Private m_tracks As List(Of Track)

        Public Sub New(ByVal x As XElement)
            Dim ns As XNamespace = x.Name.Namespace
            m_title = x.Element(ns + "title")?.Value
            m_annotation = x.Element(ns + "annotation")?.Value
            m_creator = x.Element(ns + "creator")?.Value
            m_tracks = x.Elements(ns + "trackList").Elements(ns + "track").Select(Function(t) Track.FromXspf(t)).ToList
        End Sub

        Public ReadOnly Property Title() As String
            Get
                Return m_title
            End Get
        End Property

        ''' <summary>
        ''' The description.
        ''' </summary>
        Public ReadOnly Property Annotation() As String
            Get
                Return m_annotation
            End Get
        End Property

        Public ReadOnly Property Creator() As String
            Get
                Return m_creator
            End Get
        End Property

        Public ReadOnly Property Tracks() As List(Of Track)
            Get
                Return m_tracks
            End Get
        End Property

    End Class

End Namespace
