// Stand-in for Last.fm's track.scrobble: keeps the scrobble for the user of the session and
// prints it ("scrobble USER: ARTIST - TRACK").
using System;
using System.Xml.Linq;

namespace LastFmServer
{
    public static partial class Handlers
    {
        [Method("track.scrobble", NeedsSession = true, Write = true)]
        static object TrackScrobble(Call call)
        {
            long lTimestamp;
            if (!long.TryParse(call.Required("timestamp"), out lTimestamp))
                throw new LfmException(6, "Invalid parameters - timestamp is not a number");
            Scrobble scrobble = new Scrobble { User = call.User.Name, Artist = call.Required("artist"), Track = call.Required("track"), Timestamp = lTimestamp, Album = call["album"], Duration = call.Int("duration", 0), TrackNumber = call.Int("trackNumber", 0) };
            call.Data.Scrobbles.Add(scrobble);
            Console.WriteLine("  scrobble {0}: {1} - {2}", scrobble.User, scrobble.Artist, scrobble.Track);
            // This answer always reports the scrobble as accepted and uncorrected, whereas Last.fm
            // may ignore a scrobble or correct its names and then reports that here.
            return new XElement("scrobbles", new XAttribute("accepted", 1), new XAttribute("ignored", 0),
                new XElement("scrobble",
                    new XElement("track", new XAttribute("corrected", 0), scrobble.Track),
                    new XElement("artist", new XAttribute("corrected", 0), scrobble.Artist),
                    new XElement("album", new XAttribute("corrected", 0), scrobble.Album),
                    new XElement("timestamp", scrobble.Timestamp),
                    new XElement("ignoredMessage", new XAttribute("code", 0))));
        }
    }
}
