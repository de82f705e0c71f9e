Namespace API20.Playlists

    ''' <summary>
    ''' playlist.addTrack: adds a track to one of the session's user's playlists.
    ''' </summary>
    Public Class PlaylistAddTrack
        Inherits Base.BaseWriteRequest

        ''' <summary>
        ''' The id is sent under "playlistID" and the title under "track". The session key and
        ''' signing come from BaseWriteRequest.
        ''' </summary>
        Public Sub New(ByVal playlistId As Integer, ByVal artist As String, ByVal title As String)
            AddParam("playlistID", playlistId)
            AddParam("artist", artist)
            AddParam("track", title)
        End Sub

        ''' <summary>
        ''' Delegating keeps the three parameters in one place. Only the track's Artist and Title
        ''' are used.
        ''' </summary>
        Public Sub New(ByVal playlistId As Integer, ByVal track As Types.Track)
            Me.New(playlistId, track.Artist, track.Title)
        End Sub

        ''' <summary>
        ''' Needed because the parameterless base constructor leaves the method name as Nothing.
        ''' </summary>
        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "playlist.addTrack"
            End Get
        End Property

    End Class

End Namespace
