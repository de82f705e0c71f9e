Namespace API20.Radio

    ''' <summary>
    ''' radio.tune: tunes the session to a lastfm:// station; later playlists come from it.
    ''' </summary>
    Public Class RadioTune
        Inherits Base.BaseRequest(Of Types.RadioStation)

        Public Sub New(ByVal station As Uri, ByVal isoLanguage As String)
            AddParam("station", station.ToString)
            AddLangParam(isoLanguage)
        End Sub

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "radio.tune"
            End Get
        End Property

        Protected Overrides ReadOnly Property RequiresSession As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides ReadOnly Property IsWriteRequest As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Sub ParseResult(ByVal lfm As XElement)
            m_result = New Types.RadioStation(lfm.<station>.<type>.Value, lfm.<station>.<name>.Value, lfm.<station>.<url>.Value)
        End Sub

    End Class

End Namespace
