namespace MyMediaPlayer.Net
{
    /// <summary>
    /// Arguments for the PlayVideo event
    /// </summary>
    public class PlayVideoEventArgs
    {
        protected string strFilename;

        /// <summary>
        /// Carries the video file to play; fixed once built.
        /// </summary>
        public PlayVideoEventArgs(string Filename)
        {
            strFilename = Filename;
        }

        public string Filename { get { return strFilename; } }
    }
}
