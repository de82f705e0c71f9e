using System;
using System.IO;
using System.Reflection;

namespace MyUtils
{
    class CommonUtils
    {
        /// <summary>
        /// Cuts a playlist line at its comment, which runs from '#' to the end of the line:
        /// "a.mp3#best" gives "a.mp3" and "#EXTM3U" gives "".
        /// </summary>
        public static string StripComments(string strLine)
        {
            return StringUtils.TerminateString(strLine, '#');
        }

        /// <summary>
        /// The stream of a resource embedded in the program, by its full name (e.g.
        /// "MyMediaPlayer.Net.Resources.cover.jpg"), or null if there is none.
        /// </summary>
        public static Stream GetEmbeddedFile(string strFullResourceName)
        {
            return Assembly.GetExecutingAssembly().GetManifestResourceStream(strFullResourceName);
        }
    }
}
