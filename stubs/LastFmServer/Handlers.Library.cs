// Stand-in for Last.fm's library calls: library.addArtist, addAlbum and addTrack (for the session's
// user, from the catalogue), library.getArtists, getAlbums and getTracks (what the user played, most
// played first, then what the user added). Also the XML of the artists, albums, tracks, users and
// pages that the other social answers (events, geo, groups, playlists, taste-o-meter) share.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace LastFmServer
{
    public static partial class Handlers
    {
        [Method("library.addArtist", NeedsSession = true, Write = true)]
        static object LibraryAddArtist(Call call)
        {
            Artist artist = call.Data.FindArtist(call.Required("artist"));
            if (artist == null) throw new LfmException(6, "Invalid parameters - Artist not found");
            return AddToLibrary(call, new LibraryAdd { Artist = artist });
        }

        [Method("library.addAlbum", NeedsSession = true, Write = true)]
        static object LibraryAddAlbum(Call call)
        {
            Album album = call.Data.FindAlbum(call.Required("artist"), call.Required("album"));
            if (album == null) throw new LfmException(6, "Invalid parameters - Album not found");
            return AddToLibrary(call, new LibraryAdd { Album = album });
        }

        [Method("library.addTrack", NeedsSession = true, Write = true)]
        static object LibraryAddTrack(Call call)
        {
            return AddToLibrary(call, new LibraryAdd { Track = SocialXml.CatalogueTrack(call) });
        }

        static object AddToLibrary(Call call, LibraryAdd add)
        {
            add.User = call.User.Name;
            call.Data.LibraryAdds.Add(add);
            return null;
        }

        [Method("library.getArtists")]
        static object LibraryGetArtists(Call call)
        {
            User user = call.Data.KnownUser(call.Required("user"));
            return SocialXml.Paged(new XElement("artists", new XAttribute("user", user.Name)), call, 50,
                call.Data.Library(user, t => t.Artist, a => a.Artist ?? (a.Album != null ? a.Album.Artist : a.Track.Artist)), t => SocialXml.Tallied(call, t));
        }

        [Method("library.getAlbums")]
        static object LibraryGetAlbums(Call call)
        {
            User user = call.Data.KnownUser(call.Required("user"));
            return SocialXml.Paged(new XElement("albums", new XAttribute("user", user.Name)), call, 50,
                call.Data.Library(user, t => t.Album, a => a.Album ?? (a.Track != null ? a.Track.Album : null)), t => SocialXml.Tallied(call, t));
        }

        [Method("library.getTracks")]
        static object LibraryGetTracks(Call call)
        {
            User user = call.Data.KnownUser(call.Required("user"));
            return SocialXml.Paged(new XElement("tracks", new XAttribute("user", user.Name)), call, 50,
                call.Data.Library(user, t => t, a => a.Track), t => SocialXml.Tallied(call, t));
        }
    }

    /// <summary>The XML of the social answers, in the service's shapes.</summary>
    static class SocialXml
    {
        /// <summary>The track of the artist and track parameters, else error 6.</summary>
        public static Track CatalogueTrack(Call call)
        {
            Track track = call.Data.FindTrack(call.Required("artist"), call.Required("track"));
            if (track == null) throw new LfmException(6, "Invalid parameters - Track not found");
            return track;
        }

        public static string Url(Call call, params string[] parts)
        {
            return call.BaseUrl + string.Join("/", parts.Select(Uri.EscapeDataString));
        }

        public static long UnixTime(DateTime dt)
        {
            return (long)(dt - new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalSeconds;
        }

        public static DateTime FromUnixTime(string strSeconds)
        {
            long lSeconds;
            if (!long.TryParse(strSeconds, NumberStyles.Integer, CultureInfo.InvariantCulture, out lSeconds))
                throw new LfmException(6, "Invalid parameters - from and to are unix times");
            return new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddSeconds(lSeconds);
        }

        public static XElement ArtistXml(Call call, Artist artist)
        {
            return new XElement("artist", new XElement("name", artist.Name), new XElement("mbid", artist.Mbid), new XElement("url", Url(call, "music", artist.Name)));
        }

        public static XElement AlbumXml(Call call, Album album)
        {
            return new XElement("album", new XElement("name", album.Name), new XElement("mbid", album.Mbid),
                new XElement("url", Url(call, "music", album.Artist.Name, album.Name)), ArtistXml(call, album.Artist));
        }

        public static XElement TrackXml(Call call, Track track)
        {
            return new XElement("track", new XElement("name", track.Name), new XElement("mbid", track.Mbid), new XElement("duration", track.Duration),
                new XElement("url", Url(call, "music", track.Artist.Name, "_", track.Name)), ArtistXml(call, track.Artist));
        }

        public static XElement UserXml(Call call, User user)
        {
            return new XElement("user", new XElement("name", user.Name), new XElement("realname", user.RealName), new XElement("url", Url(call, "user", user.Name)));
        }

        /// <summary>An artist, album or track with the plays and listeners counted for it.</summary>
        public static XElement Tallied<T>(Call call, Tally<T> tally)
        {
            object item = tally.Item;
            XElement x = item is Artist ? ArtistXml(call, (Artist)item) : item is Album ? AlbumXml(call, (Album)item) : TrackXml(call, (Track)item);
            x.Add(new XElement("playcount", tally.Plays), new XElement("listeners", tally.Listeners));
            return x;
        }

        /// <summary>Tallies ranked (rank attribute, 1 first), at most limit of them.</summary>
        public static IEnumerable<XElement> Ranked<T>(Call call, IEnumerable<Tally<T>> tallies)
        {
            return tallies.Take(call.Int("limit", 50)).Select((t, i) =>
            {
                XElement x = Tallied(call, t);
                x.Add(new XAttribute("rank", i + 1));
                return x;
            });
        }

        /// <summary>The page of the page and limit parameters as the list element's content, with its
        /// page, perPage, totalPages and total attributes.</summary>
        public static XElement Paged<T>(XElement xList, Call call, int iDefaultLimit, List<T> items, Func<T, XElement> toXml)
        {
            int iPage = call.Int("page", 1), iLimit = call.Int("limit", iDefaultLimit);
            xList.Add(new XAttribute("page", iPage), new XAttribute("perPage", iLimit),
                new XAttribute("totalPages", (items.Count + iLimit - 1) / iLimit), new XAttribute("total", items.Count),
                items.Skip((iPage - 1) * iLimit).Take(iLimit).Select(toXml));
            return xList;
        }
    }
}
