Namespace API20.Groups

    ''' <summary>
    ''' group.getWeeklyTrackChart: the tracks the group's members played in a week, first the most played.
    ''' </summary>
    Public Class GroupGetWeeklyTrackChart
        Inherits GroupChartRequest(Of Types.Track)

        Public Sub New(ByVal group As String, ByVal chartInfo As Types.ChartInfo)
            MyBase.New("group.getWeeklyTrackChart", "track", group, chartInfo, Function(x) New Types.Track(x))
        End Sub

    End Class

End Namespace
