/*
 * Lists image files in a details ListView, one row per Add call, holding the name without
 * extension, the pixel dimensions, the formatted byte size, the upper-cased extension and the full
 * path. Add opens each image only long enough to read its width and height and disposes it before
 * the row is built. Items hands out the live row collection, so callers read or remove rows
 * directly.
 */
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using MyUtils;

namespace MyMediaPlayer.Net
{
    /// <summary>
    /// The images of Now Playing as a details list: Name, Dimensions, Size, Type, Path.
    /// </summary>
    public class ctlImgDetailsView : System.Windows.Forms.UserControl
    {
        public ctlImgDetailsView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The path is kept in sub-item 4, where the filmstrip and thumbnail views read it.
        /// </summary>
        public void Add(string strFilename)
        {
            // Name, Dimensions, Size, Type, Path
            ListViewItem lvNew = new ListViewItem();
            lvNew.Text = Path.GetFileNameWithoutExtension(strFilename);
            // Image.FromFile throws for a missing file or one GDI+ cannot decode, and since that
            // happens before lstImages.Items.Add, no row is added for such a file.
            using (Image img = Image.FromFile(strFilename))
            {
                // A 1920 by 1080 picture gives "1920 x 1080".
                lvNew.SubItems.Add(img.Width + " x " + img.Height);
            }
            lvNew.SubItems.Add(StringUtils.GetByteFormat(new FileInfo(strFilename).Length));
            // ".jpeg" becomes "JPEG"; a file with no extension gets an empty Type.
            lvNew.SubItems.Add(Path.GetExtension(strFilename).TrimStart('.').ToUpper());
            lvNew.SubItems.Add(strFilename);
            lstImages.Items.Add(lvNew);
        }

        public ListView.ListViewItemCollection Items
        {
            get
            {
                // This is the list's own collection, so changes to it show at once.
                return lstImages.Items;
            }
        }

        #region Component Designer generated code
        private System.Windows.Forms.ListView lstImages;
        private System.Windows.Forms.ColumnHeader colName;
        private System.Windows.Forms.ColumnHeader colDimensions;
        private System.Windows.Forms.ColumnHeader colSize;
        private System.Windows.Forms.ColumnHeader colType;
        private System.Windows.Forms.ColumnHeader colPath;

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.lstImages = new System.Windows.Forms.ListView();
            this.colName = new System.Windows.Forms.ColumnHeader();
            this.colDimensions = new System.Windows.Forms.ColumnHeader();
            this.colSize = new System.Windows.Forms.ColumnHeader();
            this.colType = new System.Windows.Forms.ColumnHeader();
            this.colPath = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // lstImages
            // 
            this.lstImages.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colName,
            this.colDimensions,
            this.colSize,
            this.colType,
            this.colPath});
            this.lstImages.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lstImages.FullRowSelect = true;
            this.lstImages.Location = new System.Drawing.Point(0, 0);
            this.lstImages.Name = "lstImages";
            this.lstImages.Size = new System.Drawing.Size(600, 400);
            this.lstImages.TabIndex = 0;
            this.lstImages.UseCompatibleStateImageBehavior = false;
            this.lstImages.View = System.Windows.Forms.View.Details;
            // 
            // colName
            // 
            this.colName.Text = "Name";
            this.colName.Width = 160;
            // 
            // colDimensions
            // 
            this.colDimensions.Text = "Dimensions";
            this.colDimensions.Width = 90;
            // 
            // colSize
            // 
            this.colSize.Text = "Size";
            this.colSize.Width = 80;
            // 
            // colType
            // 
            this.colType.Text = "Type";
            this.colType.Width = 50;
            // 
            // colPath
            // 
            this.colPath.Text = "Path";
            this.colPath.Width = 300;
            // 
            // ctlImgDetailsView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lstImages);
            this.Name = "ctlImgDetailsView";
            this.Size = new System.Drawing.Size(600, 400);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
