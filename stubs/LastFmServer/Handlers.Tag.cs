// Stand-in for Last.fm's tag methods (tag.getSimilar, tag.getTopAlbums, tag.getTopArtists,
// tag.getTopTags, tag.getTopTracks, tag.getWeeklyArtistChart, tag.search), computed from the
// tags of the stand-in's catalogue (global weights and users' own tags).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace LastFmServer
{
    public static partial class Handlers
    {
        /// <summary>The weight of the tag (global weight, 1 a user who gave it) on the tags of an item.</summary>
        static int TagWeight(List<TagRef> tags, string strTag)
        {
            return tags.Where(t => string.Equals(t.Name, strTag, StringComparison.OrdinalIgnoreCase)).Sum(t => t.User == null ? t.Count : 1);
        }

        /// <summary>The items carrying the tag, by its weight on them, then by listeners, as tagcount elements.</summary>
        static XElement TopTagged<T>(Call call, string strName, IEnumerable<T> items, Func<T, List<TagRef>> tags, Func<T, int> listeners, Func<T, XElement, XElement> make)
        {
            string strTag = call.Required("tag");
            return new XElement(strName, new XAttribute("tag", strTag),
                Ranked(items.Select(i => new { Item = i, Weight = TagWeight(tags(i), strTag) }).Where(p => p.Weight > 0)
                    .OrderByDescending(p => p.Weight).ThenByDescending(p => listeners(p.Item)).Take(call.Int("limit", 50))
                    .Select(p => make(p.Item, new XElement("tagcount", p.Weight)))));
        }

        [Method("tag.getTopArtists")]
        static object TagGetTopArtists(Call call)
        {
            return TopTagged(call, "topartists", call.Data.Artists, a => a.Tags, a => a.Listeners, (a, x) => ArtistElement(call, a, x));
        }

        [Method("tag.getTopAlbums")]
        static object TagGetTopAlbums(Call call)
        {
            return TopTagged(call, "topalbums", call.Data.Albums, a => a.Tags, a => a.Listeners, (a, x) => AlbumElement(call, a, x));
        }

        [Method("tag.getTopTracks")]
        static object TagGetTopTracks(Call call)
        {
            return TopTagged(call, "toptracks", call.Data.Tracks, t => t.Tags, t => t.Listeners, (t, x) => TrackElement(call, t, x));
        }

        /// <summary>All tags of the catalogue ranked by their summed weight.</summary>
        [Method("tag.getTopTags")]
        static object TagGetTopTags(Call call)
        {
            return new XElement("toptags", TopTagElements(call, call.Data.Taggables.SelectMany(Data.TagsOf)).Take(call.Int("limit", 50)));
        }

        /// <summary>The tags given together with the tag on the same items, by the weight they share.</summary>
        [Method("tag.getSimilar")]
        static object TagGetSimilar(Call call)
        {
            string strTag = call.Required("tag");
            IEnumerable<TagRef> shared = call.Data.Taggables.Select(Data.TagsOf).Where(tags => TagWeight(tags, strTag) > 0)
                .SelectMany(tags => tags.Where(t => !string.Equals(t.Name, strTag, StringComparison.OrdinalIgnoreCase))
                    .Select(t => new TagRef { Name = t.Name, Count = Math.Min(TagWeight(tags, t.Name), TagWeight(tags, strTag)) }));
            return new XElement("similartags", new XAttribute("tag", strTag), TopTagElements(call, shared).Take(call.Int("limit", 50)));
        }

        /// <summary>
        /// The tag's artists ranked by the users' plays of their tracks. The plays of the data carry
        /// no dates, so every week's chart counts all of them; from and to say the week asked for,
        /// else the latest (the week up to last Sunday noon).
        /// </summary>
        [Method("tag.getWeeklyArtistChart")]
        static object TagGetWeeklyArtistChart(Call call)
        {
            string strTag = call.Required("tag");
            long lTo = call["to"] != null ? long.Parse(call["to"]) : LatestChartEnd();
            long lFrom = call["from"] != null ? long.Parse(call["from"]) : lTo - 7 * 24 * 3600;
            return new XElement("weeklyartistchart", new XAttribute("tag", strTag), new XAttribute("from", lFrom), new XAttribute("to", lTo),
                Ranked(call.Data.Artists.Where(a => TagWeight(a.Tags, strTag) > 0)
                    .Select(a => new { Artist = a, Plays = call.Data.Users.Sum(u => Data.PlaysOf(u, t => t.Artist == a)) })
                    .Where(p => p.Plays > 0).OrderByDescending(p => p.Plays).Take(call.Int("limit", 50))
                    .Select(p => new XElement("artist", new XElement("name", p.Artist.Name), new XElement("mbid", p.Artist.Mbid), new XElement("weight", p.Plays), new XElement("url", Url(call, "music", p.Artist.Name))))));
        }

        /// <summary>Unix time of the last Sunday noon (UTC), where the weekly charts end.</summary>
        public static long LatestChartEnd()
        {
            DateTime dtNow = DateTime.UtcNow;
            DateTime dtEnd = dtNow.Date.AddDays(-(int)dtNow.DayOfWeek).AddHours(12);
            if (dtEnd > dtNow) dtEnd = dtEnd.AddDays(-7);
            return (long)(dtEnd - new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalSeconds;
        }

        [Method("tag.search")]
        static object TagSearch(Call call)
        {
            string strTag = call.Required("tag");
            List<KeyValuePair<string, int>> lstTags = Data.RankTags(call.Data.Taggables.SelectMany(Data.TagsOf));
            return SearchResults(call, strTag, "tagmatches", Matches(lstTags, strTag, p => p.Key, p => p.Value),
                p => TagElement(call, p.Key, new XElement("count", p.Value)));
        }
    }
}
