/*
 * Holds one playlist entry's file path, set through the constructor or the Filename property;
 * nothing checks it, and the parameterless constructor leaves it null.
 */
namespace Playlists
{
    /// <summary>
    /// One entry of a playlist.
    /// </summary>
    public class MediaItem
    {
        protected string strFilename;

        public MediaItem() { }

        public MediaItem(string Filename)
        {
            strFilename = Filename;
        }

        public string Filename
        {
            get
            {
                return strFilename;
            }
            set
            {
                strFilename = value;
            }
        }
    }
}
