Namespace API20.Library

    ''' <summary>
    ''' library.addTrack: adds a track to the session's user's library.
    ''' </summary>
    Public Class LibraryAddTrack
        Inherits Base.BaseWriteRequest

        ''' <summary>
        ''' The title is sent under the parameter name "track". The session key and signing come
        ''' from BaseWriteRequest, so this constructor adds only the call's own parameters.
        ''' </summary>
        Public Sub New(ByVal artist As String, ByVal title As String)
            AddParam("artist", artist)
            AddParam("track", title)
        End Sub

        ''' <summary>
        ''' Only Artist and Title of the track are sent; its other fields are ignored.
        ''' </summary>
        Public Sub New(ByVal track As Types.Track)
            Me.New(track.Artist, track.Title)
        End Sub

        ''' <summary>
        ''' Overridden because the parameterless base constructor passes Nothing as the method name.
        ''' </summary>
        Protected Overrides ReadOnly Property MethodName As String
            Get
                Return "library.addTrack"
            End Get
        End Property

    End Class

End Namespace
