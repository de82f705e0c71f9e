using System;
using System.Linq;
using System.Xml.Linq;

namespace Playlists
{
    /// <summary>
    /// Windows Media redirector (.asx, .wax, .wvx, .wmx): "asx" with one "entry" per file, its
    /// path in the "href" of its first "ref", a "title" and a "duration" as "hh:mm:ss".
    /// </summary>
    public class WindowsMediaRedirector : Playlist
    {
        public override void Load(string Filename)
        {
            XDocument doc = XDocument.Load(Filename);
            // ASX names are not case sensitive ("Entry", "REF HREF=" ...): read them in lower case
            foreach (XElement x in doc.Root.DescendantsAndSelf().ToList())
            {
                x.Name = x.Name.LocalName.ToLower();
                x.ReplaceAttributes(x.Attributes().Select(a => new XAttribute(a.Name.LocalName.ToLower(), a.Value)).ToList());
            }

            foreach (XElement xEntry in doc.Root.Elements("entry"))
            {
                XElement xRef = xEntry.Element("ref");
                if (xRef == null)
                    continue;
                XElement xDuration = xEntry.Element("duration");
                int iDuration = (xDuration == null) ? 0 : (int)TimeSpan.Parse((string)xDuration.Attribute("value")).TotalSeconds;
                colItems.Add(new WinampMediaItem((string)xRef.Attribute("href"), iDuration, ((string)xEntry.Element("title") ?? "").Trim()));
            }
        }

        public override void Save(string Filename)
        {
            XElement xAsx = new XElement("asx", new XAttribute("version", "3.0"));
            foreach (WinampMediaItem witem in colItems)
            {
                XElement xEntry = new XElement("entry");
                if (witem.Title != String.Empty)
                    xEntry.Add(new XElement("title", witem.Title));
                if (witem.Duration > 0)
                    xEntry.Add(new XElement("duration", new XAttribute("value", TimeSpan.FromSeconds(witem.Duration).ToString())));
                xEntry.Add(new XElement("ref", new XAttribute("href", GetRelativeFilename(Filename, witem.Filename))));
                xAsx.Add(xEntry);
            }
            new XDocument(xAsx).Save(Filename);
        }
    }
}
