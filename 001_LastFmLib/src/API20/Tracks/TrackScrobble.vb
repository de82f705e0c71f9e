Namespace API20.Tracks

    ''' <summary>
    ''' track.scrobble: adds a track the user listened to, started at timestamp, to the user's
    ''' profile. Result is True when the service accepted the scrobble.
    ''' </summary>
    Public Class TrackScrobble
        Inherits Base.BaseWriteRequest(Of Boolean)

        ''' <param name="timestamp">When the track started playing.</param>
        ''' <param name="duration">Seconds; 0 leaves it out, as does 0 for trackNumber.</param>
        Public Sub New(ByVal artist As String, ByVal track As String, ByVal timestamp As Date, ByVal album As String, ByVal duration As Integer, ByVal trackNumber As Integer)
            MyBase.New("track.scrobble", Function(x) CInt(x.@accepted) > 0)
            AddParam("artist", artist)
            AddParam("track", track)
            AddParam("timestamp", CStr(CLng((timestamp.ToUniversalTime - New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalSeconds)))
            AddParam("album", album)
            AddParam("duration", duration)
            AddParam("trackNumber", trackNumber)
        End Sub

    End Class

End Namespace
