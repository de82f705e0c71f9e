/*
 * Reads and writes Winamp 3 XML playlists. Load turns each entry into a WinampMediaItem with its
 * length in whole seconds. Save writes the items back with paths made relative to the playlist
 * where possible.
 */
using System;
using System.IO;
using System.Xml.Linq;

namespace Playlists
{
    /// <summary>
    /// Winamp 3 playlist (.b4s): "WinampXML" with one "entry" per file, its path in
    /// "Playstring" after "file:", its title in "Name" and its length in milliseconds.
    /// </summary>
    public class Winamp3 : Playlist
    {
        public override void Load(string Filename)
        {
            XDocument doc = XDocument.Load(Filename);
            foreach (XElement xEntry in doc.Descendants("entry"))
            {
                string strFilename = (string)xEntry.Attribute("Playstring");
                // Dropping "file:" leaves a plain path in the item; a Playstring without the
                // prefix, such as a stream URL, is kept whole.
                if (strFilename.StartsWith("file:"))
                    strFilename = strFilename.Substring(5);
                // Length is divided as an integer, so 2500 ms becomes 2 seconds; a missing Length
                // gives 0 and a missing Name an empty title.
                colItems.Add(new WinampMediaItem(strFilename, ((int?)xEntry.Element("Length") ?? 0) / 1000, (string)xEntry.Element("Name") ?? ""));
            }
        }

        public override void Save(string Filename)
        {
            XElement xPlaylist = new XElement("playlist", new XAttribute("num_entries", colItems.Count), new XAttribute("label", Path.GetFileNameWithoutExtension(Filename)));
            // The typed foreach casts every item, so each must be a WinampMediaItem, which is what
            // Load adds.
            foreach (WinampMediaItem witem in colItems)
            {
                string strFilename = GetRelativeFilename(Filename, witem.Filename);
                // Streams keep their URL; files get the "file:" prefix
                if (strFilename.IndexOf("://") < 0)
                    strFilename = "file:" + strFilename;
                XElement xEntry = new XElement("entry", new XAttribute("Playstring", strFilename));
                // An empty title and a zero duration are left out instead of being written as
                // empty elements; 215 seconds is written as 215000.
                if (witem.Title != String.Empty)
                    xEntry.Add(new XElement("Name", witem.Title));
                if (witem.Duration > 0)
                    xEntry.Add(new XElement("Length", witem.Duration * 1000));
                xPlaylist.Add(xEntry);
            }
            new XDocument(new XDeclaration("1.0", "UTF-8", "yes"), new XElement("WinampXML", xPlaylist)).Save(Filename);
        }
    }
}
