Namespace API20.Types

    ''' <summary>
    ''' What the service's artist, album, track, tag, user and event elements share: the name (or
    ''' title), mbid, url, images and the counts the element has. Counts it lacks stay 0.
    ''' </summary>
    Public MustInherit Class BaseInfo

        Protected m_name As String
        Protected m_mbid As Guid
        Protected m_url As Uri
        Protected m_images As New Dictionary(Of String, Uri)
        Protected m_listeners As Integer
        Protected m_playcount As Integer
        Protected m_userPlaycount As Integer
        Protected m_rank As Integer
        Protected m_count As Integer
        Protected m_match As Double

        Protected Sub New()
        End Sub

        Protected Sub New(ByVal x As XElement)
            m_name = If(x.Element("name"), x.Element("title"))?.Value
            m_mbid = ToGuid(x.<mbid>.Value)
            m_url = ToUri(x.<url>.Value)
            m_images = ReadImages(x.<image>, "size")
            Dim xStats As XElement = If(x.Element("stats"), x)
            m_listeners = ToInt(xStats.<listeners>.Value)
            m_playcount = ToInt(xStats.<playcount>.Value)
            m_userPlaycount = ToInt(xStats.<userplaycount>.Value)
            m_rank = ToInt(x.@rank)
            m_count = ToInt(If(x.Element("count"), If(x.Element("tagcount"), x.Element("weight")))?.Value)
            m_match = ToDouble(x.<match>.Value)
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_name
            End Get
        End Property

        ''' <summary>
        ''' The MusicBrainz id; Guid.Empty when the service has none.
        ''' </summary>
        Public ReadOnly Property Mbid() As Guid
            Get
                Return m_mbid
            End Get
        End Property

        Public ReadOnly Property Url() As Uri
            Get
                Return m_url
            End Get
        End Property

        ''' <summary>
        ''' The pictures by size name (small, medium, large, extralarge, ...).
        ''' </summary>
        Public ReadOnly Property Images() As Dictionary(Of String, Uri)
            Get
                Return m_images
            End Get
        End Property

        Public ReadOnly Property Listeners() As Integer
            Get
                Return m_listeners
            End Get
        End Property

        Public ReadOnly Property Playcount() As Integer
            Get
                Return m_playcount
            End Get
        End Property

        ''' <summary>
        ''' The plays of the user the info was asked for (username), else 0.
        ''' </summary>
        Public ReadOnly Property UserPlaycount() As Integer
            Get
                Return m_userPlaycount
            End Get
        End Property

        ''' <summary>
        ''' The place in a ranked list, 1 first; 0 outside of one.
        ''' </summary>
        Public ReadOnly Property Rank() As Integer
            Get
                Return m_rank
            End Get
        End Property

        ''' <summary>
        ''' What a list is ranked by where the answer gives it: a tag's count, a tag count, a fan's weight.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return m_count
            End Get
        End Property

        ''' <summary>
        ''' How similar a similar artist or track is, 0 to 1.
        ''' </summary>
        Public ReadOnly Property Match() As Double
            Get
                Return m_match
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return m_name
        End Function

    End Class

End Namespace
