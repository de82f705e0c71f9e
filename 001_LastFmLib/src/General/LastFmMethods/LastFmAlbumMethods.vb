Imports LastFmLib.API20.Album
Imports LastFmLib.API20.modEnums
Imports LastFmLib.API20.Types
Imports LastFmLib.API20.Base


Namespace General.LastFmMethods

    ''' <summary>
    ''' One wrapper per album request. Every method keeps the same order: build the request, apply
    ''' the shared settings, attach m_session, call Start, then read Result. A new method should
    ''' keep that sequence.
    ''' </summary>
    Public Class LastFmAlbumMethods

        Inherits LastFmMethodsBase

#Region "AlbumAddTags"
        ''' <summary>
        ''' 	Tag an album using a list of user supplied tags.
        ''' 
        '''     You can only tag albums by users that have a valid lastfm session key.
        ''' </summary>
        Public Function AddTags(ByVal artist As String, ByVal album As String, ByVal tags As List(Of String)) As Boolean

            Dim request As New AlbumAddTags(artist, album, tags)
            SetVariablesForRequest(request)

            ' The session is assigned after SetVariablesForRequest and before Start, so the
            ' request holds it when it runs. Per the summary, tagging needs a user with a valid
            ' session key.
            request.Session = m_session
            request.Start()

            Return request.Result

        End Function
#End Region

#Region "AlbumGetInfo"
        ''' <summary>
        ''' 	Get the AlbumInfo for an artist on an album
        ''' </summary>
        Public Function GetInfo(ByVal artist As String, ByVal album As String, Optional ByVal alsoGetTrackList As Boolean = False, Optional ByVal lang As String = "") As AlbumInfo

            Dim request As New AlbumGetInfo(artist, album, alsoGetTrackList, lang)
            ' Both public overloads funnel into the private GetInfo, so the settings and session
            ' are applied in one place.
            Return GetInfo(request)

        End Function

        ''' <summary>
        ''' 	Get the AlbumInfo for an artist on an album
        ''' </summary>
        Public Function GetInfo(ByVal mbid As Guid, Optional ByVal alsoGetTrackList As Boolean = False, Optional ByVal lang As String = "") As AlbumInfo

            Dim request As New AlbumGetInfo(mbid, alsoGetTrackList, lang)
            Return GetInfo(request)

        End Function
        ''' <summary>
        ''' Shared tail of both GetInfo overloads. The request already carries either the artist and
        ''' album pair or the mbid.
        ''' </summary>
        Private Function GetInfo(ByVal request As AlbumGetInfo) As AlbumInfo

            SetVariablesForRequest(request)

            request.Session = m_session
            request.Start()

            Return request.Result

        End Function
#End Region

#Region "AlbumGetTags"
        ''' <summary>
        ''' 	Get the tags applied by an individual user to an album on Last.fm. To retrieve the list of top tags applied to an album by all users use album.getTopTags.
        ''' </summary>
        Public Function GetTags(ByVal artist As String, ByVal album As String)

            Dim request As New AlbumGetTags(artist, album)
            SetVariablesForRequest(request)

            request.Session = m_session
            request.Start()

            Return request.Result

        End Function

#End Region

#Region "AlbumRemoveTag"
        ''' <summary>
        ''' 	Remove a user's tag from an album.
        ''' </summary>
        Public Function RemoveTag(ByVal artist As String, ByVal album As String, ByVal tag As String) As Boolean

            Dim request As New AlbumRemoveTag(artist, album, tag)
            SetVariablesForRequest(request)

            request.Session = m_session
            request.Start()

            Return request.Result

        End Function
#End Region

#Region "AlbumSearch"
        ''' <summary>
        ''' 	Search for an album by name. Returns album matches sorted by relevance.
        ''' </summary>
        Public Function Search(ByVal album As String, Optional ByVal page As Integer = 0, Optional ByVal limit As Integer = 0) As AlbumSearchResult

            ' A page or limit of 0 is passed through unchanged; the request decides what 0 means.
            Dim request As New AlbumSearch(album, page, limit)
            SetVariablesForRequest(request)

            request.Session = m_session
            request.Start()

            Return request.Result

        End Function
#End Region

    End Class
End Namespace
