// Stand-in radio state of the Last.fm service: the station each session tuned (an API 2.0 session
// key or an API 1.0 radio session of the handshake), the catalogue tracks that station plays, and
// the tracks handed out in playlists, whose stream id is their place in RadioStreams.
using System;
using System.Collections.Generic;
using System.Linq;

namespace LastFmServer
{
    /// <summary>A session's radio: the tuned station, its tracks, the next one to hand out.</summary>
    public class RadioSession
    {
        public string Key, User;
        public string StationType, StationName, StationPath;
        public List<Track> Tracks;
        public int Next;
        /// <summary>The track whose stream the session fetched last.</summary>
        public Track Streamed;
        /// <summary>Whether discovery mode applies: not on stations of a user's own music or a playlist.</summary>
        public bool SupportsDiscovery { get { return StationType != "user" && StationType != "playlist"; } }
    }

    public partial class Data
    {
        public List<RadioSession> RadioSessions = new List<RadioSession>();
        /// <summary>The tracks handed out in playlists; the index is the stream id.</summary>
        public List<Track> RadioStreams = new List<Track>();

        public RadioSession FindRadioSession(string strKey)
        {
            return RadioSessions.FirstOrDefault(r => r.Key == strKey);
        }

        /// <summary>Tunes the session to a lastfm:// station of the kinds LastFmLib's StationUrlBuilder makes:
        /// globaltags/TAG, artist/ARTIST/similar, user/USER/personal, user/USER/loved, usertags/USER/TAG, playlist/ID[/shuffle].
        /// Error 25 for another station, 20 when the station has no tracks; the session keeps its station then.</summary>
        public void Tune(RadioSession rs, string strStation)
        {
            string[] parts = strStation.StartsWith("lastfm://") ? strStation.Substring(9).Split('/').Select(Uri.UnescapeDataString).ToArray() : new string[0];
            string strKind = parts.Length > 0 ? parts[0] : "";
            IEnumerable<Track> tracks;
            string strType, strName;
            if (strKind == "globaltags" && parts.Length == 2)
            {
                strType = "tag";
                strName = parts[1] + " Tag Radio";
                tracks = Tracks.Where(t => HasTag(t.Tags, parts[1], null) || HasTag(t.Artist.Tags, parts[1], null));
            }
            else if (strKind == "artist" && parts.Length == 3 && parts[2] == "similar")
            {
                // The artist's own tracks, then those of the artists that share one of its global tags.
                Artist artist = FindArtist(parts[1]);
                strType = "artist";
                strName = parts[1] + " Similar Artists";
                tracks = artist == null ? Enumerable.Empty<Track>() : artist.Tracks.Concat(Artists.Where(a => a != artist && a.Tags.Any(t => t.User == null && HasTag(artist.Tags, t.Name, null))).SelectMany(a => a.Tracks));
            }
            else if (strKind == "user" && parts.Length == 3 && parts[2] == "personal")
            {
                User user = FindUser(parts[1]);
                strType = "user";
                strName = parts[1] + "'s Library";
                tracks = user == null ? Enumerable.Empty<Track>() : user.Plays.Where(p => p.Track != null).OrderByDescending(p => p.Count).Select(p => p.Track);
            }
            else if (strKind == "user" && parts.Length == 3 && parts[2] == "loved")
            {
                strType = "user";
                strName = parts[1] + "'s Loved Tracks";
                tracks = Loved.Where(m => string.Equals(m.User, parts[1], StringComparison.OrdinalIgnoreCase)).Select(m => m.Track);
            }
            else if (strKind == "playlist" && (parts.Length == 2 || (parts.Length == 3 && parts[2] == "shuffle")))
            {
                Playlist playlist = Playlists.FirstOrDefault(p => p.Id.ToString() == parts[1]);
                strType = "playlist";
                strName = playlist == null ? parts[1] : playlist.Title;
                // In the playlist's order, or shuffled for playlist/ID/shuffle.
                tracks = playlist == null ? Enumerable.Empty<Track>() : playlist.Tracks.OrderBy(t => parts.Length == 3 ? Guid.NewGuid() : Guid.Empty);
            }
            else if (strKind == "usertags" && parts.Length == 3)
            {
                strType = "usertags";
                strName = parts[1] + "'s " + parts[2] + " Radio";
                tracks = Tracks.Where(t => HasTag(t.Tags, parts[2], parts[1]) || (t.Album != null && HasTag(t.Album.Tags, parts[2], parts[1])) || HasTag(t.Artist.Tags, parts[2], parts[1]));
            }
            else throw new LfmException(25, "Radio Not Found - Radio station not found");

            List<Track> lstTracks = tracks.ToList();
            if (lstTracks.Count == 0) throw new LfmException(20, "Not Enough Content - There is not enough content to play this station");
            rs.StationType = strType;
            rs.StationName = strName;
            rs.StationPath = string.Join("/", parts.Select(Uri.EscapeDataString));
            rs.Tracks = lstTracks;
            rs.Next = 0;
        }

        static bool HasTag(List<TagRef> lstTags, string strName, string strUser)
        {
            return lstTags.Any(t => string.Equals(t.Name, strName, StringComparison.OrdinalIgnoreCase) && string.Equals(t.User, strUser, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>Hands out the station's next tracks (five at most, going round once) and returns their stream ids;
        /// in discovery mode, where the station supports it, the tracks the session's user has played are passed over.</summary>
        public List<int> HandOut(RadioSession rs, bool bDiscovery)
        {
            User user = bDiscovery && rs.SupportsDiscovery ? FindUser(rs.User) : null;
            List<int> lstIds = new List<int>();
            for (int i = 0; i < rs.Tracks.Count && lstIds.Count < 5; i++)
            {
                Track track = rs.Tracks[rs.Next];
                rs.Next = (rs.Next + 1) % rs.Tracks.Count;
                if (user != null && user.Plays.Any(p => p.Track == track)) continue;
                RadioStreams.Add(track);
                lstIds.Add(RadioStreams.Count - 1);
            }
            return lstIds;
        }
    }
}
