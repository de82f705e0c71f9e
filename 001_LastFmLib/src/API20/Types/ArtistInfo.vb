Namespace API20.Types

    ''' <summary>
    ''' An artist of artist.getInfo (with similar artists, tags and biography) or of a list of artists.
    ''' </summary>
    Public Class ArtistInfo
        Inherits BaseInfo

        Private m_similar As List(Of ArtistInfo)
        Private m_tags As List(Of TagInfo)
        Private m_bioSummary As String
        Private m_bioContent As String

        Public Sub New(ByVal x As XElement)
            MyBase.New(x)
            m_similar = x.<similar>.<artist>.Select(Function(a) New ArtistInfo(a)).ToList
            m_tags = x.<tags>.<tag>.Select(Function(t) New TagInfo(t)).ToList
            m_bioSummary = x.<bio>.<summary>.Value
            m_bioContent = x.<bio>.<content>.Value
        End Sub

        Public ReadOnly Property Similar() As List(Of ArtistInfo)
            Get
                Return m_similar
            End Get
        End Property

        Public ReadOnly Property Tags() As List(Of TagInfo)
            Get
                Return m_tags
            End Get
        End Property

        ''' <summary>
        ''' The short biography, in the language asked for where the service has it.
        ''' </summary>
        Public ReadOnly Property BioSummary() As String
            Get
                Return m_bioSummary
            End Get
        End Property

        Public ReadOnly Property BioContent() As String
            Get
                Return m_bioContent
            End Get
        End Property

    End Class

End Namespace
