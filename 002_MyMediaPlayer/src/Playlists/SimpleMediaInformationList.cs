using System;
using System.Xml.Linq;

namespace Playlists
{
    /// <summary>
    /// SMIL playlist (.smi, .smil): the media elements ("audio", "video", "ref" ...) in its body
    /// name their files in "src".
    /// </summary>
    public class SimpleMediaInformationList : Playlist
    {
        public override void Load(string Filename)
        {
            XDocument doc = XDocument.Load(Filename);
            foreach (XElement xMedia in doc.Root.Descendants())
            {
                if (xMedia.Attribute("src") != null)
                    colItems.Add(new MediaItem((string)xMedia.Attribute("src")));
            }
        }

        public override void Save(string Filename)
        {
            Save(Filename, "ref", null);
        }

        /// <summary>
        /// Writes "smil/body/seq" with one strMediaElement per file, after xProlog if there is one.
        /// </summary>
        protected void Save(string Filename, string strMediaElement, XProcessingInstruction xProlog)
        {
            XElement xSeq = new XElement("seq");
            foreach (MediaItem item in colItems)
                xSeq.Add(new XElement(strMediaElement, new XAttribute("src", GetRelativeFilename(Filename, item.Filename))));

            XDocument doc = new XDocument(new XElement("smil", new XElement("head"), new XElement("body", xSeq)));
            if (xProlog != null)
                doc.AddFirst(xProlog);
            doc.Save(Filename);
        }
    }
}
