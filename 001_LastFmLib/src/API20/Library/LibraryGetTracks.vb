Namespace API20.Library

    ''' <summary>
    ''' library.getTracks: the tracks in a user's library.
    ''' </summary>
    Public Class LibraryGetTracks
        Inherits LibraryListRequest(Of Types.Track)

        Public Sub New(ByVal user As String, ByVal page As Integer, ByVal limit As Integer)
            MyBase.New("library.getTracks", "track", user, page, limit, Function(x) New Types.Track(x))
        End Sub

    End Class

End Namespace
