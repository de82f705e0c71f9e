// Stand-in data of the Last.fm web service: what the service would hold (applications, users with
// their plays, the music catalogue with tags and counts, tokens and sessions), kept in memory and
// seeded from seed.xml. Write calls change it; read calls compute their answers from it.
// More kinds of data: add a class and a list here (or in a partial class Data file) and load its
// seed elements in a static method marked [SeedLoader]: static void X(Data data, XElement seed).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;

namespace LastFmServer
{
    /// <summary>Marks a loader of more seed elements: static void X(Data data, XElement seed).</summary>
    [AttributeUsage(AttributeTargets.Method)]
    public class SeedLoaderAttribute : Attribute
    {
    }

    public class Application
    {
        public string Name, ApiKey, Secret;
    }

    public class User
    {
        public string Name, Password, RealName, Country;
        public List<Play> Plays = new List<Play>();
    }

    /// <summary>How often a user played a track.</summary>
    public class Play
    {
        public Track Track;
        public int Count;
    }

    /// <summary>A tag on an artist, album or track: a global weight (User null) or a user's own tag.</summary>
    public class TagRef
    {
        public string Name, User;
        public int Count;
    }

    public class Artist
    {
        public string Name, Mbid;
        public int Listeners, Playcount;
        public List<TagRef> Tags = new List<TagRef>();
        public List<Album> Albums = new List<Album>();
        public IEnumerable<Track> Tracks { get { return Albums.SelectMany(a => a.Tracks); } }
    }

    public class Album
    {
        public string Name, Mbid, ReleaseDate;
        public Artist Artist;
        public int Listeners, Playcount;
        public List<TagRef> Tags = new List<TagRef>();
        public List<Track> Tracks = new List<Track>();
    }

    public class Track
    {
        public string Name, Mbid;
        public Artist Artist;
        public Album Album;
        /// <summary>Seconds.</summary>
        public int Duration;
        public int Listeners, Playcount;
        public List<TagRef> Tags = new List<TagRef>();
    }

    /// <summary>An auth.getToken token; User is set when a user grants it, Used once a session was made of it.</summary>
    public class Token
    {
        public string Value, ApiKey, User;
        public DateTime Created;
        public bool Used;
    }

    public class SessionInfo
    {
        public string Key, User, ApiKey;
    }

    public partial class Data
    {
        public List<Application> Applications = new List<Application>();
        public List<User> Users = new List<User>();
        public List<Artist> Artists = new List<Artist>();
        public List<Token> Tokens = new List<Token>();
        public List<SessionInfo> Sessions = new List<SessionInfo>();

        public IEnumerable<Album> Albums { get { return Artists.SelectMany(a => a.Albums); } }
        public IEnumerable<Track> Tracks { get { return Artists.SelectMany(a => a.Tracks); } }

        public Data(string strSeedFile)
        {
            XElement xSeed = XElement.Load(strSeedFile);
            foreach (XElement x in xSeed.Elements("application"))
                Applications.Add(new Application { Name = (string)x.Attribute("name"), ApiKey = (string)x.Attribute("key"), Secret = (string)x.Attribute("secret") });
            foreach (XElement x in xSeed.Elements("artist"))
            {
                Artist artist = new Artist { Name = (string)x.Attribute("name"), Mbid = (string)x.Attribute("mbid"), Listeners = (int)x.Attribute("listeners"), Playcount = (int)x.Attribute("playcount"), Tags = LoadTags(x) };
                foreach (XElement xAlbum in x.Elements("album"))
                {
                    Album album = new Album { Name = (string)xAlbum.Attribute("name"), Mbid = (string)xAlbum.Attribute("mbid"), ReleaseDate = (string)xAlbum.Attribute("releasedate"), Artist = artist, Listeners = (int)xAlbum.Attribute("listeners"), Playcount = (int)xAlbum.Attribute("playcount"), Tags = LoadTags(xAlbum) };
                    foreach (XElement xTrack in xAlbum.Elements("track"))
                        album.Tracks.Add(new Track { Name = (string)xTrack.Attribute("name"), Mbid = (string)xTrack.Attribute("mbid"), Artist = artist, Album = album, Duration = (int)xTrack.Attribute("duration"), Listeners = (int)xTrack.Attribute("listeners"), Playcount = (int)xTrack.Attribute("playcount"), Tags = LoadTags(xTrack) });
                    artist.Albums.Add(album);
                }
                Artists.Add(artist);
            }
            foreach (XElement x in xSeed.Elements("user"))
            {
                User user = new User { Name = (string)x.Attribute("name"), Password = (string)x.Attribute("password"), RealName = (string)x.Attribute("realname"), Country = (string)x.Attribute("country") };
                foreach (XElement xPlay in x.Elements("play"))
                    user.Plays.Add(new Play { Track = FindTrack((string)xPlay.Attribute("artist"), (string)xPlay.Attribute("track")), Count = (int)xPlay.Attribute("count") });
                Users.Add(user);
            }

            foreach (MethodInfo mi in typeof(Data).Assembly.GetTypes().SelectMany(t => t.GetMethods(BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic)))
                if (mi.GetCustomAttribute<SeedLoaderAttribute>() != null) mi.Invoke(null, new object[] { this, xSeed });
        }

        static List<TagRef> LoadTags(XElement x)
        {
            return x.Elements("tag").Select(t => new TagRef { Name = (string)t.Attribute("name"), User = (string)t.Attribute("user"), Count = (int?)t.Attribute("count") ?? 0 }).ToList();
        }

        public User FindUser(string strName)
        {
            return Users.FirstOrDefault(u => string.Equals(u.Name, strName, StringComparison.OrdinalIgnoreCase));
        }

        public Artist FindArtist(string strName)
        {
            return Artists.FirstOrDefault(a => string.Equals(a.Name, strName, StringComparison.OrdinalIgnoreCase));
        }

        public Album FindAlbum(string strArtist, string strName)
        {
            Artist artist = FindArtist(strArtist);
            return artist == null ? null : artist.Albums.FirstOrDefault(a => string.Equals(a.Name, strName, StringComparison.OrdinalIgnoreCase));
        }

        public Track FindTrack(string strArtist, string strName)
        {
            Artist artist = FindArtist(strArtist);
            return artist == null ? null : artist.Tracks.FirstOrDefault(t => string.Equals(t.Name, strName, StringComparison.OrdinalIgnoreCase));
        }
    }
}
