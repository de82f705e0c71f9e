Namespace API10.WebRequests

    ''' <summary>
    ''' adjust.php: tunes the radio session to a station.
    ''' </summary>
    Public Class ChangeStationRequest
        Inherits RadioWebRequest

        ''' <summary>
        ''' Nothing until a Start whose answer had response=OK; then it holds that answer's
        ''' stationname and url.
        ''' </summary>
        Private m_station As TypeClasses.Station

        Public Sub New(ByVal sessionId As SupportClasses.SessionId, ByVal url As TypeClasses.StationUrl)
            m_params("session") = sessionId.HexString
            m_params("url") = url.Url.ToString
            m_params("lang") = General.Settings.DefaultLangCode
        End Sub

        Public ReadOnly Property Station() As TypeClasses.Station
            Get
                Return m_station
            End Get
        End Property

        Protected Overrides ReadOnly Property Page As String
            Get
                Return "adjust.php"
            End Get
        End Property

        Protected Overrides Function ParseResult() As Boolean
            ' Any other response, including a missing one (Value gives ""), is a failure and
            ' leaves Station as an earlier Start set it.
            If Value("response") <> "OK" Then Return False
            m_station = New TypeClasses.Station(Value("stationname"), Value("url"))
            Return True
        End Function

    End Class

End Namespace
