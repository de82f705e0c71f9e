Namespace General
''' <summary>
''' MustInherit with only Shared members, so it is never instantiated.
''' </summary>
Public MustInherit Class StationUrlBuilder

    ''' <summary>
    ''' Gets a Global Tag stationUrl
    ''' </summary>
    ''' <param name="tagname"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Function GetGlobalTagStation(ByVal tagname As String) As Uri
        ' Each name is escaped as one path segment, so a slash, question mark or hash sign in it
        ' stays part of the name.
        Return New Uri("lastfm://globaltags/" & Uri.EscapeDataString(tagname))
    End Function

    ''' <summary>
    ''' Gets an artist stationUrl
    ''' </summary>
    ''' <param name="[artist]">The artist</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Function GetArtistStation(ByVal artist As String) As Uri
        Return New Uri("lastfm://artist/" & Uri.EscapeDataString(artist) & "/similar")
    End Function

    ''' <summary>
    ''' Gets a user collaction StationUrl
    ''' </summary>
    ''' <param name="[user]">The user</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Function GetUserCollectionStation(ByVal user As String) As Uri
        Return New Uri("lastfm://user/" & Uri.EscapeDataString(user) & "/personal")
    End Function

    ''' <summary>
    ''' Gets a user loved tracks StationUrl
    ''' </summary>
    ''' <param name="[user]">The user</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Function GetUserLovedTracksStation(ByVal user As String) As Uri
        Return New Uri("lastfm://user/" & Uri.EscapeDataString(user) & "/loved")
    End Function

    ''' <summary>
    ''' Gets a user playlist StationUrl
    ''' </summary>
    ''' <param name="playlistid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Function GetUserPlaylistStation(ByVal playlistid As Integer, Optional ByVal shuffle As Boolean = True)
        Return New Uri("lastfm://playlist/" & playlistid & If(shuffle, "/shuffle", ""))
    End Function

    ''' <summary>
    ''' Gets a StationUri
    ''' </summary>
    ''' <param name="user">The user</param>
    ''' <param name="tagname">The tag we want</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Function GetUserTagStation(ByVal user As String, ByVal tagname As String)
        Return New Uri("lastfm://usertags/" & Uri.EscapeDataString(user) & "/" & Uri.EscapeDataString(tagname))
    End Function

    ''' <summary>
    ''' Checks if the given URL is a valid Last.fm URL
    ''' </summary>
    ''' <param name="url">The URL</param>
    ''' <returns>True if is a last.fm URL, false otherwise</returns>
    ''' <remarks></remarks>
    Shared Function IsWellFormedLastfmUri(ByVal url As String) As Boolean
        ' Nothing and empty strings are rejected before StartsWith, which would throw on Nothing.
        If String.IsNullOrEmpty(url) Then Return False
        If url.StartsWith("lastfm://") Then Return True
        Return False
    End Function

End Class
End Namespace
