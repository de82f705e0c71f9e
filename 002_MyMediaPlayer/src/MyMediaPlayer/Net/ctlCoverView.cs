using System;
using System.Windows.Forms;

namespace MyMediaPlayer.Net
{
    /// <summary>
    /// The cover art view: a cover for each album; picking one asks the form for that album's
    /// files through GetCoverArtViewDataItems and lists them as the tracks.
    /// </summary>
    public class ctlCoverView : ctlTracksView
    {
        public event GetCoverArtViewDataItemsDelegate GetCoverArtViewDataItems;

        public ctlCoverView()
        {
            flpItems.ControlAdded += new ControlEventHandler(flpItems_ControlAdded);
        }

        public void Clear()
        {
            Items.Clear();
            Tracks.Clear();
        }

        private void flpItems_ControlAdded(object sender, ControlEventArgs e)
        {
            ctlCoverArtItem ctlItem = (ctlCoverArtItem)e.Control;
            ctlItem.AlbumChanged += new AlbumChangedDelegate(ctlItem_AlbumChanged);
            // The first album is shown until another is picked.
            if (Items.Count == 1)
                ctlItem_AlbumChanged(ctlItem, new AlbumChangedEventArgs(ctlItem.Album));
        }

        private void ctlItem_AlbumChanged(object sender, AlbumChangedEventArgs args)
        {
            GetCoverArtViewDataItemsEventArgs argsData = new GetCoverArtViewDataItemsEventArgs(args.Album);
            if (GetCoverArtViewDataItems != null)
                GetCoverArtViewDataItems(this, argsData);
            ShowTracks(argsData.DataItems);
        }
    }
}
