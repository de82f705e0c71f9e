Namespace API20.Library

    ''' <summary>
    ''' library.getArtists: the artists in a user's library.
    ''' </summary>
    Public Class LibraryGetArtists
        Inherits LibraryListRequest(Of Types.ArtistInfo)

        Public Sub New(ByVal user As String, ByVal page As Integer, ByVal limit As Integer)
            MyBase.New(user, page, limit, Function(x) New Types.ArtistInfo(x))
        End Sub

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "library.getArtists"
            End Get
        End Property

    End Class

End Namespace
