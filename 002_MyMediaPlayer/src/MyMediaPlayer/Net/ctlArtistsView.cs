using System;
using System.Windows.Forms;

namespace MyMediaPlayer.Net
{
    /// <summary>
    /// The artist view: a photo for each artist; picking one asks the form for that artist's
    /// files through GetArtistViewDataItems and lists them as the tracks.
    /// </summary>
    public class ctlArtistsView : ctlTracksView
    {
        public event GetArtistViewDataItemsDelegate GetArtistViewDataItems;

        public ctlArtistsView()
        {
            flpItems.ControlAdded += new ControlEventHandler(flpItems_ControlAdded);
        }

        /// <summary>
        /// Sizes the photos so that every artist fits the width of the strip, from 128 pixels
        /// down to 48.
        /// </summary>
        public void DisplayAllArtists()
        {
            if (Items.Count == 0)
                return;
            int iSize = Math.Max(48, Math.Min(128, flpItems.ClientSize.Width / Items.Count - 6));
            foreach (ctlArtistItem ctlItem in Items)
                ctlItem.Size = new System.Drawing.Size(iSize, iSize + 20);
        }

        private void flpItems_ControlAdded(object sender, ControlEventArgs e)
        {
            e.Control.Click += new EventHandler(ctlItem_Click);
            // The first artist is shown until another is picked.
            if (Items.Count == 1)
                ctlItem_Click(e.Control, EventArgs.Empty);
        }

        private void ctlItem_Click(object sender, EventArgs e)
        {
            GetArtistViewDataItemsEventArgs argsData = new GetArtistViewDataItemsEventArgs(((ctlArtistItem)sender).Artist);
            if (GetArtistViewDataItems != null)
                GetArtistViewDataItems(this, argsData);
            ShowTracks(argsData.DataItems);
        }
    }
}
