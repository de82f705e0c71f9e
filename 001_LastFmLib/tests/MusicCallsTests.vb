Imports LastFmLib.API20
Imports LastFmLib.API20.Types
Imports LastFmLib.General.LastFmMethods

''' <summary>
''' The album, artist, tag and track calls of General.LastFmMethods against the Last.fm stand-in
''' and its seed data (stubs/LastFmServer/seed.xml).
''' </summary>
<Collection("LastFmServer")>
Public Class MusicCallsTests

    ''' <summary>
    ''' The fixture is taken only so the server is running before these tests start.
    ''' </summary>
    Public Sub New(ByVal server As ServerFixture)
    End Sub

    Private Shared Function SessionOf(ByVal user As String) As Session
        ' The seeded users' passwords are the user name plus a fixed suffix, so the hash can be
        ' built from the name alone.
        Return New LastFmAuthMethods().GetMobileSession(user, New MD5Hash(user & "-pw"))
    End Function

    <Fact>
    Public Sub AlbumInfoAndSearch()
        ' Read calls need no session, so Session is set to Nothing.
        Dim albums As New LastFmAlbumMethods With {.Session = Nothing}
        ' The artist name is given in lower case, yet the answer comes back in the seed's
        ' capitalisation. Matching on the artist name is therefore case-insensitive.
        Dim harbour As AlbumInfo = albums.GetInfo("the lantern keepers", "Harbour Lights", True)
        Assert.Equal("The Lantern Keepers", harbour.Artist)
        Assert.Equal(New Date(2004, 5, 10), harbour.ReleaseDate)
        Assert.Equal({"Harbour Lights", "Paper Boats", "Low Tide"}, harbour.Tracks.Select(Function(t) t.Title))
        ' The track list gives Duration in seconds; Track reads the duration element as it stands.
        Assert.Equal(214, harbour.Tracks(0).Duration)
        Assert.Equal("indie", harbour.TopTags(0).Name)

        ' Looking an album up by its mbid gives the same kind of AlbumInfo as looking it up by
        ' name.
        Dim afterglow As AlbumInfo = albums.GetInfo(New Guid("923a7369-94e3-4f91-9a61-dbe22e44158b"))
        Assert.Equal("Afterglow", afterglow.Name)
        Assert.Equal(19855, afterglow.Listeners)
        ' An album with no tracks yields an empty list, not Nothing.
        Assert.Empty(afterglow.Tracks)

        Dim found As AlbumSearchResult = albums.Search("GLASS")
        ' Single fails unless exactly one album matches. Here the upper-case query matches one
        ' title, so album search ignores case.
        Assert.Equal("Glass Garden", found.Single.Name)
        Assert.Equal("Mira Sol", found.Single.Artist)
    End Sub

    <Fact>
    Public Sub ArtistCalls()
        Dim artists As New LastFmArtistMethods With {.Session = Nothing}
        Dim keepers As ArtistInfo = artists.GetInfo("The Lantern Keepers")
        Assert.Equal(48200, keepers.Listeners)
        Assert.Equal(300, keepers.BioSummary.Length)
        ' The mbid from the first answer is fed back with a language code, and the bio then comes
        ' back in that language.
        Assert.StartsWith("The Lantern Keepers sind", artists.GetInfo(keepers.Mbid, "de").BioContent)
        Assert.Equal({"Mira Sol"}, keepers.Similar.Select(Function(a) a.Name))

        Dim similar As List(Of ArtistInfo) = artists.GetSimilar("Mira Sol")
        Assert.Equal({"Quiet Engines", "The Lantern Keepers"}, similar.Select(Function(a) a.Name))
        ' GetSimilar keeps the service's order, which is by Match descending.
        Assert.True(similar(0).Match > similar(1).Match)

        Assert.Equal({"Harbour Lights", "North Window"}, artists.GetTopAlbums("The Lantern Keepers").Select(Function(a) a.Name))
        Assert.Equal("Blue Corners", artists.GetTopTracks("Ben Okafor Trio")(0).Title)
        Dim fans As List(Of TopFan) = artists.GetTopFans("Quiet Engines")
        Assert.Equal({"bob", "alice", "carol"}, fans.Select(Function(f) f.Name))
        ' A fan's Count is the fan's weight; the fans are listed highest first.
        Assert.Equal(50, fans(0).Count)
        Assert.Equal({"electronic", "ambient", "instrumental", "late night"}, artists.GetTopTags("Quiet Engines").Select(Function(t) t.Name))

        Dim events As List(Of MusicEvent) = artists.GetEvents("The Lantern Keepers")
        Assert.Equal({1001, 1005}, events.Select(Function(e) e.Id))
        Assert.Equal("Berlin", events(0).City)
        Assert.Equal(1, events(0).Attendance)
        ' GeoPoint.X is a Single, so the expected value needs the F suffix for Equal to compare
        ' like types.
        Assert.Equal(52.4862F, events(0).GeoPoint.X)

        ' With both paging arguments at 2, page 2 of size 2 holds only the third of the 3 images.
        ' That is why Single succeeds while Total still counts all 3.
        Dim images As ArtistImagesResult = artists.GetImages("The Lantern Keepers", 2, 2)
        Assert.Equal(3, images.Total)
        Assert.Equal("Press photo 2004", images.Single.Name)
        Assert.Equal("carol", images.Single.Owner)
        Assert.Equal(4, images.Single.Images.Count)

        Dim shouts As ShoutsResult = artists.GetShouts("The Lantern Keepers")
        ' Shouts come newest first, so the later writer is listed first.
        Assert.Equal({"carol", "bob"}, shouts.Select(Function(s) s.Author))
        ' ToDate parses the service's "ddd, d MMM yyyy HH:mm:ss" form into a local date with no
        ' offset applied.
        Assert.Equal(New Date(2008, 2, 8, 20, 58, 9), shouts(1).Date)
    End Sub

    <Fact>
    Public Sub TagCalls()
        Dim tags As New LastFmTagMethods
        Assert.Equal({"Quiet Engines", "Mira Sol"}, tags.GetTopArtists("electronic").Select(Function(a) a.Name))
        Assert.Equal({"Ben Okafor Trio"}, tags.GetTopArtists("jazz").Select(Function(a) a.Name))
        Assert.Equal(2, tags.GetTopAlbums("jazz").Count)
        Assert.Equal("Blue Corners", tags.GetTopTracks("jazz")(0).Title)
        Assert.Equal("rock", tags.GetSimilar("indie")(0).Name)
        ' tag.getTopTags answers with the global top tags whatever tag is passed, so the argument
        ' has no effect.
        Assert.Equal("electronic", tags.GetTopTags("ignored")(0).Name)
        ' A partial query matches tag names containing it.
        Assert.Equal({"piano"}, tags.Search("pia").Select(Function(t) t.Name))

        Dim chart As ChartInfo = tags.GetWeeklyArtistChart("indie")
        Assert.Equal({"The Lantern Keepers", "Mira Sol"}, chart.Artists.Select(Function(a) a.Name))
        Assert.Equal(74, chart.Artists(0).Count)
        ' A weekly chart spans exactly seven days from From to To.
        Assert.Equal(TimeSpan.FromDays(7), chart.To - chart.From)
    End Sub

    <Fact>
    Public Sub TrackCalls()
        ' A session is needed so that GetInfo fills the per-user fields such as UserPlaycount and
        ' UserLoved.
        Dim tracks As New LastFmTrackMethods With {.Session = SessionOf("alice")}
        Dim neon As TrackInformation = tracks.GetInfo("Mira Sol", "Neon Rain")
        Assert.Equal("Glass Garden", neon.Album)
        ' TrackInformation divides the duration from milliseconds to seconds with integer
        ' division. For example, 205000 ms gives 205.
        Assert.Equal(205, neon.Duration)
        Assert.Equal(23, neon.UserPlaycount)
        Assert.Equal("Late Set", tracks.GetInfo(New Guid("57124242-5051-41cc-917f-9acae01f5057")).Title)

        Dim similar As List(Of Track) = tracks.GetSimilar("Quiet Engines", "Drift")
        Assert.Equal("Slow Machines", similar(0).Title)
        ' The seed track itself must not appear among its similar tracks.
        Assert.DoesNotContain(similar, Function(t) t.Title = "Drift")
        Assert.Equal({"alice", "bob"}, tracks.GetTopFans("The Lantern Keepers", "Harbour Lights").Select(Function(f) f.Name))
        Assert.Equal("jazz", tracks.GetTopTags("Ben Okafor Trio", "Rain Check")(0).Name)
        ' The Track passed in supplies a partial artist and a partial title, and both must match.
        Assert.Equal("Neon Rain", tracks.Search(New Track("mira", "rain")).Single.Title)
    End Sub

    <Fact>
    Public Sub WritesAreSeenByLaterReads()
        Dim carol As Session = SessionOf("carol")
        Dim artists As New LastFmArtistMethods With {.Session = carol}
        Assert.True(artists.AddTags("Mira Sol", New List(Of String) From {"Sunny", "dreamy"}))
        ' Tags are stored in lower case, so "Sunny" is read back as "sunny". GetTags lists them in
        ' the order they were added.
        Assert.Equal({"sunny", "dreamy"}, artists.GetTags("Mira Sol").Select(Function(t) t.Name))
        ' A tag just added by one user shows up in the artist's top tags with a count of 1.
        Assert.Contains(artists.GetTopTags("Mira Sol"), Function(t) t.Name = "sunny" AndAlso t.Count = 1)
        Assert.True(artists.RemoveTag("Mira Sol", "sunny"))
        Assert.Equal({"dreamy"}, artists.GetTags("Mira Sol").Select(Function(t) t.Name))

        Assert.True(artists.Shout("Quiet Engines", "Drift at 3am"))
        ' A new shout becomes the first, because shouts are returned newest first.
        Assert.Equal("carol", artists.GetShouts("Quiet Engines")(0).Author)
        Assert.True(artists.Share("Quiet Engines", New List(Of String) From {"alice", "friend@example.org"}))
        ' Share fails as a whole when any recipient is unknown.
        Assert.False(artists.Share("Quiet Engines", New List(Of String) From {"no such user"}))

        Dim albums As New LastFmAlbumMethods With {.Session = carol}
        Assert.True(albums.AddTags("Ben Okafor Trio", "Blue Corners", New List(Of String) From {"smoky"}))
        ' CType succeeds only if the object GetTags returns is in fact a List(Of TagInfo).
        Assert.Equal({"smoky"}, CType(albums.GetTags("Ben Okafor Trio", "Blue Corners"), List(Of TagInfo)).Select(Function(t) t.Name))

        Dim tracks As New LastFmTrackMethods With {.Session = carol}
        Assert.False(tracks.GetInfo("Ben Okafor Trio", "Small Talk").UserLoved)
        Assert.True(tracks.Love("Ben Okafor Trio", "Small Talk"))
        ' Loving a track changes UserLoved on the next GetInfo made with the same session.
        Assert.True(tracks.GetInfo("Ben Okafor Trio", "Small Talk").UserLoved)
        Assert.True(tracks.AddTags("Ben Okafor Trio", "Small Talk", New List(Of String) From {"brushes"}))
        Assert.Contains(tracks.GetTopTags("Ben Okafor Trio", "Small Talk"), Function(t) t.Name = "brushes")
        Assert.True(tracks.RemoveTag("Ben Okafor Trio", "Small Talk", "brushes"))
        Assert.DoesNotContain(tracks.GetTopTags("Ben Okafor Trio", "Small Talk"), Function(t) t.Name = "brushes")
        Assert.True(tracks.Ban("Ben Okafor Trio", "Small Talk"))
        Assert.True(tracks.Share("Ben Okafor Trio", "Small Talk", New List(Of String) From {"bob"}, "listen"))
    End Sub

    <Fact>
    Public Sub SearchesComeInPages()
        Dim tracks As New LastFmTrackMethods
        Dim page1 As TrackSearchResult = tracks.Search("a", 1, 4)
        Dim page2 As TrackSearchResult = tracks.Search("a", 2, 4)
        Assert.Equal(4, page1.Count)
        Assert.Equal(2, page2.Page)
        Assert.Equal(page1.Total, page2.Total)
        ' A second page holds at most 4 items and at most what is left after the first page. For
        ' example, a Total of 6 leaves 2.
        Assert.Equal(Math.Min(4, page1.Total - 4), page2.Count)
        ' Pages do not overlap: no title from page 1 comes back on page 2.
        Assert.Empty(page1.Select(Function(t) t.Title).Intersect(page2.Select(Function(t) t.Title)))
        Assert.Equal("Harbour Lights", tracks.Search("harbour").Single.Title)

        Dim artists As ArtistSearchResult = New LastFmArtistMethods().Search("e", 2, 1)
        Assert.Equal(3, artists.Total)
        ' With one item per page, 3 matches make 3 pages, and page 2 holds exactly one artist.
        Assert.Equal(3, artists.TotalPages)
        Assert.Single(artists)
    End Sub

    <Fact>
    Public Sub UnknownArtistAndMissingSessionFail()
        Dim artists As New LastFmArtistMethods With {.Session = Nothing}
        ' An unknown artist makes the wrapper methods return Nothing instead of throwing.
        Assert.Null(artists.GetInfo("Nobody Known"))
        Assert.Null(artists.GetTopTracks("Nobody Known"))
        ' Without a session a write fails and returns False.
        Assert.False(artists.AddTags("Nobody Known", New List(Of String) From {"x"}))

        Dim request As New Artist.ArtistGetSimilar("Nobody Known", 0)
        request.AuthData = Settings20.AuthData
        request.Start()
        Assert.False(request.Succeeded)
        ' The raw request shows the error the wrappers hide: 6 is what the server returns for the
        ' unknown artist.
        Assert.Equal(6, request.ErrorCode)

        Dim write As New Artist.ArtistAddTags("Mira Sol", New List(Of String) From {"x"})
        write.AuthData = Settings20.AuthData
        write.Start()
        ' With no session set, the write request's Result stays False and the server answers with
        ' code 9.
        Assert.False(write.Result)
        Assert.Equal(9, write.ErrorCode)
        ' The failed write left no trace: a fresh read still lacks the tag.
        Assert.DoesNotContain(New LastFmArtistMethods().GetTopTags("Mira Sol"), Function(t) t.Name = "x")
    End Sub

End Class
