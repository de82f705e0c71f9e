/*
 * Shows one album as a cover, a bold name label and a details list of its tracks, and turns the
 * user's actions on that list into events for the form. A double-click or Enter raises PlayTrack
 * with the file in the fifth column, the album's place among its siblings and the row's index.
 * Ctrl+Left and Ctrl+Right raise PrevTrack and NextTrack. A right press raises
 * FileContextMenuChanged, saying whether it landed on a row. Once the control is put in a parent,
 * the list uses that parent's context menu.
 */
using System;
using System.Windows.Forms;

namespace MyMediaPlayer.Net
{
    /// <summary>
    /// One album of the album view: its cover, its name and its tracks (Title, Artist, Time,
    /// Album, Filename). Playing, moving on and the file menu are left to the form through events.
    /// </summary>
    public class ctlAlbumItem : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Raised only when a row has focus and someone is listening.
        /// </summary>
        public event PlayTrackDelegate PlayTrack;
        public event EventHandler NextTrack;
        public event EventHandler PrevTrack;
        public event FileContextMenuChangedDelegate FileContextMenuChanged;

        public ctlAlbumItem()
        {
            InitializeComponent();
        }

        public string Album
        {
            get
            {
                return lblAlbum.Text;
            }
            set
            {
                lblAlbum.Text = value;
            }
        }

        public System.Drawing.Image Cover
        {
            get
            {
                return picCover.Image;
            }
            set
            {
                picCover.Image = value;
            }
        }

        /// <summary>
        /// The live rows of the list. Each row must have five subitems in column order, since
        /// playing reads the filename from SubItems[4].
        /// </summary>
        public ListView.ListViewItemCollection Tracks
        {
            get
            {
                return lstTracks.Items;
            }
        }

        public ListView.SelectedListViewItemCollection SelectedTracks
        {
            get
            {
                return lstTracks.SelectedItems;
            }
        }

        public ListViewItem FocusedItem
        {
            get
            {
                return lstTracks.FocusedItem;
            }
        }

        /// <summary>
        /// Lets the form tell whether keyboard focus is in this album's list rather than another
        /// album's.
        /// </summary>
        public bool IsTracksFocused
        {
            get
            {
                return lstTracks.Focused;
            }
        }

        /// <summary>
        /// The track list takes the menu of the panel the album is put in.
        /// </summary>
        protected override void OnParentChanged(EventArgs e)
        {
            base.OnParentChanged(e);
            if (Parent != null)
                lstTracks.ContextMenuStrip = Parent.ContextMenuStrip;
        }

        /// <summary>
        /// The control must have a parent here, because the index is read from Parent.Controls.
        /// </summary>
        private void lstTracks_DoubleClick(object sender, EventArgs e)
        {
            // The control index is this album's place in its panel.
            if (lstTracks.FocusedItem != null && PlayTrack != null)
                PlayTrack(this, new PlayTrackEventArgs(lstTracks.FocusedItem.SubItems[4].Text, Parent.Controls.GetChildIndex(this), lstTracks.FocusedItem.Index));
        }

        private void lstTracks_KeyDown(object sender, KeyEventArgs e)
        {
            // Same keys as the Now Playing list: Enter plays, Ctrl+Left and Ctrl+Right move.
            if (e.KeyCode == Keys.Return)
                lstTracks_DoubleClick(lstTracks, EventArgs.Empty);
            else if (e.KeyCode == Keys.Left && e.Control && PrevTrack != null)
                PrevTrack(this, EventArgs.Empty);
            else if (e.KeyCode == Keys.Right && e.Control && NextTrack != null)
                NextTrack(this, EventArgs.Empty);
        }

        /// <summary>
        /// Raised on each right press, before the menu opens: a press on a row gives true, while a
        /// press on empty space below the last row gives false.
        /// </summary>
        private void lstTracks_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right && FileContextMenuChanged != null)
                FileContextMenuChanged(this, new FileContextMenuChangedEventArgs(lstTracks.GetItemAt(e.X, e.Y) != null));
        }

        #region Component Designer generated code
        private System.Windows.Forms.PictureBox picCover;
        private System.Windows.Forms.Label lblAlbum;
        /// <summary>
        /// Shown in Details view with full-row selection, and the selection stays visible when
        /// focus moves to another album.
        /// </summary>
        private System.Windows.Forms.ListView lstTracks;
        private System.Windows.Forms.ColumnHeader colTitle;
        private System.Windows.Forms.ColumnHeader colArtist;
        private System.Windows.Forms.ColumnHeader colTime;
        private System.Windows.Forms.ColumnHeader colAlbum;
        /// <summary>
        /// The fifth column, index 4, which holds the path that PlayTrack carries.
        /// </summary>
        private System.Windows.Forms.ColumnHeader colFilename;

        /// <summary>
        /// The cover sits at the left in a 128 by 128 box. The label and list start at x = 137, and
        /// their anchors let them widen with the control while the cover stays fixed.
        /// </summary>
        private void InitializeComponent()
        {
            this.picCover = new System.Windows.Forms.PictureBox();
            this.lblAlbum = new System.Windows.Forms.Label();
            this.lstTracks = new System.Windows.Forms.ListView();
            this.colTitle = new System.Windows.Forms.ColumnHeader();
            this.colArtist = new System.Windows.Forms.ColumnHeader();
            this.colTime = new System.Windows.Forms.ColumnHeader();
            this.colAlbum = new System.Windows.Forms.ColumnHeader();
            this.colFilename = new System.Windows.Forms.ColumnHeader();
            ((System.ComponentModel.ISupportInitialize)(this.picCover)).BeginInit();
            this.SuspendLayout();
            // 
            // picCover
            // 
            this.picCover.Location = new System.Drawing.Point(3, 3);
            this.picCover.Name = "picCover";
            this.picCover.Size = new System.Drawing.Size(128, 128);
            this.picCover.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.picCover.TabStop = false;
            // 
            // lblAlbum
            // 
            this.lblAlbum.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.lblAlbum.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold);
            this.lblAlbum.Location = new System.Drawing.Point(137, 3);
            this.lblAlbum.Name = "lblAlbum";
            this.lblAlbum.Size = new System.Drawing.Size(460, 20);
            this.lblAlbum.TabIndex = 0;
            // 
            // lstTracks
            // 
            this.lstTracks.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.lstTracks.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colTitle,
            this.colArtist,
            this.colTime,
            this.colAlbum,
            this.colFilename});
            this.lstTracks.FullRowSelect = true;
            this.lstTracks.HideSelection = false;
            this.lstTracks.Location = new System.Drawing.Point(137, 26);
            this.lstTracks.Name = "lstTracks";
            this.lstTracks.Size = new System.Drawing.Size(460, 130);
            this.lstTracks.TabIndex = 1;
            this.lstTracks.View = System.Windows.Forms.View.Details;
            this.lstTracks.DoubleClick += new System.EventHandler(this.lstTracks_DoubleClick);
            this.lstTracks.KeyDown += new System.Windows.Forms.KeyEventHandler(this.lstTracks_KeyDown);
            this.lstTracks.MouseDown += new System.Windows.Forms.MouseEventHandler(this.lstTracks_MouseDown);
            // 
            // colTitle
            // 
            this.colTitle.Text = "Title";
            this.colTitle.Width = 180;
            // 
            // colArtist
            // 
            this.colArtist.Text = "Artist";
            this.colArtist.Width = 120;
            // 
            // colTime
            // 
            this.colTime.Text = "Time";
            this.colTime.Width = 60;
            // 
            // colAlbum
            // 
            this.colAlbum.Text = "Album";
            this.colAlbum.Width = 120;
            // 
            // colFilename
            // 
            this.colFilename.Text = "Filename";
            this.colFilename.Width = 300;
            // 
            // ctlAlbumItem
            // 
            this.Controls.Add(this.picCover);
            this.Controls.Add(this.lblAlbum);
            this.Controls.Add(this.lstTracks);
            this.Name = "ctlAlbumItem";
            this.Size = new System.Drawing.Size(600, 160);
            ((System.ComponentModel.ISupportInitialize)(this.picCover)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion
    }
}
