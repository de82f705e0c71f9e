Namespace API20.Groups

    ''' <summary>
    ''' group.getWeeklyArtistChart: the artists the group's members played in a week, first the most played.
    ''' </summary>
    Public Class GroupGetWeeklyArtistChart
        Inherits GroupChartRequest(Of Types.ArtistInfo)

        Public Sub New(ByVal group As String, ByVal chartInfo As Types.ChartInfo)
            MyBase.New("group.getWeeklyArtistChart", "artist", group, chartInfo, Function(x) New Types.ArtistInfo(x))
        End Sub

    End Class

End Namespace
