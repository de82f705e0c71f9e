''' <summary>
''' The event, geo, group, library, playlist and taste-o-meter calls of General.LastFmMethods, as a
''' library user makes them, against the stand-in's seeded events, groups and users' plays.
''' </summary>
<Collection("LastFmServer")>
Public Class SocialCallsTests

    ''' <summary>
    ''' The fixture is asked for only so that xUnit starts the server first. The tests reach it
    ''' through the shared settings, not through this instance.
    ''' </summary>
    Public Sub New(ByVal server As ServerFixture)
    End Sub

    ''' <summary>
    ''' Gives the wrapper the session of a seeded user (password: name & "-pw").
    ''' </summary>
    Private Shared Function SignIn(Of T As General.LastFmMethods.LastFmMethodsBase)(ByVal methods As T, ByVal user As String) As T
        ' A fresh auth wrapper gets a mobile session from the user name and the MD5 hash of name &
        ' "-pw". That session is set on the given wrapper, and the same wrapper is returned, typed
        ' as it came in, so calls can chain.
        methods.Session = New General.LastFmMethods.LastFmAuthMethods().GetMobileSession(user, New API20.Types.MD5Hash(user & "-pw"))
        Return methods
    End Function

    ''' <summary>
    ''' Keeps the order of the items, so the assertions that use it also check ordering.
    ''' </summary>
    Private Shared Function Names(ByVal items As IEnumerable(Of API20.Types.BaseInfo)) As String()
        Return items.Select(Function(i) i.Name).ToArray
    End Function

    <Fact>
    Public Sub EventAttendanceAndShoutsShowInLaterReads()
        Dim events = SignIn(New General.LastFmMethods.LastFmEventMethods, "alice")
        Dim info = events.GetInfo(1001)
        Assert.Equal("Harbour Lights Tour", info.Name)
        Assert.Equal({"The Lantern Keepers", "Mira Sol"}, info.Artists)
        Assert.Equal("The Lantern Keepers", info.Headliner)
        Assert.Equal("Columbiahalle", info.Venue)
        Assert.Equal(New Drawing.PointF(52.4862F, 13.3886F), info.GeoPoint)
        Assert.Equal(New Date(2027, 3, 13, 20, 0, 0), info.StartDate)
        ' The seeded attendance is 1. Attending raises it to 2, and switching to MaybeAttending
        ' brings it back to 1, so only firm attendance is counted.
        Assert.Equal(1, info.Attendance)
        Assert.Equal("Copenhagen", events.GetInfo(1004).City)

        Assert.True(events.Attend(1001, API20.modEnums.EventAttendanceStatus.Attending))
        Assert.Equal(2, events.GetInfo(1001).Attendance)
        Assert.True(events.Attend(1001, API20.modEnums.EventAttendanceStatus.MaybeAttending))
        Assert.Equal(1, events.GetInfo(1001).Attendance)

        ' After the shout the total is 2, and the new shout comes before the seeded one.
        Assert.True(events.Shout(1001, "Can't wait"))
        Dim shouts = events.GetShouts(1001)
        Assert.Equal(2, shouts.Total)
        Assert.Equal({"alice", "bob"}, shouts.Select(Function(s) s.Author))
        Assert.Equal("Can't wait", shouts(0).Body)
        ' An event without shouts gives an empty list, not Nothing.
        Assert.Empty(events.GetShouts(1002))

        ' Sharing succeeds when the recipients are a known user plus an e-mail address, and fails
        ' when the only recipient is an unknown user.
        Assert.True(events.Share(1001, New List(Of String) From {"bob", "friend@example.org"}, "Come along"))
        Assert.False(events.Share(1001, New List(Of String) From {"nobody"}))
    End Sub

    <Fact>
    Public Sub GeoFindsEventsByPlaceAndDistanceAndCountryCharts()
        Dim geo As New General.LastFmMethods.LastFmGeoMethods
        Assert.Equal({1001, 1002, 1003}, geo.GetEvents("Germany").Select(Function(e) e.Id))
        ' The lower-case place name still matches, so matching on a place ignores case.
        Assert.Equal({1005}, geo.GetEvents("london").Select(Function(e) e.Id))
        ' From Berlin's centre Potsdam is 27 km away, Hamburg 255 km, Copenhagen 355 km.
        Dim berlin As New Drawing.PointF(52.52F, 13.405F)
        ' The default distance lets in 27 km but not 255 km. A radius of 300 also admits the 255
        ' km event but still not the one at 355 km.
        Assert.Equal({1001, 1002}, geo.GetEvents(berlin).Select(Function(e) e.Id))
        Assert.Equal({1001, 1002, 1003}, geo.GetEvents(berlin, 300).Select(Function(e) e.Id))

        ' Counted from the plays of the country's users (Germany: alice).
        Dim top = geo.GetTopArtists("Germany")
        Assert.Equal({"The Lantern Keepers", "Mira Sol", "Quiet Engines"}, Names(top))
        ' Playcount is the sum of the country's users' plays, and Rank starts at 1.
        Assert.Equal(68, top(0).Playcount)
        Assert.Equal(1, top(0).Rank)
        Assert.Equal("Ben Okafor Trio", geo.GetTopArtists("Denmark")(0).Name)
        Dim tracks = geo.GetTopTracks("United Kingdom")
        Assert.Equal("Quiet Engines - Slow Machines", tracks(0).ToString)
        Assert.Equal(31, tracks(0).Playcount)
        ' A country with no users gives an empty chart.
        Assert.Empty(geo.GetTopTracks("Spain"))
    End Sub

    <Fact>
    Public Sub GroupChartsCountTheMembersPlaysOfTheWeek()
        Dim groups As New General.LastFmMethods.LastFmGroupMethods
        Assert.Equal({"alice", "bob", "carol"}, Names(groups.GetMembers("Night Owls")))
        Assert.Equal({"carol"}, Names(groups.GetMembers("Jazz Corner")))

        Dim charts = groups.GetWeeklyChartList("Night Owls")
        ' The chart list starts at a fixed first week, each range spans exactly seven days, and
        ' the last one ends within the past week.
        Assert.Equal(New Date(2020, 1, 5, 12, 0, 0), charts(0).From)
        Assert.Equal(charts(0).From.AddDays(7), charts(0).To)
        Assert.InRange(charts.Last.To, Date.UtcNow.AddDays(-7), Date.UtcNow)

        ' The latest chart counts all members; the first week's, before carol joined, alice's and bob's.
        Dim latest = groups.GetWeeklyArtistChart("Night Owls")
        Assert.Equal({"The Lantern Keepers", "Ben Okafor Trio", "Quiet Engines", "Mira Sol"}, Names(latest))
        Assert.Equal(74, latest(0).Playcount)
        Dim first = groups.GetWeeklyArtistChart("Night Owls", charts(0))
        Assert.Equal({"The Lantern Keepers", "Quiet Engines", "Mira Sol", "Ben Okafor Trio"}, Names(first))
        ' The first week counts only two members, which changes the order and gives the last
        ' artist just 8 plays.
        Assert.Equal(8, first(3).Playcount)
        ' Asking for the last chart range explicitly gives as many entries as the default latest
        ' chart.
        Assert.Equal(latest.Count, groups.GetWeeklyArtistChart("Night Owls", charts.Last).Count)

        Dim albums = groups.GetWeeklyAlbumChart("Night Owls")
        Assert.Equal("Harbour Lights", albums(0).Name)
        Assert.Equal("The Lantern Keepers", albums(0).Artist)
        Assert.Equal(65, albums(0).Playcount)
        Assert.Equal("The Lantern Keepers - Harbour Lights", groups.GetWeeklyTrackChart("Night Owls")(0).ToString)
        Assert.Equal("Ben Okafor Trio - Blue Corners", groups.GetWeeklyTrackChart("Jazz Corner")(0).ToString)
    End Sub

    <Fact>
    Public Sub LibraryAddsShowInLaterReads()
        Dim library = SignIn(New General.LastFmMethods.LastFmLibraryMethods, "carol")
        Assert.Equal({"Ben Okafor Trio", "Mira Sol", "Quiet Engines"}, Names(library.GetArtists("carol")))

        Assert.True(library.AddArtist("The Lantern Keepers"))
        Assert.True(library.AddAlbum("The Lantern Keepers", "North Window"))
        Assert.True(library.AddTrack(New API20.Types.Track("Mira Sol", "Ultraviolet")))
        Assert.True(library.AddTrack("Quiet Engines", "Drift"))
        ' Adding a track that is not in the catalogue returns False instead of throwing.
        Assert.False(library.AddTrack("Quiet Engines", "No Such Song"))

        ' What the user played, most played first, then what the user added.
        Dim artists = library.GetArtists("carol")
        Assert.Equal({"Ben Okafor Trio", "Mira Sol", "Quiet Engines", "The Lantern Keepers"}, Names(artists))
        ' Artists that were played come first, by playcount, then added ones with playcount 0. The
        ' same holds for albums and tracks: Skip(5) passes the played tracks and leaves the two
        ' added tracks in the order they were added.
        Assert.Equal(60, artists(0).Playcount)
        Assert.Equal(0, artists(3).Playcount)
        Assert.Equal({"Second Street", "Blue Corners", "Glass Garden", "Fieldwork", "North Window", "Afterglow", "Slow Machines"}, Names(library.GetAlbums("carol")))
        Assert.Equal({"Ultraviolet", "Drift"}, Names(library.GetTracks("carol").Skip(5)))
        ' The extra arguments narrow the result to a single track.
        Assert.Equal({"Neon Rain"}, Names(library.GetTracks("alice", 2, 1)))
    End Sub

    <Fact>
    Public Sub PlaylistsAreCreatedFilledAndFetchedByTheirUri()
        Dim playlists = SignIn(New General.LastFmMethods.LastFmPlaylistMethods, "bob")
        Dim created = playlists.Create("Night drive", "For the motorway")
        Assert.Equal("Night drive", created.Name)
        ' A new playlist starts empty. Tracks are added through its Id but fetched through its
        ' ResourceUri.
        Assert.Equal(0, created.Size)
        Assert.True(playlists.AddTrack(created.Id, New API20.Types.Track("Quiet Engines", "Drift")))
        Assert.True(playlists.AddTrack(created.Id, "Mira Sol", "Neon Rain"))

        Dim fetched = playlists.Fetch(created.ResourceUri)
        Assert.Equal("Night drive", fetched.Title)
        Assert.Equal("For the motorway", fetched.Annotation)
        Assert.Equal({"Quiet Engines - Drift", "Mira Sol - Neon Rain"}, fetched.Tracks.Select(Function(t) t.ToString))
        ' Fetched tracks carry catalogue data the adds did not supply, such as the duration (355)
        ' and the album.
        Assert.Equal(355, fetched.Tracks(0).Duration)
        Assert.Equal("Slow Machines", fetched.Tracks(0).Album)

        Dim other = playlists.Create("Empty")
        ' Each created playlist gets its own URI.
        Assert.NotEqual(created.ResourceUri, other.ResourceUri)
        Assert.Empty(playlists.Fetch(other.ResourceUri).Tracks)
        ' Only the owner adds to a playlist.
        Assert.False(SignIn(New General.LastFmMethods.LastFmPlaylistMethods, "carol").AddTrack(created.Id, "Mira Sol", "Afterglow"))
        Assert.Equal(2, playlists.Fetch(created.ResourceUri).Tracks.Count)
    End Sub

    <Fact>
    Public Sub TasteOMeterComparesTopArtists()
        Dim taste As New General.LastFmMethods.LastFmTasteOMeterMethods
        Dim users As API20.Types.TasteOMeterResult = taste.Compare(New API20.Types.TasteOMeterData(API20.modEnums.TasteOMeterType.User, "alice"), New API20.Types.TasteOMeterData(API20.modEnums.TasteOMeterType.User, "bob"))
        ' The score is a fraction between 0 and 1, checked within a narrow band. Artists lists the
        ' artists the two sides share.
        Assert.InRange(users.Score, 0.281, 0.282)
        Assert.Equal({"Mira Sol", "The Lantern Keepers", "Quiet Engines"}, Names(users.Artists))

        ' One side can be a comma-separated artist list instead of a user.
        Dim artists As API20.Types.TasteOMeterResult = taste.Compare(New API20.Types.TasteOMeterData(API20.modEnums.TasteOMeterType.User, "carol"), New API20.Types.TasteOMeterData(API20.modEnums.TasteOMeterType.Artists, "Ben Okafor Trio, Mira Sol"))
        Assert.InRange(artists.Score, 0.811, 0.813)
        Assert.Equal({"Ben Okafor Trio", "Mira Sol"}, Names(artists.Artists))
    End Sub

    <Fact>
    Public Sub WritesWithoutASessionFail()
        ' Without a session, writes report failure by returning False or Nothing rather than
        ' throwing, while reads still return results.
        Dim library As New General.LastFmMethods.LastFmLibraryMethods With {.Session = Nothing}
        Assert.False(library.AddArtist("Mira Sol"))
        Dim playlists As New General.LastFmMethods.LastFmPlaylistMethods With {.Session = Nothing}
        Assert.Null(playlists.Create("No session"))
        Dim events As New General.LastFmMethods.LastFmEventMethods With {.Session = Nothing}
        Assert.False(events.Shout(1002, "No session"))
        Assert.Empty(events.GetShouts(1002))

        ' A raw request sent with only AuthData and no session key comes back with Last.fm's error
        ' code 9, an invalid session key.
        Dim request As New API20.Events.EventAttend(1002, API20.modEnums.EventAttendanceStatus.Attending)
        request.AuthData = API20.Settings20.AuthData
        request.Start()
        Assert.Equal(9, request.ErrorCode)
    End Sub

End Class
