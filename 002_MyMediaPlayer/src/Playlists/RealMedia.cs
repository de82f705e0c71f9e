/*
 * Reads and writes a playlist stored as one media path per line, filling from and writing out the
 * inherited colItems collection.
 */
using System;
using System.IO;

namespace Playlists
{
    class RealMedia : Playlist
    {
        public override void Load(string Filename)
        {
            using (StreamReader sr = System.IO.File.OpenText(Filename))
            {
                string strLine;

                // Lines that are blank once comments are stripped are skipped; other lines are
                // added untrimmed, appended to whatever colItems already holds.
                while ((strLine = sr.ReadLine()) != null)
                {
                    strLine = MyUtils.CommonUtils.StripComments(strLine);

                    if (strLine.Trim().Length > 0)
                        colItems.Add(new MediaItem(strLine));
                }
            }
        }

        public override void Save(string Filename)
        {
            using (System.IO.StreamWriter sw = new System.IO.StreamWriter(Filename))
            {
                string strFilename;
                foreach (MediaItem item in colItems)
                {
                    strFilename = item.Filename;
                    strFilename = MyUtils.StringUtils.GetRelativePath(Filename,strFilename);
                    // An empty relative result falls back to the item's stored path, so every item
                    // still yields one line.
                    if (strFilename == string.Empty)
                        strFilename = item.Filename;
                    sw.WriteLine(strFilename);
                }
            }
        }
    }
}
