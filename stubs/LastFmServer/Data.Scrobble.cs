// Stand-in data of Last.fm's scrobbles: each track.scrobble a user sent, kept with that user's name.
using System.Collections.Generic;

namespace LastFmServer
{
    public class Scrobble
    {
        public string User, Artist, Track, Album;
        /// <summary>Unix time (UTC seconds) the track started.</summary>
        public long Timestamp;
        /// <summary>Seconds; 0 when not sent, as TrackNumber.</summary>
        public int Duration, TrackNumber;
    }

    public partial class Data
    {
        public List<Scrobble> Scrobbles = new List<Scrobble>();
    }
}
