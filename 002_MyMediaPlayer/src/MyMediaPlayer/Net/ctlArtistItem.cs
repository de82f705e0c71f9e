/*
 * Shows an artist's photo filling the control, with the name in a bold label docked at the bottom.
 * The photo and label pass their clicks on as the control's own Click, which is the event its
 * container listens to.
 */
using System;
using System.Windows.Forms;

namespace MyMediaPlayer.Net
{
    /// <summary>
    /// One photo of the artist view, with the artist's name; a click anywhere on it is a click on
    /// the item.
    /// </summary>
    public class ctlArtistItem : System.Windows.Forms.UserControl
    {
        public ctlArtistItem()
        {
            InitializeComponent();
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

        public System.Drawing.Image ArtistPhoto
        {
            get
            {
                return picArtist.Image;
            }
            set
            {
                picArtist.Image = value;
            }
        }

        /// <summary>
        /// Raises the control's own Click with the same arguments. Without this, the photo, which
        /// fills nearly the whole control, would take almost every click for itself.
        /// </summary>
        private void Part_Click(object sender, EventArgs e)
        {
            OnClick(e);
        }

        #region Component Designer generated code
        private System.Windows.Forms.PictureBox picArtist;
        private System.Windows.Forms.Label lblArtist;

        private void InitializeComponent()
        {
            this.picArtist = new System.Windows.Forms.PictureBox();
            this.lblArtist = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.picArtist)).BeginInit();
            this.SuspendLayout();
            // 
            // picArtist
            // 
            this.picArtist.Cursor = System.Windows.Forms.Cursors.Hand;
            this.picArtist.Dock = System.Windows.Forms.DockStyle.Fill;
            this.picArtist.Name = "picArtist";
            this.picArtist.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.picArtist.TabStop = false;
            this.picArtist.Click += new System.EventHandler(this.Part_Click);
            // 
            // lblArtist
            // 
            this.lblArtist.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.lblArtist.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold);
            this.lblArtist.Name = "lblArtist";
            this.lblArtist.Size = new System.Drawing.Size(128, 18);
            this.lblArtist.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            this.lblArtist.Click += new System.EventHandler(this.Part_Click);
            // 
            // ctlArtistItem
            // 
            this.Controls.Add(this.picArtist);
            this.Controls.Add(this.lblArtist);
            this.Name = "ctlArtistItem";
            this.Size = new System.Drawing.Size(128, 148);
            ((System.ComponentModel.ISupportInitialize)(this.picArtist)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion
    }
}
