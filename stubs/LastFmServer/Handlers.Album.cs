// Stand-in for Last.fm's album methods (album.addTags, album.getInfo, album.getTags,
// album.removeTag, album.search), answered from the catalogue of the stand-in's data.
using System;
using System.Linq;
using System.Xml.Linq;

namespace LastFmServer
{
    public static partial class Handlers
    {
        [Method("album.addTags", NeedsSession = true, Write = true)]
        static object AlbumAddTags(Call call)
        {
            return AddTags(call, AlbumOf(call).Tags);
        }

        [Method("album.removeTag", NeedsSession = true, Write = true)]
        static object AlbumRemoveTag(Call call)
        {
            return RemoveTag(call, AlbumOf(call).Tags);
        }

        [Method("album.getTags")]
        static object AlbumGetTags(Call call)
        {
            Album album = AlbumOf(call);
            return UserTags(call, album.Tags, new XAttribute("artist", album.Artist.Name), new XAttribute("album", album.Name));
        }

        /// <summary>The album with its counts (userplaycount for username), top tags and tracks.</summary>
        [Method("album.getInfo")]
        static object AlbumGetInfo(Call call)
        {
            Album album = AlbumOf(call);
            // The album element carries no image elements. Last.fm's album.getInfo lists the cover
            // image urls by size.
            XElement x = new XElement("album", new XElement("name", album.Name), new XElement("artist", album.Artist.Name),
                new XElement("mbid", album.Mbid), new XElement("url", Url(call, "music", album.Artist.Name, album.Name)),
                new XElement("releasedate", DateTime.Parse(album.ReleaseDate).ToString("d MMM yyyy, HH:mm", System.Globalization.CultureInfo.InvariantCulture)),
                new XElement("listeners", album.Listeners), new XElement("playcount", album.Playcount));
            if (call["username"] != null) x.Add(new XElement("userplaycount", Data.PlaysOf(UserOf(call, "username"), t => t.Album == album)));
            x.Add(new XElement("toptags", TopTagElements(call, album.Tags).Take(5)),
                new XElement("tracks", Ranked(album.Tracks.Select(t => TrackElement(call, t)))));
            return x;
        }

        [Method("album.search")]
        static object AlbumSearch(Call call)
        {
            string strAlbum = call.Required("album");
            return SearchResults(call, strAlbum, "albummatches", Matches(call.Data.Albums, strAlbum, a => a.Name, a => a.Listeners),
                a => new XElement("album", new XElement("name", a.Name), new XElement("artist", a.Artist.Name), new XElement("url", Url(call, "music", a.Artist.Name, a.Name)), new XElement("mbid", a.Mbid), new XElement("streamable", 0)));
        }
    }
}
