using System;
using System.Collections.Generic;

namespace Playlists
{
    /// <summary>
    /// A playlist of one format. Load keeps the paths as the file writes them, so a relative
    /// path stays relative to the playlist's folder.
    /// </summary>
    public abstract class Playlist
    {
        protected List<MediaItem> colItems = new List<MediaItem>();

        public int Count
        {
            get
            {
                return colItems.Count;
            }
        }

        public MediaItem this[int iIndex]
        {
            get
            {
                return colItems[iIndex];
            }
        }

        public abstract void Load(string Filename);

        public abstract void Save(string Filename);

        /// <summary>
        /// The path relative to the playlist file where possible, else the path as it is.
        /// </summary>
        protected static string GetRelativeFilename(string strPlaylist, string strFilename)
        {
            string strRelativePath = MyUtils.StringUtils.GetRelativePath(strPlaylist, strFilename);
            if (strRelativePath == string.Empty)
                strRelativePath = strFilename;
            return strRelativePath;
        }
    }
}
