Namespace API20.Groups

    ''' <summary>
    ''' group.getWeeklyAlbumChart: the albums the group's members played in a week, first the most played.
    ''' </summary>
    Public Class GroupGetWeeklyAlbumChart
        Inherits GroupChartRequest(Of Types.AlbumInfo)

        Public Sub New(ByVal group As String, ByVal chartInfo As Types.ChartInfo)
            MyBase.New("group.getWeeklyAlbumChart", "album", group, chartInfo, Function(x) New Types.AlbumInfo(x))
        End Sub

    End Class

End Namespace
