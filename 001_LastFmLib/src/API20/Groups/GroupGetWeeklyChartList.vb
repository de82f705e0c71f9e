Namespace API20.Groups

    ''' <summary>
    ''' group.getWeeklyChartList: the date ranges of the group's weekly charts.
    ''' </summary>
    Public Class GroupGetWeeklyChartList
        Inherits Base.NamedRequest(Of Types.GroupWeeklyChartList)

        Public Sub New(ByVal group As String)
            MyBase.New("group.getWeeklyChartList", Function(x) New Types.GroupWeeklyChartList(x))
            AddParam("group", group)
        End Sub

    End Class

End Namespace
