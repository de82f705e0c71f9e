/*
 * Shows one thumbnail as an image above a bold caption in a 135×192 control. Image passes straight
 * through to the inner image control, Name reads and writes the caption text, and Filename is held
 * in a field for callers to read back.
 */
using System.Windows.Forms;

namespace MyMediaPlayer.Net 
{
    public class ctlThumbnailItem : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Filename is independent of the caption: setting one never changes the other.
        /// </summary>
        protected string strFilename;
        
        public ctlThumbnailItem()
        {
			InitializeComponent();
		}

        public string Filename
        {
            get
            {
                return strFilename;
            }
            set
            {
                strFilename = value;
            }
        }

        /// <summary>
        /// This Name hides Control.Name and returns the label text, so code holding the control
        /// through a Control reference gets the designer name instead.
        /// </summary>
        public string Name
        {
            get
            {
                return lblFilename.Text;
            }
            set
            {
                lblFilename.Text = value;
            }
        }
        public System.Drawing.Image Image
        {
            get
            {
                return imgThumbnail.Image;
            }
            set
            {
                imgThumbnail.Image = value;
            }
        }

		#region Component Designer generated code
		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing && components != null )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.Label lblFilename;
        private ctlImage imgThumbnail;

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblFilename = new System.Windows.Forms.Label();
            this.imgThumbnail = new MyMediaPlayer.Net.ctlImage();
            this.SuspendLayout();
            // 
            // lblFilename
            // 
            this.lblFilename.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblFilename.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblFilename.Location = new System.Drawing.Point(3, 134);
            this.lblFilename.Name = "lblFilename";
            this.lblFilename.Size = new System.Drawing.Size(128, 30);
            this.lblFilename.TabIndex = 6;
            this.lblFilename.Text = "Filename";
            this.lblFilename.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // imgThumbnail
            // 
            this.imgThumbnail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.imgThumbnail.Cursor = System.Windows.Forms.Cursors.Hand;
            this.imgThumbnail.Image = null;
            this.imgThumbnail.ImageAlignment = MyMediaPlayer.Net.ctlImage.Alignment.TopLeft;
            this.imgThumbnail.ImageDisplayMode = MyMediaPlayer.Net.ctlImage.DisplayMode.StretchedKeepAspectRatio;
            this.imgThumbnail.ImageRotateAmount = MyMediaPlayer.Net.ctlImage.RotateAmount.Rotate360;
            this.imgThumbnail.Location = new System.Drawing.Point(3, 3);
            this.imgThumbnail.Name = "imgThumbnail";
            this.imgThumbnail.Size = new System.Drawing.Size(128, 128);
            this.imgThumbnail.TabIndex = 5;
            // 
            // ctlThumbnailItem
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lblFilename);
            this.Controls.Add(this.imgThumbnail);
            this.Name = "ctlThumbnailItem";
            this.Size = new System.Drawing.Size(135, 192);
            this.ResumeLayout(false);

        }
		#endregion
	}
}
