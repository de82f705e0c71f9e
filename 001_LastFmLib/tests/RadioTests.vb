Imports System.Net
Imports LastFmLib.API10.TypeClasses
Imports LastFmLib.API20
Imports LastFmLib.API20.Types
Imports LastFmLib.General
Imports LastFmLib.General.LastFmMethods

<Collection("LastFmServer")>
Public Class RadioTests

    Public Sub New(ByVal server As ServerFixture)
    End Sub

    ''' <summary>
    ''' Reads the stream and checks it holds WAV audio.
    ''' </summary>
    Private Shared Sub AssertWavStream(ByVal resp As HttpWebResponse)
        ' ReadBytes returns fewer bytes when the stream ends early, so the last check proves audio
        ' data follows the header.
        Assert.NotNull(resp)
        Using resp
            Using sr As New BinaryReader(resp.GetResponseStream)
                Dim bHeader As Byte() = sr.ReadBytes(44)
                ' A WAV file starts with a 44-byte header. Bytes 0 to 3 must read "RIFF" and bytes
                ' 8 to 11 "WAVE"; the 4 bytes in between hold the size.
                Assert.Equal("RIFF", Text.Encoding.ASCII.GetString(bHeader, 0, 4))
                Assert.Equal("WAVE", Text.Encoding.ASCII.GetString(bHeader, 8, 4))
                Assert.True(sr.ReadBytes(1000).Length = 1000)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Client20TunesArtistStationAndStreams()
        Dim session As Session = New LastFmAuthMethods().GetMobileSession("bob", New MD5Hash("bob-pw"))
        Dim client As RadioClient20 = RadioClient20.Create(session)
        Dim changed As New List(Of PlaylistTrack)
        ' Each NextTrack raises TrackChanged once, and the handler records the tracks in the order
        ' they come.
        AddHandler client.TrackChanged, Sub(ByRef t As PlaylistTrack) changed.Add(t)

        ' Tuned with False, the test then fetches the playlist itself before taking any tracks.
        Assert.Equal("The Lantern Keepers Similar Artists", client.ChangeStation(StationUrlBuilder.GetArtistStation("The Lantern Keepers"), False).Name)
        Assert.True(client.FetchPlaylist())
        Dim first As PlaylistTrack = client.NextTrack()
        Assert.Equal("Harbour Lights", first.Title)
        Assert.Equal("The Lantern Keepers", first.Artist)
        Dim second As PlaylistTrack = client.NextTrack()
        Assert.Equal({first, second}, changed)
        ' CurrentTrack is the same object that NextTrack returned, not a copy.
        Assert.Same(second, client.Playlist.CurrentTrack)
        AssertWavStream(client.GetTrackStream())

        ' Tuning fetches the new playlist; discovery passes over Harbour Lights, which bob has played.
        client.DiscoveryMode = True
        client.ChangeStation(StationUrlBuilder.GetArtistStation("The Lantern Keepers"))
        Assert.Equal("Paper Boats", client.NextTrack().Title)
    End Sub

    <Fact>
    Public Sub Client20FetchesWithItsOwnAuthData()
        Dim client As RadioClient20 = RadioClient20.Create(New LastFmAuthMethods().GetMobileSession("carol", New MD5Hash("carol-pw")))
        Dim saved As AuthData = Settings20.AuthData
        ' The global AuthData is cleared only after Create. Tuning and fetching must then work
        ' with what the client already holds.
        Settings20.AuthData = Nothing
        Try
            Assert.NotNull(client.ChangeStation(StationUrlBuilder.GetGlobalTagStation("jazz")))
            Assert.Equal("Ben Okafor Trio", client.NextTrack().Artist)
        Finally
            Settings20.AuthData = saved
        End Try
    End Sub

    <Fact>
    Public Sub Client10LogsInTunesStreamsAndNamesTheTrack()
        Dim client As RadioClient = RadioClient.Create(New LastFmUser("carol", New MD5Hash("carol-pw")))
        Dim changed As New List(Of PlaylistTrack)
        AddHandler client.TrackChanged, Sub(ByRef t As PlaylistTrack) changed.Add(t)
        ' The API 1.0 client needs Login before a station can be changed.
        Assert.True(client.Login())
        Assert.Equal("jazz Tag Radio", client.ChangeStation(New StationUrl(StationUrlBuilder.GetGlobalTagStation("jazz"))).Name)
        Assert.True(client.FetchPlaylist())
        ' The jazz tag station's playlist holds five tracks in the seed data.
        Assert.Equal(5, client.Playlist.GetTrackList.Count)
        ' GetTrackStream steps to the first track itself.
        AssertWavStream(client.GetTrackStream())
        ' After GetTrackStream, CurrentTrack is the first track of the playlist.
        Dim track As PlaylistTrack = client.Playlist.CurrentTrack
        Assert.Equal("Ben Okafor Trio", track.Artist)
        Dim meta As MetaData = client.GetCurrentlyPlayingTrackMetaData()
        Assert.Equal(track.Title, meta.Track)
        Assert.Equal(track.Artist, meta.Artist)
        Dim second As PlaylistTrack = client.NextTrack()
        ' The step taken inside GetTrackStream raised TrackChanged too, so both tracks are
        ' recorded.
        Assert.Equal({track, second}, changed)

        client.ChangeStation(New StationUrl(StationUrlBuilder.GetArtistStation("Mira Sol")))
        ' After ChangeStation, GetTrackStream streams a track of the new station without an
        ' explicit FetchPlaylist.
        AssertWavStream(client.GetTrackStream())
        Assert.Equal("Mira Sol", client.Playlist.CurrentTrack.Artist)
    End Sub

    <Fact>
    Public Sub Client10LoginAndCreateFailures()
        Assert.False(RadioClient.Create(New LastFmUser("carol", New MD5Hash("wrong"))).Login())
        ' Create checks its user argument without a guard, so passing Nothing throws
        ' NullReferenceException.
        Assert.Throws(Of NullReferenceException)(Sub() RadioClient.Create(Nothing))
        ' A user whose password hash is Nothing is rejected with ArgumentException.
        Assert.Throws(Of ArgumentException)(Sub() RadioClient.Create(New LastFmUser("carol", Nothing)))
    End Sub

    <Fact>
    Public Sub NoStreamWhenNoStationWasTuned()
        Dim client As RadioClient = RadioClient.Create(New LastFmUser("carol", New MD5Hash("carol-pw")))
        Assert.True(client.Login())
        ' Without a tuned station there is nothing to fetch, so both clients answer False and
        ' Nothing rather than throw.
        Assert.False(client.FetchPlaylist())
        Assert.Null(client.GetTrackStream())
        Dim client20 As RadioClient20 = RadioClient20.Create(New LastFmAuthMethods().GetMobileSession("carol", New MD5Hash("carol-pw")))
        Assert.False(client20.FetchPlaylist())
        Assert.Null(client20.GetTrackStream())
    End Sub

    <Fact>
    Public Sub BuiltStationUrlsTuneTheirTracks()
        Dim radio As New LastFmRadioMethods
        radio.Session = New LastFmAuthMethods().GetMobileSession("alice", New MD5Hash("alice-pw"))

        radio.Tune(StationUrlBuilder.GetUserCollectionStation("alice"))
        Assert.Equal("Harbour Lights", radio.GetPlaylist().NextTrack.Title)
        radio.Tune(StationUrlBuilder.GetUserTagStation("bob", "late night"))
        Assert.Equal("Quiet Engines", radio.GetPlaylist().NextTrack.Artist)
        ' The loved-tracks station is checked right after a Love, so it must reflect writes made
        ' in the same run.
        Assert.True(New LastFmTrackMethods With {.Session = radio.Session}.Love("Mira Sol", "Satellites"))
        radio.Tune(StationUrlBuilder.GetUserLovedTracksStation("alice"))
        Assert.Equal("Satellites", radio.GetPlaylist().NextTrack.Title)
        Dim playlists As New LastFmPlaylistMethods With {.Session = radio.Session}
        Dim created As SimplePlaylist = playlists.Create("Radio", "")
        Assert.True(playlists.AddTrack(created.Id, "Quiet Engines", "Drift"))
        radio.Tune(StationUrlBuilder.GetUserPlaylistStation(created.Id, False))
        Assert.Equal("Drift", radio.GetPlaylist().NextTrack.Title)
        ' The tag contains a slash, which the built station URL must carry so that it tunes the
        ' right tag.
        Assert.True(New LastFmTrackMethods With {.Session = radio.Session}.AddTags("Mira Sol", "Ultraviolet", New List(Of String) From {"lo/fi"}))
        radio.Tune(StationUrlBuilder.GetUserTagStation("alice", "lo/fi"))
        Assert.Equal("Ultraviolet", radio.GetPlaylist().NextTrack.Title)

        Dim empty As New Radio.RadioTune(StationUrlBuilder.GetGlobalTagStation("polka"), "")
        empty.AuthData = Settings20.AuthData
        empty.Session = radio.Session
        empty.Start()
        ' A tag with no tracks in the seed data makes the tune fail with 20.
        Assert.Equal(20, empty.ErrorCode)

        Assert.Equal("lastfm://artist/Mira Sol/similar", StationUrlBuilder.GetArtistStation("Mira Sol").ToString)
        Assert.True(StationUrlBuilder.IsWellFormedLastfmUri(StationUrlBuilder.GetGlobalTagStation("jazz").ToString))
        ' IsWellFormedLastfmUri accepts only the lastfm scheme, and it returns False for Nothing
        ' rather than throwing.
        Assert.False(StationUrlBuilder.IsWellFormedLastfmUri("http://www.last.fm/listen/globaltags/jazz"))
        Assert.False(StationUrlBuilder.IsWellFormedLastfmUri(Nothing))
    End Sub

End Class
