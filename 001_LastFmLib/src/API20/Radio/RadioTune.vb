Namespace API20.Radio

    ''' <summary>
    ''' radio.tune: tunes the session to a lastfm:// station; later playlists come from it.
    ''' </summary>
    Public Class RadioTune
        Inherits Base.BaseWriteRequest(Of Types.RadioStation)

        Public Sub New(ByVal station As Uri, ByVal isoLanguage As String)
            MyBase.New("radio.tune", Function(x) New Types.RadioStation(x.<type>.Value, x.<name>.Value, x.<url>.Value))
            AddParam("station", station.ToString)
            AddLangParam(isoLanguage)
        End Sub

    End Class

End Namespace
