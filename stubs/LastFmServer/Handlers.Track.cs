// Stand-in for Last.fm's track methods (track.addTags, ban, getInfo, getSimilar, getTopFans,
// getTopTags, love, removeTag, search, share), answered from the stand-in's data.
using System;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace LastFmServer
{
    public static partial class Handlers
    {
        [Method("track.addTags", NeedsSession = true, Write = true)]
        static object TrackAddTags(Call call)
        {
            return AddTags(call, TrackOf(call).Tags);
        }

        [Method("track.removeTag", NeedsSession = true, Write = true)]
        static object TrackRemoveTag(Call call)
        {
            return RemoveTag(call, TrackOf(call).Tags);
        }

        [Method("track.share", NeedsSession = true, Write = true)]
        static object TrackShare(Call call)
        {
            return ShareItem(call, TrackOf(call));
        }

        [Method("track.love", NeedsSession = true, Write = true)]
        static object TrackLove(Call call)
        {
            return Mark(call, call.Data.Loved);
        }

        [Method("track.ban", NeedsSession = true, Write = true)]
        static object TrackBan(Call call)
        {
            return Mark(call, call.Data.Banned);
        }

        static object Mark(Call call, System.Collections.Generic.List<TrackMark> lstMarks)
        {
            Track track = TrackOf(call);
            if (!lstMarks.Any(m => m.User == call.User.Name && m.Track == track)) lstMarks.Add(new TrackMark { User = call.User.Name, Track = track });
            return null;
        }

        /// <summary>The track with its counts, album, top tags and, for username, the user's plays and love.</summary>
        [Method("track.getInfo")]
        static object TrackGetInfo(Call call)
        {
            Track track = TrackOf(call);
            XElement x = new XElement("track", new XElement("name", track.Name), new XElement("mbid", track.Mbid),
                new XElement("url", Url(call, "music", track.Artist.Name, "_", track.Name)), new XElement("duration", track.Duration * 1000),
                new XElement("streamable", 0), new XElement("listeners", track.Listeners), new XElement("playcount", track.Playcount),
                ArtistRef(call, track.Artist),
                new XElement("album", new XAttribute("position", track.Album.Tracks.IndexOf(track) + 1), new XElement("artist", track.Artist.Name),
                    new XElement("title", track.Album.Name), new XElement("mbid", track.Album.Mbid), new XElement("url", Url(call, "music", track.Artist.Name, track.Album.Name))),
                new XElement("toptags", TopTagElements(call, track.Tags).Take(5)));
            if (call["username"] != null)
            {
                User user = UserOf(call, "username");
                x.Add(new XElement("userplaycount", Data.PlaysOf(user, t => t == track)),
                    new XElement("userloved", call.Data.Loved.Any(m => m.User == user.Name && m.Track == track) ? 1 : 0));
            }
            return x;
        }

        /// <summary>The other tracks by the mean of their tag match and their artist's match (1 for the same artist).</summary>
        [Method("track.getSimilar")]
        static object TrackGetSimilar(Call call)
        {
            Track track = TrackOf(call);
            var artists = SimilarArtists(call.Data, track.Artist).ToDictionary(p => p.Key, p => p.Value);
            artists[track.Artist] = 1;
            return new XElement("similartracks", new XAttribute("artist", track.Artist.Name), new XAttribute("track", track.Name),
                call.Data.Tracks.Where(t => t != track)
                    .Select(t => new { Track = t, Match = (Data.TagMatch(track.Tags, t.Tags) + (artists.ContainsKey(t.Artist) ? artists[t.Artist] : 0)) / 2 })
                    .Where(p => p.Match > 0).OrderByDescending(p => p.Match).ThenByDescending(p => p.Track.Playcount).Take(call.Int("limit", 50))
                    .Select(p => TrackElement(call, p.Track, new XElement("playcount", p.Track.Playcount), new XElement("match", p.Match.ToString("0.###", CultureInfo.InvariantCulture)))));
        }

        [Method("track.getTopFans")]
        static object TrackGetTopFans(Call call)
        {
            Track track = TrackOf(call);
            return new XElement("topfans", new XAttribute("artist", track.Artist.Name), new XAttribute("track", track.Name), TopFans(call, t => t == track));
        }

        [Method("track.getTopTags")]
        static object TrackGetTopTags(Call call)
        {
            Track track = TrackOf(call);
            return new XElement("toptags", new XAttribute("artist", track.Artist.Name), new XAttribute("track", track.Name), TopTagElements(call, track.Tags));
        }

        /// <summary>The tracks whose name holds the text (and whose artist's name holds artist, if given).</summary>
        [Method("track.search")]
        static object TrackSearch(Call call)
        {
            string strTrack = call.Required("track"), strArtist = call["artist"] ?? "";
            return SearchResults(call, strTrack, "trackmatches",
                Matches(call.Data.Tracks.Where(t => t.Artist.Name.IndexOf(strArtist, StringComparison.OrdinalIgnoreCase) >= 0), strTrack, t => t.Name, t => t.Listeners),
                t => new XElement("track", new XElement("name", t.Name), new XElement("artist", t.Artist.Name), new XElement("url", Url(call, "music", t.Artist.Name, "_", t.Name)),
                    new XElement("streamable", 0), new XElement("listeners", t.Listeners), new XElement("mbid", t.Mbid)));
        }
    }
}
