using System;
using System.IO;

namespace Playlists
{
    /// <summary>
    /// Reads and writes a playlist as a "MPCPLAYLIST" header followed by "index,key,value" lines.
    /// Only "filename" entries are kept.
    /// </summary>
    class MediaPlayerClassicPlaylist : Playlist
    {
        // Mute MPC (v 1.0.0) doesn't read:
        // Title
        // Length
        // Playback positions

        public override void Load(string Filename)
        {
            using (StreamReader sr = File.OpenText(Filename))
            {
                // A file without this header loads no items and raises no error.
                if (sr.ReadLine() == "MPCPLAYLIST")
                {
                    string strLine;
                    while ((strLine = sr.ReadLine()) != null)
                    {
                        // not sure if I'll need the other data
                        // the path, the third field, may hold commas itself
                        string[] aryFields = strLine.Split(new char[] { ',' }, 3);

                        string newerpath = "";
                        // we need to grab the new path
                        if (aryFields.Length == 3 && aryFields[1].ToLower() == "filename")
                        {
                            // relative path breaks the implementation
                            newerpath = aryFields[2];

                            // The path is added as written, so a relative path written by Save is
                            // not resolved against the playlist's folder here.
                            colItems.Add(new MediaItem(newerpath));
                        }
                    }
                }
            }
        }

        public override void Save(string Filename)
        {
            using (StreamWriter outfile = new StreamWriter(Filename)) // save it
            {
                outfile.WriteLine("MPCPLAYLIST");
                for (int i = 0; i < colItems.Count; i++)
                {
                    // make filename relative to that of the playlist if possible
                    string strRelativePath = colItems[i].Filename;
                    // The playlist's own path is used as the parent, so only files below its
                    // folder are written relative to it.
                    strRelativePath = MyUtils.StringUtils.GetRelativePath(Filename, strRelativePath);
                    if (strRelativePath == string.Empty)
                        strRelativePath = colItems[i].Filename;

                    outfile.WriteLine(string.Format("{0},type,0", i + 1));
                    outfile.WriteLine(string.Format("{0},filename,{1}", i + 1, strRelativePath));
                }
            }
        }

    }
}
