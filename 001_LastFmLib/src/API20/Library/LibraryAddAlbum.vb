Namespace API20.Library

    ''' <summary>
    ''' library.addAlbum: adds an album to the session's user's library.
    ''' </summary>
    Public Class LibraryAddAlbum
        Inherits Base.BaseWriteRequest

        Public Sub New(ByVal artist As String, ByVal album As String)
            AddParam("artist", artist)
            AddParam("album", album)
        End Sub

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "library.addAlbum"
            End Get
        End Property

    End Class

End Namespace
