Namespace API20.Types

    ''' <summary>
    ''' A weekly chart's date range (from, to: unix times in the answer), as group.getWeeklyChartList
    ''' lists them and the weekly chart calls take them; a weekly artist chart also carries its artists.
    ''' </summary>
    Public Class ChartInfo

        Private m_from As Date
        Private m_to As Date
        Private m_artists As List(Of ArtistInfo)

        Public Sub New(ByVal x As XElement)
            m_from = FromUnixTime(x.@from)
            m_to = FromUnixTime(x.@to)
            m_artists = x.<artist>.Select(Function(a) New ArtistInfo(a)).ToList
        End Sub

        ''' <summary>
        ''' The start of the range (UTC).
        ''' </summary>
        Public ReadOnly Property From() As Date
            Get
                Return m_from
            End Get
        End Property

        ''' <summary>
        ''' The end of the range (UTC).
        ''' </summary>
        Public ReadOnly Property [To]() As Date
            Get
                Return m_to
            End Get
        End Property

        ''' <summary>
        ''' The chart's artists, first the most played; empty for a range of a chart list.
        ''' </summary>
        Public ReadOnly Property Artists() As List(Of ArtistInfo)
            Get
                Return m_artists
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The charts a group has (group.getWeeklyChartList), oldest first.
    ''' </summary>
    Public Class GroupWeeklyChartList
        Inherits List(Of ChartInfo)

        Public Sub New(ByVal x As XElement)
            MyBase.New(x.<chart>.Select(Function(c) New ChartInfo(c)))
        End Sub

    End Class

End Namespace
