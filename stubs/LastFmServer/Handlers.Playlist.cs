// Stand-in for Last.fm's playlist calls: playlist.create (an empty playlist of the session's user),
// playlist.addTrack (a catalogue track onto one of the user's playlists) and playlist.fetch (an
// XSPF playlist by its lastfm://playlist/ID). Writes need a session.
using System;
using System.Linq;
using System.Xml.Linq;

namespace LastFmServer
{
    public static partial class Handlers
    {
        const string strPlaylistScheme = "lastfm://playlist/";

        [Method("playlist.create", NeedsSession = true, Write = true)]
        static object PlaylistCreate(Call call)
        {
            Playlist playlist = new Playlist { Id = call.Data.Playlists.Count + 1, Title = call["title"] ?? "", Description = call["description"] ?? "", User = call.User.Name, Created = DateTime.UtcNow };
            call.Data.Playlists.Add(playlist);
            return new XElement("playlists", new XAttribute("user", playlist.User),
                new XElement("playlist",
                    new XElement("id", playlist.Id),
                    new XElement("title", playlist.Title),
                    new XElement("description", playlist.Description),
                    new XElement("date", playlist.Created.ToString("yyyy-MM-ddTHH:mm:ss")),
                    new XElement("size", playlist.Tracks.Count),
                    new XElement("streamable", 0),
                    new XElement("creator", Url(call, "user", playlist.User)),
                    new XElement("url", Url(call, "user", playlist.User, "playlists", playlist.Id.ToString()))));
        }

        [Method("playlist.addTrack", NeedsSession = true, Write = true)]
        static object PlaylistAddTrack(Call call)
        {
            Playlist playlist = FindPlaylist(call, call.Required("playlistID"));
            if (playlist.User != call.User.Name) throw new LfmException(7, "Invalid resource specified - Not your playlist");
            playlist.Tracks.Add(SocialXml.CatalogueTrack(call));
            return null;
        }

        [Method("playlist.fetch")]
        static object PlaylistFetch(Call call)
        {
            string strUrl = call.Required("playlistURL");
            Playlist playlist = FindPlaylist(call, strUrl.StartsWith(strPlaylistScheme) ? strUrl.Substring(strPlaylistScheme.Length) : "");
            return new XElement(xspf + "playlist", new XAttribute("version", 1),
                new XElement(xspf + "title", playlist.Title),
                new XElement(xspf + "annotation", playlist.Description),
                new XElement(xspf + "creator", Url(call, "user", playlist.User)),
                new XElement(xspf + "date", playlist.Created.ToString("yyyy-MM-ddTHH:mm:ss")),
                new XElement(xspf + "trackList", playlist.Tracks.Select(t => new XElement(xspf + "track",
                    new XElement(xspf + "title", t.Name),
                    new XElement(xspf + "album", t.Album == null ? "" : t.Album.Name),
                    new XElement(xspf + "creator", t.Artist.Name),
                    new XElement(xspf + "duration", t.Duration * 1000),
                    new XElement(xspf + "info", Url(call, "music", t.Artist.Name, "_", t.Name))))));
        }

        static Playlist FindPlaylist(Call call, string strId)
        {
            Playlist playlist = call.Data.Playlists.FirstOrDefault(p => p.Id.ToString() == strId);
            if (playlist == null) throw new LfmException(7, "Invalid resource specified - No such playlist");
            return playlist;
        }
    }
}
