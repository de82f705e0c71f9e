Imports LastFmLib.API20.Groups
Imports LastFmLib.API20.Types
Imports LastFmLib.API20.Base

Namespace General.LastFmMethods

    ''' <summary>
    ''' Group queries. Like the event and geo wrappers, these apply only the shared settings and
    ''' attach no session.
    ''' </summary>
    Public Class LastFmGroupMethods

        Inherits LastFmMethodsBase

#Region "GroupGetMembers"
        ''' <summary>
        ''' 	Get a list of this group's members.
        ''' </summary>
        Public Function GetMembers(ByVal group As String, Optional ByVal page As Integer = 1, Optional ByVal limit As Integer = 50) As GroupMemberList
            ' Defaults of page 1 and limit 50 differ from the 0 defaults used by the search and
            ' shout wrappers.
            Dim request As New API20.Groups.GroupGetMembers(group, page, limit)
            SetVariablesForRequest(request)

            request.Start()

            Return request.Result

        End Function
#End Region

#Region "GroupGetWeeklyAlbumChart"
        ''' <summary>
        ''' 	Get an album chart for a group, for a given date range. If no date range is supplied, it will return the most recent album chart for this group.
        ''' </summary>
        Public Function GetWeeklyAlbumChart(ByVal group As String, Optional ByVal chartInfo As ChartInfo = Nothing) As List(Of AlbumInfo)

            ' Per the summary, a chartInfo of Nothing asks for the most recent album chart; a
            ' ChartInfo selects a date range.
            Dim request As New API20.Groups.GroupGetWeeklyAlbumChart(group, chartInfo)
            SetVariablesForRequest(request)

            request.Start()

            Return request.Result

        End Function
#End Region

#Region "GroupGetWeeklyArtistChart"
        ''' <summary>
        ''' 	Get an artist chart for a group, for a given date range. If no date range is supplied, it will return the most recent artist chart for this group.
        ''' </summary>
        Public Function GetWeeklyArtistChart(ByVal group As String, Optional ByVal chartInfo As ChartInfo = Nothing) As List(Of ArtistInfo)

            ' Same rule as the album chart: Nothing gives the most recent artist chart.
            Dim request As New API20.Groups.GroupGetWeeklyArtistChart(group, chartInfo)
            SetVariablesForRequest(request)

            request.Start()

            Return request.Result

        End Function
#End Region

#Region "GroupGetWeeklyChartList"
        ''' <summary>
        '''  	Get a list of available charts for this group, expressed asdate ranges which can be sent to the chart services.
        ''' </summary>
        Public Function GetWeeklyChartList(ByVal group As String, Optional ByVal chartInfo As ChartInfo = Nothing) As GroupWeeklyChartList

            ' Per the summary, the result lists date ranges that can be sent back as chartInfo to
            ' the other chart calls.
            Dim request As New API20.Groups.GroupGetWeeklyChartList(group)
            SetVariablesForRequest(request)

            request.Start()

            Return request.Result

        End Function
#End Region

#Region "GroupGetWeeklyTrackChart"
        ''' <summary>
        ''' 	Get a track chart for a group, for a given date range. If no date range is supplied, it will return the most recent track chart for this group.
        ''' </summary>
        Public Function GetWeeklyTrackChart(ByVal group As String, Optional ByVal chartInfo As ChartInfo = Nothing) As List(Of Track)

            ' Same rule as the other charts: Nothing gives the most recent track chart.
            Dim request As New API20.Groups.GroupGetWeeklyTrackChart(group, chartInfo)
            SetVariablesForRequest(request)

            request.Start()

            Return request.Result

        End Function
#End Region

    End Class
End Namespace
