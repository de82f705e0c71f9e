Imports LastFmLib.API20.modEnums
Imports LastFmLib.API20.Types
Imports LastFmLib.API20.Base


Namespace General.LastFmMethods

    ''' <summary>
    ''' Same order as the album wrapper: build, apply the shared settings, attach m_session, Start,
    ''' read Result. Each method runs exactly one request.
    ''' </summary>
    Public Class LastFmArtistMethods

        Inherits LastFmMethodsBase

#Region "ArtistAddTags"
        ''' <summary>
        ''' 	Tag an artist with one or more user supplied tags.
        ''' 
        '''     You can only tag albums by users that have a valid lastfm session key.
        ''' </summary>
        Public Function AddTags(ByVal artist As String, ByVal tags As List(Of String)) As Boolean

            ' The tags list is passed as given; nothing here checks for an empty list or Nothing.
            Dim request As New API20.Artist.ArtistAddTags(artist, tags)
            SetVariablesForRequest(request)

            request.Session = m_session
            request.Start()

            Return request.Result

        End Function
#End Region

#Region "ArtistGetEvents"
        Public Function GetEvents(ByVal artist As String) As List(Of MusicEvent)

            Dim request As New API20.Artist.ArtistGetEvents(artist)
            SetVariablesForRequest(request)

            request.Session = m_session
            request.Start()

            Return request.Result

        End Function

#End Region

#Region "ArtistGetImages"
        ''' <summary>
        ''' 	Ge the user provided and user approved images for a specific artist 
        ''' </summary>
        Public Function GetImages(ByVal artist As String, Optional ByVal page As Integer = 1, Optional ByVal limit As Integer = 0) As ArtistImagesResult

            ' page defaults to 1 here while Search defaults to 0. Both values are passed through
            ' unchanged.
            Dim request As New API20.Artist.ArtistGetImages(artist, page, limit)
            SetVariablesForRequest(request)

            request.Session = m_session
            request.Start()

            Return request.Result

        End Function
#End Region

#Region "ArtistGetInfo"
        ''' <summary>
        ''' 	Get the metadata for an artist. Includes biography, truncated at 300 characters.
        ''' </summary>
        Public Function GetInfo(ByVal artist As String, Optional ByVal lang As String = "") As ArtistInfo

            ' Unlike the album wrapper, the two GetInfo overloads share no helper. A change to the
            ' call order must be made in both.
            Dim request As New API20.Artist.ArtistGetInfo(artist, lang)
            SetVariablesForRequest(request)

            request.Session = m_session
            request.Start()

            Return request.Result

        End Function

        ''' <summary>
        ''' 	Get the metadata for an artist. Includes biography, truncated at 300 characters.
        ''' </summary>
        Public Function GetInfo(ByVal mbid As Guid, Optional ByVal lang As String = "") As ArtistInfo

            ' Lookup by mbid rather than by name. Otherwise the steps are the same as the name
            ' overload above.
            Dim request As New API20.Artist.ArtistGetInfo(mbid, lang)
            SetVariablesForRequest(request)

            request.Session = m_session
            request.Start()

            Return request.Result

        End Function
#End Region

#Region "ArtistGetShouts"
        ''' <summary>
        ''' 	Get shouts for this artist. Also available as an rss feed.
        ''' </summary>
        Public Function GetShouts(ByVal artist As String) As ShoutsResult

            ' Always asks for page 1 with limit 0, so callers cannot page through shouts with this
            ' method.
            Dim request As New API20.Artist.ArtistGetShouts(artist, 1, 0)
            SetVariablesForRequest(request)

            request.Session = m_session
            request.Start()

            Return request.Result

        End Function
#End Region

#Region "ArtistGetSimilar"
        ''' <summary>
        ''' 	Get all the artists similar to this artist
        ''' </summary>
        Public Function GetSimilar(ByVal artist As String) As List(Of ArtistInfo)

            ' The second argument is fixed at 0; this wrapper gives callers no way to pass another
            ' value.
            Dim request As New API20.Artist.ArtistGetSimilar(artist, 0)
            SetVariablesForRequest(request)

            request.Session = m_session
            request.Start()

            Return request.Result

        End Function
#End Region

#Region "ArtistGetTags"
        ''' <summary>
        ''' 	Get the tags applied by an individual user to an artist on Last.fm. To retrieve the list of top tags applied to an artist by all users use artist.getTopTags.
        ''' </summary>
        Public Function GetTags(ByVal artist As String) As List(Of TagInfo)

            ' Per the summary, this returns one user's tags for the artist, not the overall top
            ' tags; GetTopTags gives those.
            Dim request As New API20.Artist.ArtistGetTags(artist)
            SetVariablesForRequest(request)

            request.Session = m_session
            request.Start()

            Return request.Result

        End Function
#End Region

#Region "ArtistGetTopAlbums"
        ''' <summary>
        ''' 	Get the top albums for an artist on Last.fm, ordered by popularity.
        ''' </summary>
        Public Function GetTopAlbums(ByVal artist As String) As List(Of AlbumInfo)

            Dim request As New API20.Artist.ArtistGetTopAlbums(artist)
            SetVariablesForRequest(request)

            request.Session = m_session
            request.Start()

            Return request.Result

        End Function
#End Region

#Region "ArtistGetTopFans"
        ''' <summary>
        ''' 	Get the top fans for an artist on Last.fm, based on listening data.
        ''' 
        '''     Not all artists will have this available.
        ''' </summary>
        Public Function GetTopFans(ByVal artist As String) As List(Of TopFan)

            Dim request As New API20.Artist.ArtistGetTopFans(artist)
            SetVariablesForRequest(request)

            request.Session = m_session
            request.Start()

            Return request.Result

        End Function
#End Region

#Region "ArtistGetTopTags"
        ''' <summary>
        ''' 	Get the top tags for an artist on Last.fm, ordered by popularity.
        ''' </summary>
        Public Function GetTopTags(ByVal artist As String) As RankingList(Of TagInfo)

            ' Returns a RankingList, while the other list calls return a plain List.
            Dim request As New API20.Artist.ArtistGetTopTags(artist)
            SetVariablesForRequest(request)

            request.Session = m_session
            request.Start()

            Return request.Result

        End Function
#End Region

#Region "ArtistGetTopTracks"
        ''' <summary>
        ''' 	Get the top tracks by an artist on Last.fm, ordered by popularity
        ''' </summary>
        Public Function GetTopTracks(ByVal artist As String) As List(Of Track)

            Dim request As New API20.Artist.ArtistGetTopTracks(artist)
            SetVariablesForRequest(request)

            request.Session = m_session
            request.Start()

            Return request.Result

        End Function
#End Region

#Region "ArtistRemoveTag"
        ''' <summary>
        ''' 	Remove a user's tag from an artist.
        ''' </summary>
        Public Function RemoveTag(ByVal artist As String, ByVal tag As String) As Boolean

            Dim request As New API20.Artist.ArtistRemoveTag(artist, tag)
            SetVariablesForRequest(request)

            request.Session = m_session
            request.Start()

            Return request.Result

        End Function
#End Region

#Region "ArtistSearch"
        ''' <summary>
        ''' 	Search for an artist by name. Returns artist matches sorted by relevance.
        ''' </summary>
        Public Function Search(ByVal token As String, Optional ByVal page As Integer = 0, Optional ByVal limit As Integer = 0) As ArtistSearchResult

            ' token is the search text. A page or limit of 0 is passed through unchanged.
            Dim request As New API20.Artist.ArtistSearch(token, page, limit)
            SetVariablesForRequest(request)

            request.Session = m_session

            request.Start()

            Return request.Result

        End Function
#End Region

#Region "ArtistShare"
        ''' <summary>
        ''' 	Share an artist with one or more Last.fm users or other friends.
        ''' </summary>
        Public Function Share(ByVal artist As String, ByVal recipients As List(Of String), Optional ByVal message As String = "")

            ' recipients and message are passed as given. The message defaults to empty, and
            ' nothing here checks for an empty recipient list.
            Dim request As New API20.Artist.ArtistShare(artist, recipients, message)
            SetVariablesForRequest(request)

            request.Session = m_session

            request.Start()

            Return request.Result

        End Function
#End Region

#Region "ArtistShout"
        ''' <summary>
        ''' 	Shout on an artist's Last.fm page.
        ''' 
        '''     You can only shout on item as a user that has a valid last.fm session key
        ''' </summary>
        Public Function Shout(ByVal artist As String, ByVal message As String) As Boolean

            Dim request As New API20.Artist.ArtistShout(artist, message)
            SetVariablesForRequest(request)

            ' Per the summary, shouting needs a valid session key. m_session is attached before
            ' Start so the request carries it.
            request.Session = m_session

            request.Start()

            Return request.Result

        End Function
#End Region

    End Class
End Namespace
