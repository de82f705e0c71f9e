Namespace API20.Library

    ''' <summary>
    ''' library.getTracks: the tracks in a user's library.
    ''' </summary>
    Public Class LibraryGetTracks
        Inherits LibraryListRequest(Of Types.Track)

        Public Sub New(ByVal user As String, ByVal page As Integer, ByVal limit As Integer)
            MyBase.New(user, page, limit, Function(x) New Types.Track(x))
        End Sub

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "library.getTracks"
            End Get
        End Property

    End Class

End Namespace
