/*
 * Reads and writes INI-style playlists with a [playlist] section holding numbered File, Title and
 * Length keys. Load takes the entry count from the first section and builds one
 * PlaylistFormatMediaItem per number from 1 upward. Save needs every item in the list to be a
 * PlaylistFormatMediaItem and writes the numbered keys, then the count and version.
 */
using System;
using System.IO;
using System.Linq;

namespace Playlists
{
    class PlaylistFormat : Playlist
    {
        public override void Load(string Filename)
        {
            IniFile ini = new IniFile();
            ini.Load(Filename);

            int iNumberOfTracks;
            try
            {
                // If NumberOfEntries fails to convert, the count falls back to the File keys
                // in the first section.
                iNumberOfTracks = Convert.ToInt32(ini.Sections[0].Values["NumberOfEntries"]);
            }
            catch
            {
                iNumberOfTracks = ini.Sections[0].Values.Keys.Count(k => k.StartsWith("File"));
            }

            for (int i = 0, iTrack = 1; iTrack <= iNumberOfTracks; i++, iTrack++)
            {
                string strFilename = "";
                string strTitle = "";
                int iLength = 0;

                // The three lookups share one try, so a failure stops the rest: if Title2 throws,
                // Length2 is never read and stays 0, and the item is still added with what was
                // found.
                try
                {
                    strFilename = ini.Sections[0].Values["File" + iTrack];
                    strTitle = ini.Sections[0].Values["Title" + iTrack];
                    iLength = Convert.ToInt32(ini.Sections[0].Values["Length" + iTrack]);
                }
                catch
                {
                }

                // An entry is appended even when its File lookup failed, leaving an empty
                // filename.
                colItems.Add(new PlaylistFormatMediaItem(strFilename, iLength, strTitle));
            }
        }

        public override void Save(string Filename)
        {
            using (StreamWriter sw = new StreamWriter(Filename))
            {
                sw.WriteLine("[playlist]");
                for (int i = 0; i < colItems.Count; i++)
                {
                    // The cast throws InvalidCastException for any other MediaItem type, such as
                    // items built by PlainText.
                    PlaylistFormatMediaItem pfi = (PlaylistFormatMediaItem)colItems[i];

                    string s = pfi.Filename;
                    s = MyUtils.StringUtils.GetRelativePath(Filename, s);
                    if (s == string.Empty) s = pfi.Filename;

                    // Keys are numbered from 1: the item at index 0 is written as File1, matching
                    // the counter Load starts from.
                    sw.WriteLine(string.Format("File{0}={1}", i + 1, s));
                    if (pfi.Title != string.Empty) sw.WriteLine(string.Format("Title{0}={1}", i + 1, pfi.Title));
                    // Title and Length lines are optional: an empty title or a duration of 0 or
                    // less is left out, and Load then ends up with a Length of 0.
                    if (pfi.Duration > 0) sw.WriteLine(string.Format("Length{0}={1}", i + 1, pfi.Duration));
                }
                // NumberOfEntries equals the list count and is what Load uses as its loop bound.
                sw.WriteLine(string.Format("NumberOfEntries={0}", colItems.Count));
                sw.WriteLine("Version=2");
            }
        }
    }
    public class PlaylistFormatMediaItem : MediaItem
    {
        protected int iDuration;
        protected string strTitle;

        /// <summary>
        /// The private parameterless constructor leaves filename, duration and title as the only
        /// way to build an item.
        /// </summary>
        private PlaylistFormatMediaItem() { }

        public PlaylistFormatMediaItem(string Filename, int Duration, string Title)
        {
            this.Filename = Filename;
            iDuration = Duration;
            strTitle = Title;
        }

        /// <summary>
        /// Duration and Title are read-only, fixed by the constructor.
        /// </summary>
        public int Duration
        {
            get
            {
                return iDuration;
            }
        }
        public string Title
        {
            get
            {
                return strTitle;
            }
        }
    }
}
