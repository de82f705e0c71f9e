// Stand-in for Last.fm's library calls: library.addArtist, addAlbum and addTrack (for the session's
// user, from the catalogue), library.getArtists, getAlbums and getTracks (what the user played, most
// played first, then what the user added). Also the counted and ranked items and the unix times
// that the other social answers (geo, groups) share.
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
            return PagedElement(call, "artists",
                call.Data.Library(user, t => t.Artist, a => a.Artist ?? (a.Album != null ? a.Album.Artist : a.Track.Artist)), 50, t => SocialXml.Tallied(call, t), new XAttribute("user", user.Name));
        }

        [Method("library.getAlbums")]
        static object LibraryGetAlbums(Call call)
        {
            User user = call.Data.KnownUser(call.Required("user"));
            return PagedElement(call, "albums",
                call.Data.Library(user, t => t.Album, a => a.Album ?? (a.Track != null ? a.Track.Album : null)), 50, t => SocialXml.Tallied(call, t), new XAttribute("user", user.Name));
        }

        [Method("library.getTracks")]
        static object LibraryGetTracks(Call call)
        {
            User user = call.Data.KnownUser(call.Required("user"));
            return PagedElement(call, "tracks",
                call.Data.Library(user, t => t, a => a.Track), 50, t => SocialXml.Tallied(call, t), new XAttribute("user", user.Name));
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

        /// <summary>An artist, album or track with the plays and listeners counted for it.</summary>
        public static XElement Tallied<T>(Call call, Tally<T> tally)
        {
            object item = tally.Item;
            XElement x = item is Artist ? Handlers.ArtistRef(call, (Artist)item) : item is Album ? Handlers.AlbumElement(call, (Album)item) : Handlers.TrackElement(call, (Track)item);
            x.Add(new XElement("playcount", tally.Plays), new XElement("listeners", tally.Listeners));
            return x;
        }

        /// <summary>Tallies ranked (rank attribute, 1 first), at most limit of them.</summary>
        public static IEnumerable<XElement> Ranked<T>(Call call, IEnumerable<Tally<T>> tallies)
        {
            return Handlers.Ranked(tallies.Take(call.Int("limit", 50)).Select(t => Tallied(call, t)));
        }
    }
}
