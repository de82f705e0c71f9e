Namespace API20.Library

    ''' <summary>
    ''' library.addArtist: adds an artist to the session's user's library.
    ''' </summary>
    Public Class LibraryAddArtist
        Inherits Base.BaseWriteRequest

        Public Sub New(ByVal artist As String)
            AddParam("artist", artist)
        End Sub

        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "library.addArtist"
            End Get
        End Property

    End Class

End Namespace
