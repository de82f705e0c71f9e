/*
 * Event argument classes that carry data to handlers. One holds the file name, control index and
 * track index of a track to play, and the other holds a flag for showing the file context menu.
 * Values are set once in the constructors and exposed only through read-only properties.
 */
namespace MyMediaPlayer.Net
{
    /// <summary>
    /// Arguments for the PlayTrack event
    /// </summary>
    public class PlayTrackEventArgs
    {
        protected string strFilename;
        protected int iControlIndex;
        protected int iTrackIndex;

        /// <summary>
        /// The indices are stored as given, with no range checks.
        /// </summary>
        public PlayTrackEventArgs(string Filename, int ControlIndex, int TrackIndex)
        {
            strFilename = Filename;
            iControlIndex = ControlIndex;
            iTrackIndex = TrackIndex;
        }
        public string Filename { get { return strFilename; } }
        public int ControlIndex { get { return iControlIndex; } }
        public int TrackIndex { get { return iTrackIndex; } }
    }

    /// <summary>
    /// Arguments for the FileContextMenuChanged event
    /// </summary>
    public class FileContextMenuChangedEventArgs
    {
        protected bool bShowFileContextMenu;

        public FileContextMenuChangedEventArgs(bool ShowFileContextMenu)
        {
            bShowFileContextMenu = ShowFileContextMenu;
        }

        public bool ShowFileContextMenu { get { return bShowFileContextMenu; } }
    }
}
