Namespace API20.Radio

    ''' <summary>
    ''' radio.getPlaylist: the next tracks of the session's tuned station, as an xspf playlist.
    ''' </summary>
    Public Class RadioGetPlaylist
        Inherits Base.BaseRequest(Of Types.RadioPlaylist20)

        ''' <summary>
        ''' Each flag is sent as the text "1" or "0".
        ''' </summary>
        Public Sub New(ByVal discovery As Boolean, ByVal rtp As Boolean)
            AddParam("discovery", If(discovery, "1", "0"))
            AddParam("rtp", If(rtp, "1", "0"))
        End Sub

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "radio.getPlaylist"
            End Get
        End Property

        ''' <summary>
        ''' The class derives from BaseRequest directly rather than from BaseWriteRequest, so it has
        ''' to ask for the session itself. IsWriteRequest keeps BaseRequest's value.
        ''' </summary>
        Protected Overrides ReadOnly Property RequiresSession As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' The playlist child is matched by local name only, so its XML namespace doesn't matter.
        ''' First throws when there is none. The XSPF tracks are passed to the result together with
        ''' m_session.
        ''' </summary>
        Protected Overrides Sub ParseResult(ByVal lfm As XElement)
            Dim xPlaylist As XElement = lfm.Elements.First(Function(x) x.Name.LocalName = "playlist")
            m_result = New Types.RadioPlaylist20(m_session, Types.PlaylistTrack.ReadXspf(xPlaylist))
        End Sub

    End Class

End Namespace
