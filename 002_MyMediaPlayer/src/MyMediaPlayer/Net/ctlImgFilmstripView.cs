using System;
using System.Drawing;
using System.Windows.Forms;

namespace MyMediaPlayer.Net
{
    /// <summary>
    /// The images of Now Playing as a strip of thumbnails along the bottom, with the one picked
    /// shown large above it.
    /// </summary>
    public class ctlImgFilmstripView : System.Windows.Forms.UserControl
    {
        public ctlImgFilmstripView()
        {
            InitializeComponent();
        }

        public void Add(string strFilename)
        {
            ctlThumbnailItem item = ctlImgThumbnailView.CreateThumbnailItem(strFilename);
            // Clicks land on the item's picture and caption, not on the item itself.
            foreach (Control ctl in item.Controls)
                ctl.Click += new EventHandler(Thumbnail_Click);
            fpnlFilmstrip.Controls.Add(item);

            // The first image added is shown until another is picked.
            if (imgPreview.Image == null)
                ShowImage(strFilename);
        }

        public void Clear()
        {
            // Disposing an item also takes it out of the strip.
            while (fpnlFilmstrip.Controls.Count > 0)
                fpnlFilmstrip.Controls[0].Dispose();
            ShowImage(null);
        }

        private void Thumbnail_Click(object sender, EventArgs e)
        {
            ShowImage(((ctlThumbnailItem)((Control)sender).Parent).Filename);
        }

        /// <summary>
        /// Shows a copy of the image, so the file is not held open while it is on show; null shows
        /// none.
        /// </summary>
        private void ShowImage(string strFilename)
        {
            if (imgPreview.Image != null)
                imgPreview.Image.Dispose();
            imgPreview.Image = null;

            if (strFilename != null)
            {
                using (Image img = Image.FromFile(strFilename))
                {
                    imgPreview.Image = new Bitmap(img);
                }
            }
        }

        #region Component Designer generated code
        private ctlImage imgPreview;
        private System.Windows.Forms.FlowLayoutPanel fpnlFilmstrip;

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.imgPreview = new MyMediaPlayer.Net.ctlImage();
            this.fpnlFilmstrip = new System.Windows.Forms.FlowLayoutPanel();
            this.SuspendLayout();
            // 
            // imgPreview
            // 
            this.imgPreview.BackColor = System.Drawing.SystemColors.Window;
            this.imgPreview.Dock = System.Windows.Forms.DockStyle.Fill;
            this.imgPreview.Image = null;
            this.imgPreview.ImageAlignment = MyMediaPlayer.Net.ctlImage.Alignment.Center;
            this.imgPreview.ImageDisplayMode = MyMediaPlayer.Net.ctlImage.DisplayMode.StretchedKeepAspectRatio;
            this.imgPreview.ImageRotateAmount = MyMediaPlayer.Net.ctlImage.RotateAmount.Rotate360;
            this.imgPreview.Location = new System.Drawing.Point(0, 0);
            this.imgPreview.Name = "imgPreview";
            this.imgPreview.Size = new System.Drawing.Size(600, 185);
            this.imgPreview.TabIndex = 0;
            // 
            // fpnlFilmstrip
            // 
            this.fpnlFilmstrip.AutoScroll = true;
            this.fpnlFilmstrip.BackColor = System.Drawing.SystemColors.Window;
            this.fpnlFilmstrip.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.fpnlFilmstrip.Location = new System.Drawing.Point(0, 185);
            this.fpnlFilmstrip.Name = "fpnlFilmstrip";
            this.fpnlFilmstrip.Size = new System.Drawing.Size(600, 215);
            this.fpnlFilmstrip.TabIndex = 1;
            this.fpnlFilmstrip.WrapContents = false;
            // 
            // ctlImgFilmstripView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.imgPreview);
            this.Controls.Add(this.fpnlFilmstrip);
            this.Name = "ctlImgFilmstripView";
            this.Size = new System.Drawing.Size(600, 400);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
