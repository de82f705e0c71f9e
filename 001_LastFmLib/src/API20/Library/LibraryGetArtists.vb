Namespace API20.Library

    ''' <summary>
    ''' library.getArtists: the artists in a user's library.
    ''' </summary>
    Public Class LibraryGetArtists
        Inherits LibraryListRequest(Of Types.ArtistInfo)

        Public Sub New(ByVal user As String, ByVal page As Integer, ByVal limit As Integer)
            MyBase.New("library.getArtists", "artist", user, page, limit, Function(x) New Types.ArtistInfo(x))
        End Sub

    End Class

End Namespace
