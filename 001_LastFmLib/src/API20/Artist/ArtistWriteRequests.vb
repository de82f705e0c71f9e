Namespace API20.Artist

    ''' <summary>
    ''' artist.addTags: the session user tags an artist (up to 10 tags).
    ''' </summary>
    Public Class ArtistAddTags
        Inherits Base.BaseWriteRequest

        Public Sub New(ByVal artist As String, ByVal tags As List(Of String))
            MyBase.New("artist.addTags")
            AddParam("artist", artist)
            AddListParam("tags", tags)
        End Sub

    End Class

    ''' <summary>
    ''' artist.removeTag: removes one of the session user's tags from an artist.
    ''' </summary>
    Public Class ArtistRemoveTag
        Inherits Base.BaseWriteRequest

        Public Sub New(ByVal artist As String, ByVal tag As String)
            MyBase.New("artist.removeTag")
            AddParam("artist", artist)
            AddParam("tag", tag)
        End Sub

    End Class

    ''' <summary>
    ''' artist.share: the session user shares an artist with users or e-mail addresses (up to 10).
    ''' </summary>
    Public Class ArtistShare
        Inherits Base.BaseWriteRequest

        Public Sub New(ByVal artist As String, ByVal recipients As List(Of String), ByVal message As String)
            MyBase.New("artist.share")
            AddParam("artist", artist)
            AddListParam("recipient", recipients)
            AddParam("message", message)
        End Sub

    End Class

    ''' <summary>
    ''' artist.shout: the session user shouts on an artist's page.
    ''' </summary>
    Public Class ArtistShout
        Inherits Base.BaseWriteRequest

        Public Sub New(ByVal artist As String, ByVal message As String)
            MyBase.New("artist.shout")
            AddParam("artist", artist)
            AddParam("message", message)
        End Sub

    End Class

End Namespace
