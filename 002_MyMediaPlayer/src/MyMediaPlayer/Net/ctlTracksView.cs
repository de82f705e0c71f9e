/*
 * Lays out a flow panel of tiles docked along the top and a details list of tracks filling the
 * rest. ShowTracks and flpItems are protected, so derived views add the tiles and call ShowTracks
 * with the files of the tile picked. Each row keeps its file path in sub-item 4, and a play
 * request sends that path with control index 0 and the row's index. The three events are raised
 * only when a handler is attached.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Tagging;

namespace MyMediaPlayer.Net
{
    /// <summary>
    /// What the cover view and the artists view share: a strip of tiles (Items) above the tracks
    /// of the tile last picked (Tracks: Title, Artist, Time, Album, Filename). A track plays with
    /// a double-click or Enter; Ctrl+Left and Ctrl+Right ask for the previous and next track.
    /// </summary>
    public class ctlTracksView : System.Windows.Forms.UserControl
    {
        public event PlayTrackDelegate PlayTrack;
        public event EventHandler NextTrack;
        public event EventHandler PrevTrack;

        public ctlTracksView()
        {
            InitializeComponent();
        }

        public Control.ControlCollection Items
        {
            get
            {
                return flpItems.Controls;
            }
        }

        public ListView.ListViewItemCollection Tracks
        {
            get
            {
                return lstTracks.Items;
            }
        }

        /// <summary>
        /// Replaces the tracks with a row for each file whose tag can be read; the time is filled
        /// in when the track plays.
        /// </summary>
        protected void ShowTracks(List<string> lstFiles)
        {
            // The list is cleared first, so a null list leaves the view empty rather than showing
            // the last tile's tracks.
            lstTracks.Items.Clear();
            if (lstFiles == null)
                return;
            foreach (string strFilename in lstFiles)
            {
                Tag t = TaggingUtils.LoadTag(strFilename);
                // A file whose tag cannot be loaded is skipped, so row indexes can differ from
                // positions in lstFiles: if the second of three files has no tag, the third
                // becomes row 1.
                if (t != null)
                    lstTracks.Items.Add(new ListViewItem(new string[] { t.Title, t.Artist, "Unknown", t.Album, strFilename }));
            }
        }

        /// <summary>
        /// This uses the focused row, not the selection, and sends its Filename column (sub-item
        /// 4).
        /// </summary>
        private void lstTracks_DoubleClick(object sender, EventArgs e)
        {
            // The tracks form one flat list, so the control index is 0.
            if (lstTracks.FocusedItem != null && PlayTrack != null)
                PlayTrack(this, new PlayTrackEventArgs(lstTracks.FocusedItem.SubItems[4].Text, 0, lstTracks.FocusedItem.Index));
        }

        private void lstTracks_KeyDown(object sender, KeyEventArgs e)
        {
            // e.Handled is never set, so the ListView's own handling of these keys still runs.
            if (e.KeyCode == Keys.Return)
                lstTracks_DoubleClick(lstTracks, EventArgs.Empty);
            else if (e.KeyCode == Keys.Left && e.Control && PrevTrack != null)
                PrevTrack(this, EventArgs.Empty);
            else if (e.KeyCode == Keys.Right && e.Control && NextTrack != null)
                NextTrack(this, EventArgs.Empty);
        }

        #region Component Designer generated code
        /// <summary>
        /// Protected so derived views can fill the tile strip.
        /// </summary>
        protected System.Windows.Forms.FlowLayoutPanel flpItems;
        private System.Windows.Forms.ListView lstTracks;
        private System.Windows.Forms.ColumnHeader colTitle;
        private System.Windows.Forms.ColumnHeader colArtist;
        private System.Windows.Forms.ColumnHeader colTime;
        private System.Windows.Forms.ColumnHeader colAlbum;
        private System.Windows.Forms.ColumnHeader colFilename;

        /// <summary>
        /// lstTracks is added before flpItems, so the Top strip is docked first and the Fill list
        /// takes the space left under it.
        /// </summary>
        private void InitializeComponent()
        {
            this.flpItems = new System.Windows.Forms.FlowLayoutPanel();
            this.lstTracks = new System.Windows.Forms.ListView();
            this.colTitle = new System.Windows.Forms.ColumnHeader();
            this.colArtist = new System.Windows.Forms.ColumnHeader();
            this.colTime = new System.Windows.Forms.ColumnHeader();
            this.colAlbum = new System.Windows.Forms.ColumnHeader();
            this.colFilename = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // flpItems
            // 
            this.flpItems.AutoScroll = true;
            this.flpItems.Dock = System.Windows.Forms.DockStyle.Top;
            this.flpItems.Name = "flpItems";
            this.flpItems.Size = new System.Drawing.Size(600, 190);
            this.flpItems.WrapContents = false;
            // 
            // lstTracks
            // 
            this.lstTracks.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colTitle,
            this.colArtist,
            this.colTime,
            this.colAlbum,
            this.colFilename});
            this.lstTracks.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lstTracks.FullRowSelect = true;
            this.lstTracks.HideSelection = false;
            this.lstTracks.Name = "lstTracks";
            this.lstTracks.TabIndex = 1;
            this.lstTracks.View = System.Windows.Forms.View.Details;
            this.lstTracks.DoubleClick += new System.EventHandler(this.lstTracks_DoubleClick);
            this.lstTracks.KeyDown += new System.Windows.Forms.KeyEventHandler(this.lstTracks_KeyDown);
            // 
            // colTitle
            // 
            this.colTitle.Text = "Title";
            this.colTitle.Width = 200;
            // 
            // colArtist
            // 
            this.colArtist.Text = "Artist";
            this.colArtist.Width = 150;
            // 
            // colTime
            // 
            this.colTime.Text = "Time";
            this.colTime.Width = 60;
            // 
            // colAlbum
            // 
            this.colAlbum.Text = "Album";
            this.colAlbum.Width = 150;
            // 
            // colFilename
            // 
            this.colFilename.Text = "Filename";
            this.colFilename.Width = 300;
            // 
            // ctlTracksView
            // 
            this.Controls.Add(this.lstTracks);
            this.Controls.Add(this.flpItems);
            this.Name = "ctlTracksView";
            this.Size = new System.Drawing.Size(600, 400);
            this.ResumeLayout(false);
        }
        #endregion
    }
}
