' Wraps the location-based Last.fm geo calls: each public method builds a request object from its
' arguments, has the base class configure it, starts it and returns its Result. Both GetEvents
' overloads share this path and differ only in whether the place is a name or a PointF, and no
' method here sets a session on the request.
Imports LastFmLib.API20.Geo
Imports LastFmLib.API20.Types
Imports LastFmLib.API20.Base
Imports System.Drawing

Namespace General.LastFmMethods

    Public Class LastFmGeoMethods

        Inherits LastFmMethodsBase

#Region "GeoGetEvents"


        ''' <summary>
        ''' 	Get all events in a specific location by country or city name.
        ''' </summary>
        Public Function GetEvents(ByVal location As String, Optional ByVal distance As Integer = 0, Optional ByVal page As Integer = 0) As List(Of MusicEvent)


            ' Distance and page go to the request as given, so omitting them sends 0 for each.
            Dim request As New API20.Geo.GeoGetEvents(location, distance, page)
            ' Configuration comes before Start so that the request runs with the base class's
            ' settings.
            SetVariablesForRequest(request)

            request.Start()

            Return request.Result

        End Function

        ''' <summary>
        ''' 	Get all events in a specific location by country or city name.
        ''' </summary>
        Public Function GetEvents(ByVal geoPoint As PointF, Optional ByVal distance As Integer = 0, Optional ByVal page As Integer = 0) As List(Of MusicEvent)
            ' The point is handed to the request unchanged.
            Dim request As New API20.Geo.GeoGetEvents(geoPoint, distance, page)
            SetVariablesForRequest(request)

            request.Start()

            Return request.Result

        End Function


#End Region

#Region "GeoGetTopArtists"

        Public Function GetTopArtists(ByVal country As String) As List(Of ArtistInfo)

            ' The country name is passed straight through, with no session assigned before Start.
            Dim request As New API20.Geo.GetTopArtists(country)
            SetVariablesForRequest(request)

            request.Start()

            Return request.Result

        End Function
#End Region

#Region "GeoGetTopTracks"

        Public Function GetTopTracks(ByVal country As String) As List(Of Track)

            Dim request As New API20.Geo.GetTopTracks(country)
            SetVariablesForRequest(request)

            request.Start()

            Return request.Result

        End Function
#End Region

    End Class
End Namespace
