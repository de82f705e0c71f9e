Namespace API20.Geo

    ''' <summary>
    ''' geo.getEvents: the events in a place (a city or country name) or around a point (X latitude,
    ''' Y longitude), within distance km; one page of them.
    ''' </summary>
    Public Class GeoGetEvents
        Inherits Base.ListRequest(Of Types.MusicEvent)

        Public Sub New(ByVal location As String, ByVal distance As Integer, ByVal page As Integer)
            MyBase.New("geo.getEvents", "event", Function(x) New Types.MusicEvent(x))
            AddParam("location", location)
            AddParam("distance", distance)
            AddParam("page", page)
        End Sub

        Public Sub New(ByVal geoPoint As PointF, ByVal distance As Integer, ByVal page As Integer)
            Me.New("", distance, page)
            AddParam("lat", geoPoint.X.ToString(Globalization.CultureInfo.InvariantCulture))
            AddParam("long", geoPoint.Y.ToString(Globalization.CultureInfo.InvariantCulture))
        End Sub

    End Class

End Namespace
