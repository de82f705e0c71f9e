// Stand-in data of the Last.fm web service, part 2: what the album, artist, tag and track calls
// keep beyond the catalogue of Data.cs: biographies, artist pictures, shouts on artists, loved and
// banned tracks, and shares (events are in Data.Social.cs). Seeded from the "music extras" block
// of seed.xml; write calls add to it.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace LastFmServer
{
    /// <summary>An artist's biography in one language.</summary>
    public class Bio
    {
        public Artist Artist;
        public string Lang, Text;
    }

    /// <summary>A picture of an artist that a user gave.</summary>
    public class ArtistPicture
    {
        public int Id;
        public Artist Artist;
        public string Title, Owner, Format;
        public DateTime Added;
        public int ThumbsUp, ThumbsDown;
    }

    /// <summary>A shout of a user on an artist's page.</summary>
    public class Shout : ShoutPost
    {
        public Artist Artist;
    }

    /// <summary>A track a user loved or banned.</summary>
    public class TrackMark
    {
        public string User;
        public Track Track;
    }

    /// <summary>An artist, album, track or event a user shared with users or e-mail addresses.</summary>
    public class Share
    {
        public string From, Message;
        public object Item;
        public List<string> Recipients;
        public DateTime Date;
    }

    public partial class Data
    {
        public List<Bio> Bios = new List<Bio>();
        public List<ArtistPicture> Pictures = new List<ArtistPicture>();
        public List<Shout> Shouts = new List<Shout>();
        public List<TrackMark> Loved = new List<TrackMark>();
        public List<TrackMark> Banned = new List<TrackMark>();
        public List<Share> Shares = new List<Share>();

        [SeedLoader]
        static void LoadMusicExtras(Data data, XElement xSeed)
        {
            foreach (XElement x in xSeed.Elements("bio"))
                data.Bios.Add(new Bio { Artist = data.FindArtist((string)x.Attribute("artist")), Lang = (string)x.Attribute("lang"), Text = x.Value.Trim() });
            foreach (XElement x in xSeed.Elements("picture"))
                data.Pictures.Add(new ArtistPicture { Id = data.Pictures.Count + 1, Artist = data.FindArtist((string)x.Attribute("artist")), Title = (string)x.Attribute("title"), Owner = (string)x.Attribute("owner"), Format = (string)x.Attribute("format"), Added = (DateTime)x.Attribute("added"), ThumbsUp = (int)x.Attribute("up"), ThumbsDown = (int)x.Attribute("down") });
            foreach (XElement x in xSeed.Elements("shout"))
                data.Shouts.Add(new Shout { Artist = data.FindArtist((string)x.Attribute("artist")), Author = (string)x.Attribute("author"), Body = x.Value, Date = (DateTime)x.Attribute("date") });
        }

        /// <summary>All albums and tracks of the catalogue with the artists: everything that carries tags.</summary>
        public IEnumerable<object> Taggables { get { return Artists.Cast<object>().Concat(Albums).Concat(Tracks); } }

        /// <summary>The tags of an artist, album or track.</summary>
        public static List<TagRef> TagsOf(object item)
        {
            Artist artist = item as Artist;
            if (artist != null) return artist.Tags;
            Album album = item as Album;
            return album != null ? album.Tags : ((Track)item).Tags;
        }

        /// <summary>Tags ranked by count: a global tag counts its weight, each user who gave it counts 1.</summary>
        public static List<KeyValuePair<string, int>> RankTags(IEnumerable<TagRef> tags)
        {
            return tags.GroupBy(t => t.Name, StringComparer.OrdinalIgnoreCase)
                .Select(g => new KeyValuePair<string, int>(g.First().Name, g.Sum(t => t.User == null ? t.Count : 1)))
                .OrderByDescending(p => p.Value).ThenBy(p => p.Key, StringComparer.OrdinalIgnoreCase).ToList();
        }

        /// <summary>How much of a's global tag weight b shares (0 to 1).</summary>
        public static double TagMatch(List<TagRef> a, List<TagRef> b)
        {
            double dTotal = a.Where(t => t.User == null).Sum(t => t.Count);
            if (dTotal == 0) return 0;
            return a.Where(t => t.User == null).Sum(t => Math.Min(t.Count, b.Where(u => u.User == null && string.Equals(u.Name, t.Name, StringComparison.OrdinalIgnoreCase)).Sum(u => u.Count))) / dTotal;
        }

        /// <summary>A user's plays of the tracks that match.</summary>
        public static int PlaysOf(User user, Func<Track, bool> match)
        {
            return user == null ? 0 : user.Plays.Where(p => p.Track != null && match(p.Track)).Sum(p => p.Count);
        }

        public static string Date(DateTime d)
        {
            return d.ToString("ddd, d MMM yyyy HH:mm:ss", CultureInfo.InvariantCulture);
        }
    }
}
