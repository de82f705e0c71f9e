/*
 * Sorts files by extension into audio, image and video groups, and checks whether a folder tree
 * holds any file of a given group. Each IsSupported* method switches on the lower-cased final
 * extension. IsSupportedFormat accepts the union of the three group lists, so a new extension must
 * go into it as well as into its own group. The IsFolder* methods pass a Format value to the
 * recursive GetFirstSupportedFormat. That method picks the matching IsSupported* check and
 * searches a folder's own files before its subfolders.
 */
using System;

namespace MyUtils
{
    internal class FormatUtils
    {
        public static bool IsSupportedFormat(string strFilename)
        {
            bool b = false;

            // Only the last extension counts and case is ignored: "Song.Tar.MP3" gives ".mp3" and
            // matches. A name without an extension gives an empty string, which no case matches,
            // so the result stays false.
            switch (System.IO.Path.GetExtension(strFilename).ToLower())
            {
                case ".mp1": //MPEG-1 audio
                case ".mp1a":
                case ".mp2": //MPEG-2 audio
                case ".mp2a":
                case ".mp3": //MPEG audio layer 3
                case ".mp3pro":
                case ".m4a": //MPEG-4 audio
                case ".m4b":
                case ".m4p":
                case ".aac":
                case ".wav":
                case ".aif":
                case ".aiff":
                case ".cda":
                case ".ogg":
                case ".spx":
                case ".wma":
                case ".ofr":
                case ".ape":
                case ".apl":
                case ".mpc":
                case ".mpp":
                case ".flac":
                case ".tta":
                case ".ac3":
                case ".wv":

                case ".jpg": //JPEG image
                case ".jpeg":
                case ".gif": //GIF image
                case ".png": //PNG image
                case ".tif": //TIFF image
                case ".tiff":
                case ".bmp": //BMP image
                case ".dib":
                case ".emf": //EMF vector image
                case ".wmf": //WMF vector image

                case ".avi": //AVI video
                case ".wmv": //Windows Media video
                case ".asf":
                case ".mp4": //MPEG-4 video
                case ".mpg":
                case ".mpeg":
                case ".3gp":
                case ".3gpp":
                case ".ogm":
                case ".mkv":
                    // All three groups fall through to this one assignment; any other extension
                    // keeps the false set above.
                    b = true;
                break;
            }

            return b;
        }

        public static bool IsSupportedAudio(string strFilename)
        {
            bool b = false;

            // Same lookup as IsSupportedFormat, limited to the audio entries; the two lists are
            // kept equal by hand.
            switch (System.IO.Path.GetExtension(strFilename).ToLower())
            {
                case ".mp1": //MPEG-1 audio
                case ".mp1a":
                case ".mp2": //MPEG-2 audio
                case ".mp2a":
                case ".mp3": //MPEG audio layer 3
                case ".mp3pro":
                case ".m4a": //MPEG-4 audio
                case ".m4b":
                case ".m4p":
                case ".aac":
                case ".wav":
                case ".aif":
                case ".aiff":
                case ".cda":
                case ".ogg":
                case ".spx":
                case ".wma":
                case ".ofr":
                case ".ape":
                case ".apl":
                case ".mpc":
                case ".mpp":
                case ".flac":
                case ".tta":
                case ".ac3":
                case ".wv":
                    b = true;
                    break;
            }

            return b;
        }

        public static bool IsSupportedImage(string strFilename)
        {
            bool b = false;

            switch (System.IO.Path.GetExtension(strFilename).ToLower())
            {
                case ".jpg": //JPEG image
                case ".jpeg":
                case ".gif": //GIF image
                case ".png": //PNG image
                case ".tif": //TIFF image
                case ".tiff":
                case ".bmp": //BMP image
                case ".dib":
                case ".emf": //EMF vector image
                case ".wmf": //WMF vector image
                    b = true;
                    break;
            }

            return b;
        }

        public static bool IsSupportedVideo(string strFilename)
        {
            bool b = false;

            switch (System.IO.Path.GetExtension(strFilename).ToLower())
            {
                case ".avi": //AVI video
                case ".wmv": //Windows Media video
                case ".asf":
                case ".mp4": //MPEG-4 video
                case ".mpg":
                case ".mpeg":
                case ".3gp":
                case ".3gpp":
                case ".ogm":
                case ".mkv":
                    b = true;
                    break;
            }

            return b;
        }

        /// <summary>
        /// Selects which IsSupported* check GetFirstSupportedFormat applies.
        /// </summary>
        private enum Format
        {
            Audio,
            Image,
            Video
        }
        /// <summary>
        /// Returns the extension of the first matching file, dot included and in the file's own
        /// case, or an empty string when the whole tree has none; callers only test the result for
        /// emptiness.
        /// </summary>
        private static string GetFirstSupportedFormat(string strFolder, Format fmt)
        {
            string ext = string.Empty;

            // Directory.GetFiles and GetDirectories throw for a missing or inaccessible folder;
            // nothing here catches that, so the exception reaches the IsFolder* caller even if
            // another branch would have matched.
            string[] filelist = System.IO.Directory.GetFiles(strFolder);
            foreach (string strFile in filelist)
            {
                // The check sits at the top of the loop, so once a file has matched, the rest of
                // the listing is skipped before another file is tested.
                if (ext != string.Empty)
                    break;

                switch (fmt)
                {
                    case Format.Audio:
                        if (FormatUtils.IsSupportedAudio(strFile))
                            ext = System.IO.Path.GetExtension(strFile);
                        break;
                    case Format.Image:
                        if (FormatUtils.IsSupportedImage(strFile))
                            ext = System.IO.Path.GetExtension(strFile);
                        break;
                    case Format.Video:
                        if (FormatUtils.IsSupportedVideo(strFile))
                            ext = System.IO.Path.GetExtension(strFile);
                        break;
                }
            }

            // Subfolders are searched only when this folder's own files gave no match, and the
            // search is depth first: each recursive call finishes its files and subfolders before
            // the next sibling is tried, and the first non-empty answer stops it. Example: with
            // Format.Audio, a folder holding only notes.txt and a subfolder cd1 containing
            // track01.FLAC gives ".FLAC".
            if (ext == string.Empty)
            {
                string[] dirlist = System.IO.Directory.GetDirectories(strFolder);
                foreach (string strDir in dirlist)
                {
                    ext = GetFirstSupportedFormat(strDir, fmt);
                    if (ext != string.Empty)
                        break;
                }
            }

            return ext;
        }

        public static bool IsFolderAudio(string strFolder)
        {
            // An empty folder with no subfolders returns false.
            return (GetFirstSupportedFormat(strFolder, Format.Audio) != string.Empty);
        }
        public static bool IsFolderImage(string strFolder)
        {
            return (GetFirstSupportedFormat(strFolder, Format.Image) != string.Empty);
        }
        public static bool IsFolderVideo(string strFolder)
        {
            return (GetFirstSupportedFormat(strFolder, Format.Video) != string.Empty);
        }
    }
}
