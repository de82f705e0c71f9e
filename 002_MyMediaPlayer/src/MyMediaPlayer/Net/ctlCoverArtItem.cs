/*
 * Shows one album cover filling the control, with two labels docked at the bottom, album in bold
 * and artist below it. A click on the picture, on either label or on the control itself raises
 * AlbumChanged, carrying the album name the label currently shows.
 */
using System;
using System.Windows.Forms;

namespace MyMediaPlayer.Net
{
    /// <summary>
    /// One cover of the cover art view, with its album and artist; a click on it raises
    /// AlbumChanged for its album.
    /// </summary>
    public class ctlCoverArtItem : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Carries the text of the album label, so the reported album is whatever was last set
        /// through Album.
        /// </summary>
        public event AlbumChangedDelegate AlbumChanged;

        public ctlCoverArtItem()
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

        public string Artist
        {
            get
            {
                return lblArtist.Text;
            }
            set
            {
                lblArtist.Text = value;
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
        /// Wired to the picture, both labels and the control itself, so a click on any of them
        /// reports the same album. Nothing is raised while no handler is attached.
        /// </summary>
        private void ctlCoverArtItem_Click(object sender, EventArgs e)
        {
            if (AlbumChanged != null)
                AlbumChanged(this, new AlbumChangedEventArgs(Album));
        }

        #region Component Designer generated code
        private System.Windows.Forms.PictureBox picCover;
        private System.Windows.Forms.Label lblAlbum;
        private System.Windows.Forms.Label lblArtist;

        private void InitializeComponent()
        {
            this.picCover = new System.Windows.Forms.PictureBox();
            this.lblAlbum = new System.Windows.Forms.Label();
            this.lblArtist = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.picCover)).BeginInit();
            this.SuspendLayout();
            // 
            // picCover
            // 
            this.picCover.Cursor = System.Windows.Forms.Cursors.Hand;
            this.picCover.Dock = System.Windows.Forms.DockStyle.Fill;
            this.picCover.Name = "picCover";
            this.picCover.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.picCover.TabStop = false;
            this.picCover.Click += new System.EventHandler(this.ctlCoverArtItem_Click);
            // 
            // lblAlbum
            // 
            this.lblAlbum.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.lblAlbum.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold);
            this.lblAlbum.Name = "lblAlbum";
            this.lblAlbum.Size = new System.Drawing.Size(134, 16);
            this.lblAlbum.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            this.lblAlbum.Click += new System.EventHandler(this.ctlCoverArtItem_Click);
            // 
            // lblArtist
            // 
            this.lblArtist.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.lblArtist.Name = "lblArtist";
            this.lblArtist.Size = new System.Drawing.Size(134, 16);
            this.lblArtist.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            this.lblArtist.Click += new System.EventHandler(this.ctlCoverArtItem_Click);
            // 
            // ctlCoverArtItem
            // 
            this.Controls.Add(this.picCover);
            this.Controls.Add(this.lblAlbum);
            this.Controls.Add(this.lblArtist);
            this.Name = "ctlCoverArtItem";
            this.Size = new System.Drawing.Size(134, 166);
            this.Click += new System.EventHandler(this.ctlCoverArtItem_Click);
            ((System.ComponentModel.ISupportInitialize)(this.picCover)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion
    }
}
