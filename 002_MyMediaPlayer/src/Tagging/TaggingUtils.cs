/*
 * Picks a tag reader by the file's extension and loads it. Any failure, and any tag without a
 * title, artist or album, is turned into null, so callers have a single case for no usable tag.
 */
using System;
using System.IO;

namespace Tagging
{
    class TaggingUtils
    {
        /// <summary>
        /// Loads the tag of the file with the tag class of its extension. Gives null when the
        /// extension has no tag class, the file can't be read, or it holds no title, artist or
        /// album.
        /// </summary>
        public static Tag LoadTag(string strFilename)
        {
            Tag tag = null;

            // The extension is lower-cased, so "SONG.MP3" is handled like "song.mp3". A name
            // without an extension gives "", which matches no case and leaves tag null.
            switch (Path.GetExtension(strFilename).ToLower())
            {
                case ".mp1":
                case ".mp1a":
                case ".mp2":
                case ".mp2a":
                case ".mp3":
                case ".mp3pro":
                case ".mpa":
                    tag = new ID3v2();
                    break;
                case ".m4a":
                case ".m4b":
                case ".m4p":
                case ".mp4":
                case ".aac":
                    tag = new MP4();
                    break;
                case ".flac":
                    tag = new FLAC();
                    break;
                case ".wma":
                case ".wmv":
                case ".asf":
                    tag = new WMA();
                    break;
                case ".wav":
                    tag = new WAVE();
                    break;
                case ".aif":
                case ".aiff":
                case ".aifc":
                    tag = new AIFF();
                    break;
                case ".ra":
                case ".rm":
                    tag = new RealAudio();
                    break;
                case ".ape":
                case ".apl":
                case ".mpc":
                case ".mpp":
                case ".wv":
                case ".ofr":
                case ".tta":
                    tag = new APE();
                    break;
            }

            if (tag != null)
            {
                // Any exception from Load gives null. That covers a missing or unreadable file as
                // well as a malformed tag.
                try
                {
                    tag.Load(strFilename);
                }
                catch
                {
                    tag = null;
                }

                // A tag that loaded but has none of the three fields counts as no tag, so one with
                // only a genre or a year is dropped.
                if (tag != null && String.IsNullOrEmpty(tag.Title) && String.IsNullOrEmpty(tag.Artist) && String.IsNullOrEmpty(tag.Album))
                    tag = null;
            }

            return tag;
        }
    }
}
