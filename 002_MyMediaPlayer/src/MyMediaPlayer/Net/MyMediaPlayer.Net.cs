/*
 * Declares the event handler signatures and the enumeration of overwrite choices used in this
 * namespace; each delegate pairs a sender with its own event-args type.
 */
namespace MyMediaPlayer.Net
{
    #region Delegates
    public delegate void PlayTrackDelegate(object sender, PlayTrackEventArgs args);
    public delegate void PlayVideoDelegate(object sender, PlayVideoEventArgs args);
    public delegate void GetCoverArtViewDataItemsDelegate(object sender, GetCoverArtViewDataItemsEventArgs args);
    public delegate void GetArtistViewDataItemsDelegate(object sender, GetArtistViewDataItemsEventArgs args);
    public delegate void AlbumChangedDelegate(object sender, AlbumChangedEventArgs args);
    public delegate void FileContextMenuChangedDelegate(object sender, FileContextMenuChangedEventArgs args);
    #endregion

    #region Enumerations

    /// <summary>
    /// Unknown is zero, so a field or array element of this type that was never assigned reads as
    /// Unknown.
    /// </summary>
    public enum FileExistsStatus
    {
            Unknown = 0,
        DontOverwriteOnce = 1,
        DontOverwriteAll = 2,
        OverwriteOnce = 3,
        OverwriteAll = 4,
        OverwriteOlderOnce = 5,
        OverwriteOlderAll = 6,
        OverwriteSmallerOnce = 7,
        OverwriteSmallerAll = 8,

    }
    #endregion
}
