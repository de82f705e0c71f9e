using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace MyMediaPlayer.Net
{
    /// <summary>
    /// The images of Now Playing as thumbnails, one ctlThumbnailItem a file, flowing in rows.
    /// </summary>
    public class ctlImgThumbnailView : System.Windows.Forms.UserControl
    {
        public ctlImgThumbnailView()
        {
            InitializeComponent();
        }

        public void Add(string strFilename)
        {
            fpnlThumbnails.Controls.Add(CreateThumbnailItem(strFilename));
        }

        public void Clear()
        {
            // Disposing an item also takes it out of the panel.
            while (fpnlThumbnails.Controls.Count > 0)
                fpnlThumbnails.Controls[0].Dispose();
        }

        /// <summary>
        /// The item shows a copy of the image no larger than its 128-pixel picture, so the file is
        /// not held open and a large image is not kept whole for it.
        /// </summary>
        internal static ctlThumbnailItem CreateThumbnailItem(string strFilename)
        {
            ctlThumbnailItem item = new ctlThumbnailItem();
            item.Filename = strFilename;
            item.Name = Path.GetFileName(strFilename);
            using (Image img = Image.FromFile(strFilename))
            {
                float fScale = Math.Min(1f, Math.Min(128f / img.Width, 128f / img.Height));
                item.Image = new Bitmap(img, Math.Max(1, (int)(img.Width * fScale)), Math.Max(1, (int)(img.Height * fScale)));
            }
            return item;
        }

        #region Component Designer generated code
        private System.Windows.Forms.FlowLayoutPanel fpnlThumbnails;

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.fpnlThumbnails = new System.Windows.Forms.FlowLayoutPanel();
            this.SuspendLayout();
            // 
            // fpnlThumbnails
            // 
            this.fpnlThumbnails.AutoScroll = true;
            this.fpnlThumbnails.BackColor = System.Drawing.SystemColors.Window;
            this.fpnlThumbnails.Dock = System.Windows.Forms.DockStyle.Fill;
            this.fpnlThumbnails.Location = new System.Drawing.Point(0, 0);
            this.fpnlThumbnails.Name = "fpnlThumbnails";
            this.fpnlThumbnails.Size = new System.Drawing.Size(600, 400);
            this.fpnlThumbnails.TabIndex = 0;
            // 
            // ctlImgThumbnailView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.fpnlThumbnails);
            this.Name = "ctlImgThumbnailView";
            this.Size = new System.Drawing.Size(600, 400);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
