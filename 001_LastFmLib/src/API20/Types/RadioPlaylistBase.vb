Namespace API20.Types

    ''' <summary>
    ''' The tracks of one fetched radio playlist and the position in them; Init fetches them (API
    ''' 2.0 in RadioPlaylist20, API 1.0 in API10.Radio.RadioPlaylist).
    ''' </summary>
    Public MustInherit Class RadioPlaylistBase

        ''' <summary>
        ''' Raised by NextTrack with the track it moved to.
        ''' </summary>
        Public Event TrackChanged(ByRef track As PlaylistTrack)

        Protected m_tracks As New List(Of PlaylistTrack)
        Protected m_index As Integer = -1

        ''' <summary>
        ''' Fetches the playlist; after a failure it is empty. No track is current until NextTrack.
        ''' </summary>
        Public MustOverride Sub Init()

        Public Function GetTrackList() As IList(Of PlaylistTrack)
            Return m_tracks.AsReadOnly
        End Function

        ''' <summary>
        ''' The track NextTrack moved to last, Nothing before the first.
        ''' </summary>
        Public ReadOnly Property CurrentTrack() As PlaylistTrack
            Get
                If m_index < 0 Then Return Nothing
                Return m_tracks(m_index)
            End Get
        End Property

        ''' <summary>
        ''' True when no track follows the current one.
        ''' </summary>
        Public ReadOnly Property IsOutOfContent() As Boolean
            Get
                Return m_index + 1 >= m_tracks.Count
            End Get
        End Property

        ''' <summary>
        ''' Moves to the next track and returns it; Nothing when the playlist is out of content.
        ''' </summary>
        Public Function NextTrack() As PlaylistTrack
            If IsOutOfContent Then Return Nothing
            m_index += 1
            Dim track As PlaylistTrack = m_tracks(m_index)
            RaiseEvent TrackChanged(track)
            Return track
        End Function

        Protected Sub SetTracks(ByVal tracks As List(Of PlaylistTrack))
            m_tracks = tracks
            m_index = -1
        End Sub

    End Class

End Namespace
