Namespace API20.Types

    ''' <summary>
    ''' A picture of an artist that a user gave: its title, the user, the date, its sizes (Images by
    ''' size name, original first) and the votes.
    ''' </summary>
    Public Class ArtistImage
        Inherits BaseInfo

        Private m_owner As String
        Private m_dateAdded As Date
        Private m_thumbsUp As Integer
        Private m_thumbsDown As Integer

        Public Sub New(ByVal x As XElement)
            MyBase.New(x)
            m_images = ReadImages(x.<sizes>.<size>, "name")
            m_owner = x.<owner>.<name>.Value
            m_dateAdded = ToDate(x.<dateadded>.Value)
            m_thumbsUp = ToInt(x.<votes>.<thumbsup>.Value)
            m_thumbsDown = ToInt(x.<votes>.<thumbsdown>.Value)
        End Sub

        Public ReadOnly Property Owner() As String
            Get
                Return m_owner
            End Get
        End Property

        Public ReadOnly Property DateAdded() As Date
            Get
                Return m_dateAdded
            End Get
        End Property

        Public ReadOnly Property ThumbsUp() As Integer
            Get
                Return m_thumbsUp
            End Get
        End Property

        Public ReadOnly Property ThumbsDown() As Integer
            Get
                Return m_thumbsDown
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A page of an artist's pictures (artist.getImages).
    ''' </summary>
    Public Class ArtistImagesResult
        Inherits PagedList(Of ArtistImage)

        Public Sub New(ByVal x As XElement)
            MyBase.New(x, x.<image>, Function(i) New ArtistImage(i))
        End Sub

    End Class

End Namespace
