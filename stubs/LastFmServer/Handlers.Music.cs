// Stand-in for Last.fm's answers on music (part of stubs/LastFmServer): what the album, artist,
// tag and track handlers share: finding the item a call names (by name or mbid, else error 6),
// the elements of artists, albums, tracks, tags, users and events as the real 2.0 service writes
// them, paging (attributes, or opensearch in searches), and the user tag writes.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace LastFmServer
{
    public static partial class Handlers
    {
        static readonly XNamespace xnsOpenSearch = "http://a9.com/-/spec/opensearch/1.1/";
        static readonly XNamespace xnsGeo = "http://www.w3.org/2003/01/geo/wgs84_pos#";

        #region Finding what a call names
        static Artist ArtistOf(Call call)
        {
            Artist artist = call["mbid"] != null
                ? call.Data.Artists.FirstOrDefault(a => string.Equals(a.Mbid, call["mbid"], StringComparison.OrdinalIgnoreCase))
                : call.Data.FindArtist(call.Required("artist"));
            if (artist == null) throw new LfmException(6, "The artist you supplied could not be found");
            return artist;
        }

        static Album AlbumOf(Call call)
        {
            Album album = call["mbid"] != null
                ? call.Data.Albums.FirstOrDefault(a => string.Equals(a.Mbid, call["mbid"], StringComparison.OrdinalIgnoreCase))
                : call.Data.FindAlbum(call.Required("artist"), call.Required("album"));
            if (album == null) throw new LfmException(6, "Album not found");
            return album;
        }

        static Track TrackOf(Call call)
        {
            Track track = call["mbid"] != null
                ? call.Data.Tracks.FirstOrDefault(t => string.Equals(t.Mbid, call["mbid"], StringComparison.OrdinalIgnoreCase))
                : call.Data.FindTrack(call.Required("artist"), call.Required("track"));
            if (track == null) throw new LfmException(6, "Track not found");
            return track;
        }

        /// <summary>The user named by the parameter, else the session's user, else error 6.</summary>
        static User UserOf(Call call, string strParam)
        {
            User user = call[strParam] != null ? call.Data.FindUser(call[strParam]) : call.User;
            if (user == null) throw new LfmException(6, "No user with that name was found");
            return user;
        }
        #endregion

        #region Elements
        internal static string Url(Call call, params string[] astrParts)
        {
            // Every url is built on call.BaseUrl, so it points back at this server rather than at
            // last.fm. Spaces become "+" after escaping, as in last.fm paths.
            return call.BaseUrl + string.Join("/", astrParts.Select(s => Uri.EscapeDataString(s).Replace("%20", "+")));
        }

        internal static XElement ArtistRef(Call call, Artist artist)
        {
            return new XElement("artist", new XElement("name", artist.Name), new XElement("mbid", artist.Mbid), new XElement("url", Url(call, "music", artist.Name)));
        }

        static XElement ArtistElement(Call call, Artist artist, params object[] aoMore)
        {
            // Streamable is always 0 and no image elements are written. Last.fm's artist elements
            // report streamability and list image urls by size.
            return new XElement("artist", new XElement("name", artist.Name), new XElement("mbid", artist.Mbid), new XElement("url", Url(call, "music", artist.Name)), new XElement("streamable", 0), aoMore);
        }

        internal static XElement AlbumElement(Call call, Album album, params object[] aoMore)
        {
            return new XElement("album", new XElement("name", album.Name), ArtistRef(call, album.Artist), new XElement("mbid", album.Mbid), new XElement("url", Url(call, "music", album.Artist.Name, album.Name)), aoMore);
        }

        internal static XElement TrackElement(Call call, Track track, params object[] aoMore)
        {
            // Streamable is written as a fixed 0 for every track, whereas Last.fm reports each
            // track's own streamability.
            return new XElement("track", new XElement("name", track.Name), new XElement("duration", track.Duration), new XElement("mbid", track.Mbid), new XElement("url", Url(call, "music", track.Artist.Name, "_", track.Name)), new XElement("streamable", 0), ArtistRef(call, track.Artist), aoMore);
        }

        static XElement TagElement(Call call, string strName, params object[] aoMore)
        {
            return new XElement("tag", new XElement("name", strName), aoMore, new XElement("url", Url(call, "tag", strName)));
        }

        static XElement UserElement(Call call, User user, params object[] aoMore)
        {
            return new XElement("user", new XElement("name", user.Name), new XElement("realname", user.RealName), new XElement("url", Url(call, "user", user.Name)), aoMore);
        }

        public static XElement EventElement(Call call, MusicEvent ev)
        {
            return new XElement("event", new XAttribute(XNamespace.Xmlns + "geo", xnsGeo),
                new XElement("id", ev.Id), new XElement("title", ev.Title),
                new XElement("artists", ev.Artists.Select(a => new XElement("artist", a)), new XElement("headliner", ev.Headliner)),
                new XElement("venue", new XElement("name", ev.Venue),
                    new XElement("location", new XElement("city", ev.City), new XElement("country", ev.Country),
                        new XElement(xnsGeo + "point", new XElement(xnsGeo + "lat", ev.Lat), new XElement(xnsGeo + "long", ev.Long)))),
                new XElement("startDate", Data.Date(ev.Start)), new XElement("description", ev.Description),
                new XElement("attendance", ev.Attendance.Values.Count(s => s == 0)),
                new XElement("tag", "lastfm:event=" + ev.Id), new XElement("url", Url(call, "event", ev.Id.ToString())));
        }

        /// <summary>Items numbered with rank attributes, 1 first.</summary>
        internal static IEnumerable<XElement> Ranked(IEnumerable<XElement> items)
        {
            return items.Select((x, i) => { x.Add(new XAttribute("rank", i + 1)); return x; });
        }

        /// <summary>Tags ranked by count as tag elements with count.</summary>
        static IEnumerable<XElement> TopTagElements(Call call, IEnumerable<TagRef> tags)
        {
            return Data.RankTags(tags).Select(p => TagElement(call, p.Key, new XElement("count", p.Value)));
        }
        #endregion

        #region Paging
        /// <summary>One page (page, limit parameters) of the items in an element named strName with the page attributes.</summary>
        static XElement PagedElement<T>(Call call, string strName, IList<T> items, int iDefaultLimit, Func<T, XElement> make, params object[] aoAttributes)
        {
            int iPage = call.Int("page", 1), iLimit = call.Int("limit", iDefaultLimit);
            return new XElement(strName, aoAttributes, new XAttribute("page", iPage), new XAttribute("perPage", iLimit),
                new XAttribute("totalPages", (items.Count + iLimit - 1) / iLimit), new XAttribute("total", items.Count),
                items.Skip((iPage - 1) * iLimit).Take(iLimit).Select(make));
        }

        /// <summary>A search answer: one page (page, limit; 30 a page) of the matches in opensearch form.</summary>
        static XElement SearchResults<T>(Call call, string strFor, string strMatches, IList<T> items, Func<T, XElement> make)
        {
            int iPage = call.Int("page", 1), iLimit = call.Int("limit", 30);
            return new XElement("results", new XAttribute("for", strFor), new XAttribute(XNamespace.Xmlns + "opensearch", xnsOpenSearch),
                new XElement(xnsOpenSearch + "Query", new XAttribute("role", "request"), new XAttribute("searchTerms", strFor), new XAttribute("startPage", iPage)),
                new XElement(xnsOpenSearch + "totalResults", items.Count),
                new XElement(xnsOpenSearch + "startIndex", (iPage - 1) * iLimit),
                new XElement(xnsOpenSearch + "itemsPerPage", iLimit),
                new XElement(strMatches, items.Skip((iPage - 1) * iLimit).Take(iLimit).Select(make)));
        }

        /// <summary>The items whose name holds the text, those that start with it first, then the most listened.</summary>
        static List<T> Matches<T>(IEnumerable<T> items, string strText, Func<T, string> name, Func<T, int> listeners)
        {
            return items.Where(i => name(i).IndexOf(strText, StringComparison.OrdinalIgnoreCase) >= 0)
                .OrderByDescending(i => name(i).StartsWith(strText, StringComparison.OrdinalIgnoreCase)).ThenByDescending(listeners).ToList();
        }
        #endregion

        #region User tag writes
        /// <summary>The session user's tags (tags, comma separated, at most 10) are added to the item's tags.</summary>
        static object AddTags(Call call, List<TagRef> tags)
        {
            string[] astrTags = call.Required("tags").Split(',').Select(t => t.Trim().ToLowerInvariant()).Where(t => t.Length > 0).ToArray();
            if (astrTags.Length > 10) throw new LfmException(6, "Invalid parameters - at most 10 tags");
            foreach (string strTag in astrTags)
                if (!tags.Any(t => t.User == call.User.Name && t.Name == strTag)) tags.Add(new TagRef { Name = strTag, User = call.User.Name });
            return null;
        }

        static object RemoveTag(Call call, List<TagRef> tags)
        {
            string strTag = call.Required("tag");
            tags.RemoveAll(t => t.User == call.User.Name && string.Equals(t.Name, strTag, StringComparison.OrdinalIgnoreCase));
            return null;
        }

        /// <summary>The tags the user (user parameter, else the session's) gave the item.</summary>
        static XElement UserTags(Call call, List<TagRef> tags, params object[] aoAttributes)
        {
            User user = UserOf(call, "user");
            return new XElement("tags", aoAttributes, tags.Where(t => t.User == user.Name).Select(t => TagElement(call, t.Name)));
        }

        /// <summary>The session user shares the item with users or e-mail addresses (recipient, comma separated, at most 10).</summary>
        static object ShareItem(Call call, object oItem)
        {
            List<string> lstRecipients = call.Required("recipient").Split(',').Select(r => r.Trim()).Where(r => r.Length > 0).ToList();
            if (lstRecipients.Count > 10 || lstRecipients.Any(r => !r.Contains("@") && call.Data.FindUser(r) == null))
                throw new LfmException(6, "Invalid parameters - Invalid recipient");
            // The share is only recorded in call.Data.Shares and is never delivered. Last.fm sends
            // it to the recipients' inboxes or e-mail addresses.
            call.Data.Shares.Add(new Share { From = call.User.Name, Item = oItem, Recipients = lstRecipients, Message = call["message"], Date = DateTime.Now });
            return null;
        }
        #endregion
    }
}
