/*
 * Reads and writes a playlist as one file path per line, turning each non-empty line into a
 * MediaItem and writing items back in list order.
 */
using System;
using System.IO;

namespace Playlists
{
    public class PlainText : Playlist
    {
        public override void Load(string Filename)
        {
            using (StreamReader sr = File.OpenText(Filename))
            {
                String strLine;
                while ((strLine = sr.ReadLine()) != null)
                {
                    // Only truly empty lines are skipped; a line of spaces still becomes an item.
                    if (strLine != string.Empty) colItems.Add(new MediaItem(strLine));
                }
            }
        }

        public override void Save(string Filename)
        {
            using (StreamWriter sw = File.CreateText(Filename))
            {
                foreach (MediaItem mediaItem in colItems)
                {
                    string s = mediaItem.Filename;
                    s = MyUtils.StringUtils.GetRelativePath(Filename, s);
                    // When no relative path comes back, the stored filename is written unchanged.
                    if (s == string.Empty) s = mediaItem.Filename;
                    sw.WriteLine(s);
                }
                sw.Close();
            }
        }
    }
}
