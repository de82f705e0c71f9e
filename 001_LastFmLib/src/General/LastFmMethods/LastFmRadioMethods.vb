Imports LastFmLib.API20
Imports LastFmLib.API20.Radio
Imports LastFmLib.API20.Base
Imports LastFmLib.API20.Types

Namespace General.LastFmMethods
	''' <summary>
	''' Exposes methods to tune and play Last.Fm radio
	''' </summary>
	Public Class LastFmRadioMethods
		Inherits LastFmMethodsBase

        ''' <summary>
        ''' Tune a radio station
        ''' </summary>
        ''' <param name="station">The Uri of the radio station</param>
        ''' <param name="isoLanguage">the ISO 639 alpha-2 code of the language to return (e.g. spanish would be "es")</param>
        ''' <returns>a <see cref="RadioStation"></see> object</returns>
        Public Function Tune(ByVal station As Uri, Optional ByVal isoLanguage As String = "") As RadioStation
            ' An omitted isoLanguage stays an empty string and is passed on. No language code is
            ' substituted here, so the request decides what an empty value means.
            Dim request = New RadioTune(station, isoLanguage)
            SetVariablesForRequest(request)
            request.Start()
            Return request.Result
        End Function

        ''' <summary>
        ''' Gets a playlist from a RadioStation.
        ''' </summary>
        ''' <param name="discovery">Allows the client to extend the RadioStation's tags to enrich the playlist with related content. Defaults to <c>True</c>.</param>
		''' <param name="useRealTimeProtocol">Allows the client to use the Real Time Metadata Protocol. Defaults to <c>True</c> </param>
        ''' <returns>a RadioPlaylist20 object</returns>
        Public Function GetPlaylist(Optional ByVal discovery As Boolean = True, Optional ByVal useRealTimeProtocol As Boolean = True) As Types.RadioPlaylist20
            ' No station is passed to this call. Only the two flags and the auth data and session
            ' attached below go into the request, and both flags default to True.
            Dim request = New RadioGetPlaylist(discovery, useRealTimeProtocol)
            SetVariablesForRequest(request)
            request.Start()
            Return request.Result
        End Function
    End Class
End Namespace
