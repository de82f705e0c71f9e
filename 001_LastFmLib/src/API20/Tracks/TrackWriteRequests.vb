Namespace API20.Tracks

    ''' <summary>
    ''' A write call of the session user about one track, named by artist and title.
    ''' </summary>
    Public MustInherit Class TrackWriteRequest
        Inherits Base.BaseWriteRequest

        Protected Sub New(ByVal method As String, ByVal track As Types.Track)
            MyBase.New(method)
            AddParam("artist", track.Artist)
            AddParam("track", track.Title)
        End Sub

    End Class

    ''' <summary>
    ''' track.addTags: the session user tags a track (up to 10 tags).
    ''' </summary>
    Public Class TrackAddTags
        Inherits TrackWriteRequest

        Public Sub New(ByVal track As Types.Track, ByVal tags As List(Of String))
            MyBase.New("track.addTags", track)
            AddListParam("tags", tags)
        End Sub

    End Class

    ''' <summary>
    ''' track.removeTag: removes one of the session user's tags from a track.
    ''' </summary>
    Public Class TrackRemoveTag
        Inherits TrackWriteRequest

        Public Sub New(ByVal track As Types.Track, ByVal tag As String)
            MyBase.New("track.removeTag", track)
            AddParam("tag", tag)
        End Sub

    End Class

    ''' <summary>
    ''' track.ban: the track is never played again on the session user's radio.
    ''' </summary>
    Public Class TrackBan
        Inherits TrackWriteRequest

        Public Sub New(ByVal track As Types.Track)
            MyBase.New("track.ban", track)
        End Sub

    End Class

    ''' <summary>
    ''' track.love: the session user loves the track.
    ''' </summary>
    Public Class TrackLove
        Inherits TrackWriteRequest

        Public Sub New(ByVal track As Types.Track)
            MyBase.New("track.love", track)
        End Sub

    End Class

    ''' <summary>
    ''' track.share: the session user shares a track with users or e-mail addresses (up to 10).
    ''' </summary>
    Public Class TrackShare
        Inherits TrackWriteRequest

        Public Sub New(ByVal track As Types.Track, ByVal recipients As List(Of String), ByVal message As String)
            MyBase.New("track.share", track)
            AddListParam("recipient", recipients)
            AddParam("message", message)
        End Sub

    End Class

End Namespace
