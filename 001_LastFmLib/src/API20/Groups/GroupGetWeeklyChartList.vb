Namespace API20.Groups

    ''' <summary>
    ''' group.getWeeklyChartList: the date ranges of the group's weekly charts.
    ''' </summary>
    Public Class GroupGetWeeklyChartList
        Inherits Base.BaseElementRequest(Of Types.GroupWeeklyChartList)

        Public Sub New(ByVal group As String)
            MyBase.New(Function(x) New Types.GroupWeeklyChartList(x))
            AddParam("group", group)
        End Sub

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "group.getWeeklyChartList"
            End Get
        End Property

    End Class

End Namespace
