/*
 * Reads and writes Winamp-style M3U playlists into the inherited colItems collection. Load walks
 * the file line by line, keeping the duration and title from an EXTINF line until the next entry
 * line uses them. Save does the reverse, writing the header and info lines only when titles exist,
 * and writing entry paths relative to the playlist file.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using MyUtils;

namespace Playlists
{
    public class Winamp : Playlist
    {
        public override void Load(string Filename)
        {
            using (StreamReader sr = new StreamReader(Filename, System.Text.Encoding.UTF8))
            {
                int iDuration = 0;
                string strTitle = "";
                String strLine;
                // A pending duration and title attach to the next line that is still non-empty
                // after StripComments, and are then reset. For example, "#EXTINF:245,Song"
                // followed by "a.mp3" gives an item (a.mp3, 245, "Song").
                while ((strLine = sr.ReadLine()) != null)
                {
                    string strInfo = GetInfo(strLine);
                    if (strInfo.StartsWith("EXTINF")) // Can only be 'EXTINF' at this point
                    {
                        string[] aryStrings = GetExtendedInfo(strLine);
                        if (aryStrings != null && aryStrings.Length >= 2)
                        {
                            // A non-numeric duration makes Convert.ToInt32 throw, which ends the
                            // load.
                            iDuration = Convert.ToInt32(aryStrings[0]);
                            strTitle = aryStrings[1];
                        }
                    }
                    strLine = CommonUtils.StripComments(strLine); // DO THIS LAST BECAUSE THE ABOVE CALLS ARE DEPENDENT ON '#'!!!
                    if (strLine.Length > 0)
                    {
                        colItems.Add(new WinampMediaItem(strLine, iDuration, strTitle));
                        iDuration = 0;
                        strTitle = "";
                    }
                }
            }
        }

        public override void Save(string Filename)
        {
            using (StreamWriter sw = new StreamWriter(Filename))
            {
                // The cast assumes colItems holds only WinampMediaItem objects, and the header
                // depends on the first item's title alone.
                if (colItems.Count > 0 && ((WinampMediaItem)colItems[0]).Title != String.Empty)
                    sw.WriteLine("#EXTM3U");
                foreach (WinampMediaItem witem in colItems)
                {
                    // An item that has a title but a duration of 0 gets no EXTINF line, so its
                    // title is not written.
                    if (witem.Duration > 0 && witem.Title != String.Empty)
                        sw.WriteLine(String.Format("#EXTINF:{0},{1}", witem.Duration, witem.Title));
                    string strFilename = witem.Filename;
                    strFilename = StringUtils.GetRelativePath(Filename, strFilename);
                    if (strFilename == String.Empty)
                        strFilename = witem.Filename;
                    sw.WriteLine(strFilename);
                }
            }
        }

        protected static string GetInfo(string strLine)
        {
            // With no '#', IndexOf returns -1, so the whole line is returned.
            int iPos = strLine.IndexOf('#');
            return strLine.Substring(iPos + 1);
        }

        protected static string[] GetExtendedInfo(string strLine)
        {
            int iPos = strLine.IndexOf(':');
            if (iPos >= 0)
            {
                strLine = strLine.Remove(0, iPos + 1);
                // The split makes at most two parts, so commas inside the title stay in it: "12,A,
                // B" gives "12" and "A, B".
                return strLine.Split(new char[] { ',' }, 2);
            }
            return null;
        }
    }

    class WinampMediaItem : MediaItem
    {
        protected int iDuration;
        protected string strTitle;

        WinampMediaItem() { }

        public WinampMediaItem(string Filename, int Duration, string Title)
        {
            this.Filename = Filename;
            iDuration = Duration;
            strTitle = Title;
        }

        public int Duration { get { return iDuration; } }
        public string Title { get { return strTitle; } }
    }
}
