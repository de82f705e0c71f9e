Namespace API20.Types

    ''' <summary>
    ''' One side of a taste-o-meter comparison: a user's name, or artists (comma separated), or a
    ''' MySpace profile url.
    ''' </summary>
    Public Class TasteOMeterData

        Private m_type As modEnums.TasteOMeterType
        Private m_value As String

        Public Sub New(ByVal type As modEnums.TasteOMeterType, ByVal value As String)
            m_type = type
            m_value = value
        End Sub

        Public ReadOnly Property Type() As modEnums.TasteOMeterType
            Get
                Return m_type
            End Get
        End Property

        Public ReadOnly Property Value() As String
            Get
                Return m_value
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The answer of tasteometer.compare: the score (0 to 1) and the artists both sides share.
    ''' </summary>
    Public Class TasteOMeterResult

        Private m_score As Double
        Private m_artists As List(Of ArtistInfo)

        Public Sub New(ByVal x As XElement)
            m_score = ToDouble(x.<result>.<score>.Value)
            m_artists = x.<result>.<artists>.<artist>.Select(Function(a) New ArtistInfo(a)).ToList
        End Sub

        Public ReadOnly Property Score() As Double
            Get
                Return m_score
            End Get
        End Property

        Public ReadOnly Property Artists() As List(Of ArtistInfo)
            Get
                Return m_artists
            End Get
        End Property

    End Class

End Namespace
