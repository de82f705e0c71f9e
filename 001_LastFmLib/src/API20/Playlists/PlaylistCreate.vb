Namespace API20.Playlists

    ''' <summary>
    ''' playlist.create: a new, empty playlist of the session's user.
    ''' </summary>
    Public Class PlaylistCreate
        Inherits Base.BaseWriteRequest(Of Types.SimplePlaylist)

        Public Sub New(ByVal title As String, ByVal description As String)
            MyBase.New("playlist.create", Function(x) New Types.SimplePlaylist(x.<playlist>.First))
            AddParam("title", title)
            AddParam("description", description)
        End Sub

    End Class

End Namespace
