Imports LastFmLib.API10.WebRequests
Imports System.Net
Imports System.IO
Imports LastFmLib.API10
Imports LastFmLib.API10.TypeClasses
Imports LastFmLib.API10.Radio
Imports LastFmLib.API10.SupportClasses
Imports System.ComponentModel

Namespace General
''' <summary>
''' Provides a client for the Last.fm internet radio.
''' </summary>
''' <remarks></remarks>
Public Class RadioClient

    Public Event ProgressChanged(ByRef progress As Single)
    Public Event PlayedTimeChanged(ByRef time As Integer)
    Public Event TrackPlayed(ByRef t As LastFmLib.API20.Types.PlaylistTrack)
    Public Event TrackChanged(ByRef t As LastFmLib.API20.Types.PlaylistTrack)

    Private m_user As LastFmUser
    Private m_hsres As HandshakeResult
    Private WithEvents m_playlist As RadioPlaylist
    Private m_currentStation As Station
    Private WithEvents wc As New WebClient
    Private m_scrobblePoint As Integer
    Private m_scrobblingEnabled As Boolean

    ReadOnly Property Playlist As RadioPlaylist
        Get
            Return m_playlist
        End Get
    End Property

    ReadOnly Property CurrentStation As Station
        Get
            Return m_currentStation
        End Get
    End Property

    ReadOnly Property HandshakeResult As HandshakeResult
        Get
            Return m_hsres
        End Get
    End Property

    ''' <summary>
    ''' Contains the time in seconds in which the current track should be scrobbled.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property ScrobblePoint As Integer
        Get
            Return m_scrobblePoint
        End Get
        Set(value As Integer)
            m_scrobblePoint = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether scrobbling is enabled on track change.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property ScrobblingEnabled As Boolean
        Get
            Return m_scrobblingEnabled
        End Get
        Set(value As Boolean)
            m_scrobblingEnabled = value
        End Set
    End Property

    ReadOnly Property User As LastFmUser
        Get
            Return m_user
        End Get
    End Property

    ''' <summary>
    ''' Private so that instances come only from Create, which checks the user first.
    ''' </summary>
    Private Sub New(ByVal user As LastFmUser)
        m_user = user
    End Sub

    ''' <summary>
    ''' Logs in the user.
    ''' </summary>
    ''' <returns>True if login was successful, False otherwise.</returns>
    ''' <remarks></remarks>
    Function Login() As Boolean
        Dim hreq As New Handshake(m_user)
        hreq.Start()
        ' The HandshakeResult is stored only on success, so a failed login keeps any earlier
        ' result.
        If hreq.succeeded Then
            m_hsres = hreq.Result
            Return True 'login successful
        Else
            Return False 'login failed
        End If
    End Function

    Function ChangeStation(ByVal url As StationUrl, Optional ByVal autoFetchPlaylist As Boolean = True) As Station
        ' The station is tuned with the user's API 1.0 session id. On failure this returns Nothing
        ' and CurrentStation keeps its previous value.
        Dim request As New ChangeStationRequest(m_user.Api10SessionId, url)
        request.Start()
        If request.succeeded Then
            m_currentStation = request.Station
            If autoFetchPlaylist Then FetchPlaylist()
            Return request.Station
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Creates a new instance of the RadioClient class in order to interact with the Last.fm internet radio service if the provided user argument contains valid session information (SessionId).
    ''' </summary>
    ''' <param name="user">A LastFmUser object that contains a valid SessionId and is intended to tune to the last.fm internet radio. </param>
    ''' <returns>An instance of the RadioClient class.</returns>
    ''' <remarks></remarks>
    Shared Function Create(ByVal user As LastFmUser) As RadioClient
        ' These checks let every later call read m_user.Api10SessionId without testing the user
        ' for Nothing.
        If IsNothing(user) Then Throw New NullReferenceException
        If Not user.HasApi10AuthData Then Throw New ArgumentException("User has to have api 1.0 auth data!", "user")
        Return New RadioClient(user)
    End Function

    ''' <summary>
    ''' Fetches a playlist from Last.fm for the user that was provited at object creation to play from.
    ''' </summary>
    ''' <returns>True if playlist has been successfully fetched, False otherwise.</returns>
    ''' <remarks></remarks>
    Function FetchPlaylist() As Boolean
        ' Each call builds a new playlist, which drops the previous one and its position.
        m_playlist = New RadioPlaylist(m_user.Api10SessionId)
        m_playlist.Init()
        ' Success means the new playlist still has content after Init. An empty fetch returns
        ' False but leaves the playlist object in place.
        Return Not m_playlist.IsOutOfContent
    End Function

    ''' <summary>
    ''' Returns the HttpWebResponse of the current track's stream. In case of failure it returns Nothing.
    ''' </summary>
    ''' <returns>The HttpWebResponse of the current track's stream or Nothing in case of a failure.</returns>
    ''' <remarks></remarks>
    Function GetTrackStream() As HttpWebResponse
        ' Precondition: FetchPlaylist or NextTrack must have run, since m_playlist is read here
        ' before anything could create it. If no track is current and tracks exist, one step
        ' forward makes a current track.
        If m_playlist.CurrentTrack Is Nothing And m_playlist.GetTrackList.Count > 0 Then Me.NextTrack()
        If m_playlist.CurrentTrack Is Nothing Then Return Nothing

        Dim loc As Uri = m_playlist.CurrentTrack.DefaultStreamLocation
        Dim req As HttpWebRequest = HttpWebRequest.CreateDefault(loc)
        ' The stream request carries the session as a cookie, built from the hex form of the API
        ' 1.0 session id.
        req.Headers.Add("Cookie", "session=" & m_user.Api10SessionId.HexString)
        req.UserAgent = "Last.fm Client 1.5.1.30182 (Windows)"
        ' Each stream uses its own connection, which is not kept open for reuse.
        req.KeepAlive = False
        req.SendChunked = False

        Dim resp As HttpWebResponse
        Try
            ' Only a WebException becomes Nothing; any other exception reaches the caller. The
            ' caller owns the returned response and must close it to release the connection.
            resp = CType(req.GetResponse, HttpWebResponse)
        Catch ex As WebException
            If Not ex.Response Is Nothing Then ex.Response.Close()
            Return Nothing
        End Try

        Return resp
    End Function

    ''' <summary>
    ''' Returns the next track in the playlist or Nothing in case of a failure.
    ''' </summary>
    ''' <returns>Returns the PlaylistTrack object of the next track in the current playlist or Nothing in case of a failure.</returns>
    ''' <remarks></remarks>
    Function NextTrack() As LastFmLib.API20.Types.PlaylistTrack
        ' A playlist is fetched lazily on first use. The object exists even when the fetch found
        ' no content, so nextTrack is still called on it.
        If m_playlist Is Nothing Then FetchPlaylist()
        Return m_playlist.NextTrack
    End Function


    ''' <summary>
    ''' Gets the TrackMetaData of the current track.
    ''' </summary>
    ''' <remarks></remarks>
    Function GetCurrentlyPlayingTrackMetaData() As MetaData
        ' The metadata is requested with the session only and does not depend on the local
        ' playlist. It returns Nothing on failure.
        Dim request As New RadioMetaDataRequest(m_user.Api10SessionId)
        request.Start()
        If request.succeeded Then
            Return request.MetaData
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Forwards the playlist's TrackChanged to this client's subscribers, passing the same track
    ''' variable by reference.
    ''' </summary>
    Sub Playlist_TrackChanged(ByRef track As LastFmLib.API20.Types.PlaylistTrack) Handles m_playlist.TrackChanged
        RaiseEvent TrackChanged(track)
    End Sub

End Class

''' <summary>
''' This class provides a LastFmRadio client for API 2.0 within this library. By default it will try to authenticate with the current active last.fm session.
''' </summary>
''' <remarks></remarks>
Public Class RadioClient20

    Public Event ProgressChanged(ByRef progress As Single)
    Public Event PlayedTimeChanged(ByRef time As Integer)
    Public Event TrackPlayed(ByRef t As LastFmLib.API20.Types.PlaylistTrack)
    Public Event TrackChanged(ByRef t As LastFmLib.API20.Types.PlaylistTrack)

    Private m_session As LastFmLib.API20.Types.Session
    Private WithEvents m_playlist As LastFmLib.API20.Types.RadioPlaylist20
    Private m_currentStation As LastFmLib.API20.Types.RadioStation
    Private m_discovery As Boolean
    Private m_auth As LastFmLib.API20.Types.AuthData
    Private WithEvents wc As WebClient
    Private m_scrobblingEnabled As Boolean
    Private m_scrobblePoint As Integer

    ''' <summary>
    ''' Contains the auth data that should be used to play tracks.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property AuthData As API20.Types.AuthData
        Get
            Return m_auth
        End Get
        Set(value As API20.Types.AuthData)
            m_auth = value
        End Set
    End Property

    ''' <summary>
    ''' Indicates whether the discovery mode is activated when fetching play lists.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property DiscoveryMode As Boolean
        Get
            Return m_discovery
        End Get
        Set(value As Boolean)
            m_discovery = value
        End Set
    End Property

    ''' <summary>
    ''' Contains the session that will be used to play tracks.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Session As API20.Types.Session
        Get
            Return m_session
        End Get
        Set(value As API20.Types.Session)
            m_session = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the playlist of this RadioClient20.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property Playlist As API20.Types.RadioPlaylist20
        Get
            Return m_playlist
        End Get
    End Property

    ''' <summary>
    ''' Returns the current tuned station of this RadioClient20.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property CurrentStation As API20.Types.RadioStation
        Get
            Return m_currentStation
        End Get
    End Property

    ''' <summary>
    ''' Gets the time point in which a track should be marked as scrobbled.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property ScrobblePoint As Integer
        Get
            Return m_scrobblePoint
        End Get
        Set(value As Integer)
            m_scrobblePoint = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether scrobbling is enabled when a track change happens.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property ScrobblingEnabled As Boolean
        Get
            Return m_scrobblingEnabled
        End Get
        Set(value As Boolean)
            m_scrobblingEnabled = value
        End Set
    End Property


    Private Sub New(Optional ByVal session As LastFmLib.API20.Types.Session = Nothing)
        ' The defaults come from the current session and auth data in Settings20.
        m_session = API20.Settings20.SessionManager.CurrentSession
        m_auth = API20.Settings20.AuthData
        wc = New WebClient
        ' A session passed in is applied last, so it replaces the default.
        If Not session Is Nothing Then m_session = session
    End Sub

    ''' <summary>
    ''' Creates a new instance of the RadioClient20 class in order to interact with the Last.fm internet radio service.
    ''' </summary>
    ''' <param name="session">The session to be used with the radio client.</param>
    ''' <returns>An instance of the RadioClient20 class.</returns>
    ''' <remarks></remarks>
    Shared Function Create(ByVal session As LastFmLib.API20.Types.Session) As RadioClient20
        If IsNothing(session) Then Throw New NullReferenceException
        ' Create rejects Nothing, so the session given here always replaces the current-session
        ' default.
        Return New RadioClient20(session)
    End Function

    ''' <summary>
    ''' Tunes to a radio station. An URL of the radio station (path + file name) should be provided.
    ''' </summary>
    ''' <param name="url"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function ChangeStation(ByVal url As Uri, Optional ByVal autoFetchPlaylist As Boolean = True, Optional ByVal isoLanguage As String = "") As API20.Types.RadioStation
        Dim req As New LastFmLib.API20.Radio.RadioTune(url, isoLanguage)
        ' The tune request uses this client's AuthData and session. An empty isoLanguage is passed
        ' on unchanged.
        req.AuthData = Me.AuthData
        req.Session = m_session
        req.Start()
        If req.Succeeded Then
            ' CurrentStation changes only on success. A failed tune keeps the old station.
            m_currentStation = req.Result
            If autoFetchPlaylist Then FetchPlaylist()
            Return req.Result
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Fetches a playlist from Last.fm for the user that has been provided at object creation time to play from.
    ''' </summary>
    ''' <returns>True if playlist has been successfully fetched, False otherwise.</returns>
    ''' <remarks></remarks>
    Function FetchPlaylist() As Boolean
        ' Assigning the WithEvents field moves the TrackChanged handler below onto the new
        ' playlist and detaches it from the old one.
        m_playlist = New API20.Types.RadioPlaylist20(m_session, m_discovery, m_auth)
        m_playlist.Init()
        Return Not m_playlist.IsOutOfContent
    End Function

    ''' <summary>
    ''' Returns the HttpWebResponse of the current track's stream. In case of failure it returns Nothing.
    ''' </summary>
    ''' <returns>The HttpWebResponse of the current track's stream or Nothing in case of a failure.</returns>
    ''' <remarks></remarks>
    Function GetTrackStream() As HttpWebResponse
        ' Precondition: m_playlist must already exist. The method advances only while the playlist
        ' reports content left.
        If m_playlist.CurrentTrack Is Nothing And Not m_playlist.IsOutOfContent Then Me.NextTrack()
        If m_playlist.CurrentTrack Is Nothing Then Return Nothing

        Dim loc As Uri = m_playlist.CurrentTrack.DefaultStreamLocation
        Dim req As HttpWebRequest = HttpWebRequest.CreateDefault(loc)
        ' Unlike the API 1.0 client, no session cookie or user agent is added; the stream location
        ' is requested as given.
        req.KeepAlive = False
        req.SendChunked = False

        Dim resp As HttpWebResponse
        Try
            resp = CType(req.GetResponse, HttpWebResponse)
        Catch ex As WebException
            If Not ex.Response Is Nothing Then ex.Response.Close()
            Return Nothing
        End Try

        Return resp
    End Function

    ''' <summary>
    ''' Returns the next track in the playlist or Nothing in case of a failure.
    ''' </summary>
    ''' <returns>Returns the PlaylistTrack object of the next track in the current playlist or Nothing in case of a failure.</returns>
    ''' <remarks></remarks>
    Function NextTrack() As LastFmLib.API20.Types.PlaylistTrack
        If m_playlist Is Nothing Then FetchPlaylist()
        Return m_playlist.NextTrack
    End Function

    ''' <summary>
    ''' Forwards the playlist's TrackChanged to this client's subscribers, passing the same track
    ''' variable by reference.
    ''' </summary>
    Sub Playlist_TrackChanged(ByRef track As LastFmLib.API20.Types.PlaylistTrack) Handles m_playlist.TrackChanged
        RaiseEvent TrackChanged(track)
    End Sub

End Class
End Namespace
