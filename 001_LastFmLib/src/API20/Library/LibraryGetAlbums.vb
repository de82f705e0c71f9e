Namespace API20.Library

    ''' <summary>
    ''' library.getAlbums: the albums in a user's library.
    ''' </summary>
    Public Class LibraryGetAlbums
        Inherits LibraryListRequest(Of Types.AlbumInfo)

        Public Sub New(ByVal user As String, ByVal page As Integer, ByVal limit As Integer)
            MyBase.New("library.getAlbums", "album", user, page, limit, Function(x) New Types.AlbumInfo(x))
        End Sub

    End Class

End Namespace
