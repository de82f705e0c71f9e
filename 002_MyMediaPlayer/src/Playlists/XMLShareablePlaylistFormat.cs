using System;
using System.Xml.Linq;

namespace Playlists
{
    /// <summary>
    /// XSPF playlist (.xspf): "track" elements in the xspf.org namespace, each with its file as a
    /// URI in "location" (relative to the playlist or "file:///..."), a "title" and a "duration"
    /// in milliseconds.
    /// </summary>
    public class XMLShareablePlaylistFormat : Playlist
    {
        protected static readonly XNamespace ns = "http://xspf.org/ns/0/";

        public override void Load(string Filename)
        {
            XDocument doc = XDocument.Load(Filename);
            foreach (XElement xTrack in doc.Descendants(ns + "track"))
            {
                string strLocation = (string)xTrack.Element(ns + "location");
                // A track may name no location at all
                if (strLocation == null)
                    continue;

                Uri uri;
                if (!Uri.TryCreate(strLocation, UriKind.Absolute, out uri))
                    strLocation = Uri.UnescapeDataString(strLocation);
                else if (uri.IsFile)
                    strLocation = uri.LocalPath;
                colItems.Add(new WinampMediaItem(strLocation, ((int?)xTrack.Element(ns + "duration") ?? 0) / 1000, (string)xTrack.Element(ns + "title") ?? ""));
            }
        }

        public override void Save(string Filename)
        {
            XElement xTrackList = new XElement(ns + "trackList");
            foreach (WinampMediaItem witem in colItems)
            {
                string strLocation = GetRelativeFilename(Filename, witem.Filename);
                Uri uri;
                // A relative path becomes a relative URI
                if (Uri.TryCreate(strLocation, UriKind.Absolute, out uri))
                    strLocation = uri.AbsoluteUri;
                else
                    strLocation = Uri.EscapeUriString(strLocation.Replace('\\', '/'));

                XElement xTrack = new XElement(ns + "track", new XElement(ns + "location", strLocation));
                if (witem.Title != String.Empty)
                    xTrack.Add(new XElement(ns + "title", witem.Title));
                if (witem.Duration > 0)
                    xTrack.Add(new XElement(ns + "duration", witem.Duration * 1000));
                xTrackList.Add(xTrack);
            }
            new XDocument(new XElement(ns + "playlist", new XAttribute("version", 1), xTrackList)).Save(Filename);
        }
    }
}
