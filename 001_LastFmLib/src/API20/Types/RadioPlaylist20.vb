Namespace API20.Types

    ''' <summary>
    ''' A playlist of the tuned radio station of a session (radio.getPlaylist).
    ''' </summary>
    Public Class RadioPlaylist20
        Inherits RadioPlaylistBase

        Private m_session As Session
        Private m_discovery As Boolean = True
        Private m_auth As AuthData

        Public Sub New(ByVal session As Session, Optional ByVal discovery As Boolean = True, Optional ByVal auth As AuthData = Nothing)
            m_session = session
            m_discovery = discovery
            m_auth = auth
        End Sub

        Friend Sub New(ByVal session As Session, ByVal tracks As List(Of PlaylistTrack))
            m_session = session
            SetTracks(tracks)
        End Sub

        ''' <summary>
        ''' Fetches a playlist of the session's station with rtp on, and the auth data (else Settings20.AuthData)
        ''' and discovery (on by default) as given to New.
        ''' </summary>
        Public Overrides Sub Init()
            Dim request As New Radio.RadioGetPlaylist(m_discovery, True)
            request.AuthData = If(m_auth, Settings20.AuthData)
            request.Session = m_session
            request.Start()
            SetTracks(If(request.Succeeded, request.Result.m_tracks, New List(Of PlaylistTrack)))
        End Sub

    End Class

End Namespace
