// Stand-in for Last.fm's artist methods (artist.addTags, getEvents, getImages, getInfo, getShouts,
// getSimilar, getTags, getTopAlbums, getTopFans, getTopTags, getTopTracks, removeTag, search,
// share, shout), answered from the stand-in's data.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace LastFmServer
{
    public static partial class Handlers
    {
        /// <summary>The other artists by how much of the artist's tag weight they share, closest first.</summary>
        static List<KeyValuePair<Artist, double>> SimilarArtists(Data data, Artist artist)
        {
            return data.Artists.Where(a => a != artist).Select(a => new KeyValuePair<Artist, double>(a, Data.TagMatch(artist.Tags, a.Tags)))
                .Where(p => p.Value > 0).OrderByDescending(p => p.Value).ToList();
        }

        /// <summary>The users who played tracks that match, by their plays, as user elements with weight.</summary>
        static IEnumerable<XElement> TopFans(Call call, Func<Track, bool> match)
        {
            return call.Data.Users.Select(u => new { User = u, Plays = Data.PlaysOf(u, match) }).Where(p => p.Plays > 0)
                .OrderByDescending(p => p.Plays).Select(p => UserElement(call, p.User, new XElement("weight", p.Plays)));
        }

        [Method("artist.addTags", NeedsSession = true, Write = true)]
        static object ArtistAddTags(Call call)
        {
            return AddTags(call, ArtistOf(call).Tags);
        }

        [Method("artist.removeTag", NeedsSession = true, Write = true)]
        static object ArtistRemoveTag(Call call)
        {
            return RemoveTag(call, ArtistOf(call).Tags);
        }

        [Method("artist.share", NeedsSession = true, Write = true)]
        static object ArtistShare(Call call)
        {
            return ShareItem(call, ArtistOf(call));
        }

        [Method("artist.shout", NeedsSession = true, Write = true)]
        static object ArtistShout(Call call)
        {
            call.Data.Shouts.Add(new Shout { Artist = ArtistOf(call), Author = call.User.Name, Body = call.Required("message"), Date = DateTime.Now });
            return null;
        }

        [Method("artist.getTags")]
        static object ArtistGetTags(Call call)
        {
            Artist artist = ArtistOf(call);
            return UserTags(call, artist.Tags, new XAttribute("artist", artist.Name));
        }

        /// <summary>
        /// The artist with its counts (userplaycount for username), five similar artists, five top
        /// tags and the biography in lang (else English); the summary is the first 300 characters.
        /// </summary>
        [Method("artist.getInfo")]
        static object ArtistGetInfo(Call call)
        {
            Artist artist = ArtistOf(call);
            XElement xStats = new XElement("stats", new XElement("listeners", artist.Listeners), new XElement("playcount", artist.Playcount));
            if (call["username"] != null) xStats.Add(new XElement("userplaycount", Data.PlaysOf(UserOf(call, "username"), t => t.Artist == artist)));
            // The artist element has no image elements, unlike Last.fm's artist.getInfo, which
            // gives the artist's pictures by size.
            XElement x = ArtistElement(call, artist, xStats,
                new XElement("similar", SimilarArtists(call.Data, artist).Take(5).Select(p => new XElement("artist", new XElement("name", p.Key.Name), new XElement("url", Url(call, "music", p.Key.Name))))),
                new XElement("tags", Data.RankTags(artist.Tags).Take(5).Select(p => TagElement(call, p.Key))));
            Bio bio = call.Data.Bios.Where(b => b.Artist == artist).OrderByDescending(b => b.Lang == (call["lang"] ?? "en")).ThenByDescending(b => b.Lang == "en").FirstOrDefault();
            if (bio != null)
                x.Add(new XElement("bio", new XElement("summary", bio.Text.Length > 300 ? bio.Text.Substring(0, 300) : bio.Text), new XElement("content", bio.Text)));
            return x;
        }

        [Method("artist.getEvents")]
        static object ArtistGetEvents(Call call)
        {
            Artist artist = ArtistOf(call);
            List<MusicEvent> lstEvents = call.Data.Events.Where(e => e.Artists.Contains(artist.Name)).OrderBy(e => e.Start).ToList();
            return new XElement("events", new XAttribute("artist", artist.Name), new XAttribute("total", lstEvents.Count), lstEvents.Select(e => EventElement(call, e)));
        }

        /// <summary>A page of the artist's pictures, best voted first; sizes are urls of this server.</summary>
        [Method("artist.getImages")]
        static object ArtistGetImages(Call call)
        {
            Artist artist = ArtistOf(call);
            return PagedElement(call, "images", call.Data.Pictures.Where(p => p.Artist == artist).OrderByDescending(p => p.ThumbsUp - p.ThumbsDown).ToList(), 50,
                p => new XElement("image", new XElement("title", p.Title), new XElement("url", Url(call, "music", artist.Name, "+images", p.Id.ToString())),
                    new XElement("dateadded", Data.Date(p.Added)), new XElement("format", p.Format),
                    new XElement("owner", new XAttribute("type", "user"), new XElement("name", p.Owner), new XElement("url", Url(call, "user", p.Owner))),
                    new XElement("sizes", new[] { "original", "large", "medium", "small" }.Select(s => new XElement("size", new XAttribute("name", s), Url(call, "serve", s, p.Id + "." + p.Format)))),
                    new XElement("votes", new XElement("thumbsup", p.ThumbsUp), new XElement("thumbsdown", p.ThumbsDown))),
                new XAttribute("artist", artist.Name));
        }

        [Method("artist.getShouts")]
        static object ArtistGetShouts(Call call)
        {
            Artist artist = ArtistOf(call);
            return ShoutsElement(call, call.Data.Shouts.Where(s => s.Artist == artist).OrderByDescending(s => s.Date).ToList<ShoutPost>(), new XAttribute("artist", artist.Name));
        }

        /// <summary>A page of the shouts (newest first) on an artist or event.</summary>
        public static XElement ShoutsElement(Call call, IList<ShoutPost> shouts, XAttribute xFor)
        {
            return PagedElement(call, "shouts", shouts, 50,
                s => new XElement("shout", new XElement("body", s.Body), new XElement("author", s.Author), new XElement("date", Data.Date(s.Date))), xFor);
        }

        [Method("artist.getSimilar")]
        static object ArtistGetSimilar(Call call)
        {
            Artist artist = ArtistOf(call);
            IEnumerable<KeyValuePair<Artist, double>> similar = SimilarArtists(call.Data, artist);
            if (call.Int("limit", 0) > 0) similar = similar.Take(call.Int("limit", 0));
            return new XElement("similarartists", new XAttribute("artist", artist.Name),
                similar.Select(p => ArtistElement(call, p.Key, new XElement("match", p.Value.ToString("0.###", CultureInfo.InvariantCulture)))));
        }

        [Method("artist.getTopAlbums")]
        static object ArtistGetTopAlbums(Call call)
        {
            Artist artist = ArtistOf(call);
            // Every album of the artist is written in one list, with no page or limit parameter.
            // Last.fm pages artist.getTopAlbums.
            return new XElement("topalbums", new XAttribute("artist", artist.Name),
                Ranked(artist.Albums.OrderByDescending(a => a.Playcount).Select(a => AlbumElement(call, a, new XElement("playcount", a.Playcount)))));
        }

        [Method("artist.getTopFans")]
        static object ArtistGetTopFans(Call call)
        {
            Artist artist = ArtistOf(call);
            return new XElement("topfans", new XAttribute("artist", artist.Name), TopFans(call, t => t.Artist == artist));
        }

        [Method("artist.getTopTags")]
        static object ArtistGetTopTags(Call call)
        {
            Artist artist = ArtistOf(call);
            return new XElement("toptags", new XAttribute("artist", artist.Name), TopTagElements(call, artist.Tags));
        }

        [Method("artist.getTopTracks")]
        static object ArtistGetTopTracks(Call call)
        {
            Artist artist = ArtistOf(call);
            // Every track of the artist is written in one list, with no page or limit parameter.
            // Last.fm pages artist.getTopTracks.
            return new XElement("toptracks", new XAttribute("artist", artist.Name),
                Ranked(artist.Tracks.OrderByDescending(t => t.Playcount).Select(t => TrackElement(call, t, new XElement("playcount", t.Playcount), new XElement("listeners", t.Listeners)))));
        }

        [Method("artist.search")]
        static object ArtistSearch(Call call)
        {
            string strArtist = call.Required("artist");
            return SearchResults(call, strArtist, "artistmatches", Matches(call.Data.Artists, strArtist, a => a.Name, a => a.Listeners),
                a => ArtistElement(call, a, new XElement("listeners", a.Listeners)));
        }
    }
}
