namespace MyMediaPlayer.Net
{
    /// <summary>
    /// Arguments for the AlbumChanged event: the album of the cover that was picked
    /// </summary>
    public class AlbumChangedEventArgs
    {
        protected string strAlbum;

        public AlbumChangedEventArgs(string Album)
        {
            strAlbum = Album;
        }

        public string Album { get { return strAlbum; } }
    }
}
