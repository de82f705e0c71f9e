using System;
using System.Xml.Linq;

namespace Playlists
{
    /// <summary>
    /// Windows Media Player playlist (.wpl): SMIL after a "wpl" processing instruction, with a
    /// "media" element per file.
    /// </summary>
    public class WindowsMediaPlayer : SimpleMediaInformationList
    {
        public override void Save(string Filename)
        {
            Save(Filename, "media", new XProcessingInstruction("wpl", "version=\"1.0\""));
        }
    }
}
