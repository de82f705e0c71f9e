// Stand-in social data of the Last.fm service: events with their venues, attendance and shouts,
// groups with their members, what users added to their libraries and users' playlists, seeded from
// the event and group elements of seed.xml. Also the counting the answers rest on: the plays of a set
// of users per artist, album or track (group charts, a country's top lists, taste, libraries).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace LastFmServer
{
    public class MusicEvent
    {
        public int Id;
        public string Title, Headliner, Venue, City, Country, Description;
        public double Lat, Long;
        public DateTime Start;
        public List<string> Artists = new List<string>();
        /// <summary>The status of each user who answered event.attend: 0 attending, 1 maybe, 2 not.</summary>
        public Dictionary<string, int> Attendance = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);
        /// <summary>Newest first.</summary>
        public List<ShoutPost> Shouts = new List<ShoutPost>();
    }

    public class ShoutPost
    {
        public string Author, Body;
        public DateTime Date;
    }

    public class Group
    {
        public string Name;
        /// <summary>The day the group began (a Sunday); its weekly charts run from noon (UTC) of it.</summary>
        public DateTime Created;
        public List<Membership> Members = new List<Membership>();
    }

    public class Membership
    {
        public User User;
        public DateTime Joined;
    }

    /// <summary>One thing a user added by library.addArtist, addAlbum or addTrack (the others are null).</summary>
    public class LibraryAdd
    {
        public string User;
        public Artist Artist;
        public Album Album;
        public Track Track;
    }

    public class Playlist
    {
        public int Id;
        public string Title, Description, User;
        public DateTime Created;
        public List<Track> Tracks = new List<Track>();
    }

    /// <summary>An artist, album or track with the plays of a set of users and how many of them played it.</summary>
    public class Tally<T>
    {
        public T Item;
        public int Plays, Listeners;
    }

    public partial class Data
    {
        public List<MusicEvent> Events = new List<MusicEvent>();
        public List<Group> Groups = new List<Group>();
        public List<LibraryAdd> LibraryAdds = new List<LibraryAdd>();
        public List<Playlist> Playlists = new List<Playlist>();

        [SeedLoader]
        static void LoadSocial(Data data, XElement xSeed)
        {
            foreach (XElement x in xSeed.Elements("event"))
            {
                MusicEvent ev = new MusicEvent { Id = (int)x.Attribute("id"), Title = (string)x.Attribute("title"), Venue = (string)x.Attribute("venue"), City = (string)x.Attribute("city"), Country = (string)x.Attribute("country"), Lat = (double)x.Attribute("lat"), Long = (double)x.Attribute("long"), Start = (DateTime)x.Attribute("start"), Description = (string)x.Attribute("description") };
                ev.Artists = x.Elements("artist").Select(a => (string)a.Attribute("name")).ToList();
                ev.Headliner = ev.Artists.FirstOrDefault();
                foreach (XElement xAttend in x.Elements("attend"))
                    ev.Attendance[(string)xAttend.Attribute("user")] = (int)xAttend.Attribute("status");
                ev.Shouts = x.Elements("shout").Select(s => new ShoutPost { Author = (string)s.Attribute("user"), Date = (DateTime)s.Attribute("date"), Body = s.Value }).OrderByDescending(s => s.Date).ToList();
                data.Events.Add(ev);
            }
            foreach (XElement x in xSeed.Elements("group"))
                data.Groups.Add(new Group
                {
                    Name = (string)x.Attribute("name"),
                    Created = (DateTime)x.Attribute("created"),
                    Members = x.Elements("member").Select(m => new Membership { User = data.FindUser((string)m.Attribute("user")), Joined = (DateTime)m.Attribute("joined") }).ToList()
                });
        }

        public MusicEvent FindEvent(string strId)
        {
            MusicEvent ev = Events.FirstOrDefault(e => e.Id.ToString(CultureInfo.InvariantCulture) == strId);
            if (ev == null) throw new LfmException(6, "Invalid parameters - Event not found");
            return ev;
        }

        public Group FindGroup(string strName)
        {
            Group group = Groups.FirstOrDefault(g => string.Equals(g.Name, strName, StringComparison.OrdinalIgnoreCase));
            if (group == null) throw new LfmException(6, "Invalid parameters - Group not found");
            return group;
        }

        /// <summary>A user that must be there, else error 6.</summary>
        public User KnownUser(string strName)
        {
            User user = FindUser(strName);
            if (user == null) throw new LfmException(6, "Invalid parameters - No user with that name was found");
            return user;
        }

        /// <summary>The users' plays per key (artist, album or track of the played track), most played first.</summary>
        public static List<Tally<T>> Count<T>(IEnumerable<User> users, Func<Track, T> key)
        {
            return users.SelectMany(u => u.Plays.Where(p => p.Track != null).Select(p => new { User = u, Play = p }))
                .GroupBy(up => key(up.Play.Track))
                .Select(g => new Tally<T> { Item = g.Key, Plays = g.Sum(up => up.Play.Count), Listeners = g.Select(up => up.User).Distinct().Count() })
                .OrderByDescending(t => t.Plays).ToList();
        }

        /// <summary>A user's library: what the user played, most played first, then what the user added
        /// (added is the artist, album or track an add brings, or null), in the order added.</summary>
        public List<Tally<T>> Library<T>(User user, Func<Track, T> key, Func<LibraryAdd, T> added) where T : class
        {
            List<Tally<T>> lstLibrary = Count(new[] { user }, key);
            foreach (T item in LibraryAdds.Where(a => a.User == user.Name).Select(added))
                if (item != null && !lstLibrary.Any(t => t.Item == item)) lstLibrary.Add(new Tally<T> { Item = item });
            return lstLibrary;
        }

        /// <summary>The group's weekly chart ranges up to now, oldest first: Sunday noon (UTC) to Sunday noon.</summary>
        public static List<KeyValuePair<DateTime, DateTime>> ChartWeeks(Group group)
        {
            List<KeyValuePair<DateTime, DateTime>> lstWeeks = new List<KeyValuePair<DateTime, DateTime>>();
            for (DateTime dtFrom = DateTime.SpecifyKind(group.Created.Date.AddHours(12), DateTimeKind.Utc); dtFrom.AddDays(7) <= DateTime.UtcNow; dtFrom = dtFrom.AddDays(7))
                lstWeeks.Add(new KeyValuePair<DateTime, DateTime>(dtFrom, dtFrom.AddDays(7)));
            return lstWeeks;
        }

        /// <summary>Great-circle distance in km.</summary>
        public static double Km(double dLat1, double dLong1, double dLat2, double dLong2)
        {
            double r = Math.PI / 180, dSinLat = Math.Sin((dLat2 - dLat1) * r / 2), dSinLong = Math.Sin((dLong2 - dLong1) * r / 2);
            return 2 * 6371 * Math.Asin(Math.Sqrt(dSinLat * dSinLat + Math.Cos(dLat1 * r) * Math.Cos(dLat2 * r) * dSinLong * dSinLong));
        }
    }
}
