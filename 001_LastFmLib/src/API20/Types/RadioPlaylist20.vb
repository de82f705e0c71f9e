Namespace API20.Types

    ''' <summary>
    ''' A playlist of the tuned radio station of a session (radio.getPlaylist).
    ''' </summary>
    Public Class RadioPlaylist20
        Inherits RadioPlaylistBase

        Private m_session As Session

        Public Sub New(ByVal session As Session)
            m_session = session
        End Sub

        Friend Sub New(ByVal session As Session, ByVal tracks As List(Of PlaylistTrack))
            m_session = session
            SetTracks(tracks)
        End Sub

        ''' <summary>
        ''' Fetches a playlist of the session's station with Settings20.AuthData, discovery and rtp on.
        ''' </summary>
        Public Overrides Sub Init()
            Dim request As New Radio.RadioGetPlaylist(True, True)
            request.AuthData = Settings20.AuthData
            request.Session = m_session
            request.Start()
            SetTracks(If(request.Succeeded, request.Result.m_tracks, New List(Of PlaylistTrack)))
        End Sub

    End Class

End Namespace
