Namespace API20.Groups

    ''' <summary>
    ''' A weekly chart of a group for the date range of a ChartInfo (of GroupGetWeeklyChartList), or
    ''' the latest chart when it is Nothing.
    ''' </summary>
    Public MustInherit Class GroupChartRequest(Of T)
        Inherits Base.ListRequest(Of T)

        Protected Sub New(ByVal method As String, ByVal itemName As String, ByVal group As String, ByVal chartInfo As Types.ChartInfo, ByVal read As Func(Of XElement, T))
            MyBase.New(method, itemName, read)
            AddParam("group", group)
            If chartInfo IsNot Nothing Then
                AddParam("from", Types.ToUnixTime(chartInfo.From))
                AddParam("to", Types.ToUnixTime(chartInfo.To))
            End If
        End Sub

    End Class

End Namespace
