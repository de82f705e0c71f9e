/*
 * Each Add reads one video's details through VideoUtils and appends a row with the name without
 * extension, the formatted duration, width x height and the full path. Double-click and Enter both
 * lead to PlaySelectedVideo, which sends the path from sub-item 3 of the selected row. MultiSelect
 * is off, so at most one row can be selected and SelectedItems[0] is that row.
 */
using System;
using System.IO;
using System.Windows.Forms;
using MyUtils;

namespace MyMediaPlayer.Net
{
    /// <summary>
    /// The videos of Now Playing as a details list: Name, Duration, Dimensions, Path. A double-click
    /// or Enter on a row raises PlayVideo for it.
    /// </summary>
    public class ctlVideoDetailsView : System.Windows.Forms.UserControl
    {
        public event PlayVideoDelegate PlayVideo;

        public ctlVideoDetailsView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// A file whose details cannot be read is listed with a duration of 0 and a size of 0 x 0.
        /// </summary>
        public void Add(string strFilename)
        {
            VideoDetails details = VideoUtils.GetVideoDetails(strFilename);

            // Name, Duration, Dimensions, Path
            ListViewItem lvNew = new ListViewItem();
            lvNew.Text = Path.GetFileNameWithoutExtension(strFilename);
            lvNew.SubItems.Add(StringUtils.GetSmallTimeFormat(details.Duration));
            // A 640 by 480 video gives "640 x 480".
            lvNew.SubItems.Add(details.Width + " x " + details.Height);
            // The path must stay at sub-item 3, because PlaySelectedVideo reads it from there.
            lvNew.SubItems.Add(strFilename);
            lstVideos.Items.Add(lvNew);
        }

        private void lstVideos_DoubleClick(object sender, EventArgs e)
        {
            PlaySelectedVideo();
        }

        private void lstVideos_KeyDown(object sender, KeyEventArgs e)
        {
            // e.Handled is not set, so the ListView's own handling of Enter still runs.
            if (e.KeyCode == Keys.Enter)
                PlaySelectedVideo();
        }

        private void PlaySelectedVideo()
        {
            // Nothing is raised when no row is selected or no handler is attached.
            if (lstVideos.SelectedItems.Count > 0 && PlayVideo != null)
                PlayVideo(this, new PlayVideoEventArgs(lstVideos.SelectedItems[0].SubItems[3].Text));
        }

        #region Component Designer generated code
        private System.Windows.Forms.ListView lstVideos;
        private System.Windows.Forms.ColumnHeader colName;
        private System.Windows.Forms.ColumnHeader colDuration;
        private System.Windows.Forms.ColumnHeader colDimensions;
        private System.Windows.Forms.ColumnHeader colPath;

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.lstVideos = new System.Windows.Forms.ListView();
            this.colName = new System.Windows.Forms.ColumnHeader();
            this.colDuration = new System.Windows.Forms.ColumnHeader();
            this.colDimensions = new System.Windows.Forms.ColumnHeader();
            this.colPath = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // lstVideos
            // 
            this.lstVideos.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colName,
            this.colDuration,
            this.colDimensions,
            this.colPath});
            this.lstVideos.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lstVideos.FullRowSelect = true;
            this.lstVideos.Location = new System.Drawing.Point(0, 0);
            this.lstVideos.MultiSelect = false;
            this.lstVideos.Name = "lstVideos";
            this.lstVideos.Size = new System.Drawing.Size(600, 400);
            this.lstVideos.TabIndex = 0;
            this.lstVideos.UseCompatibleStateImageBehavior = false;
            this.lstVideos.View = System.Windows.Forms.View.Details;
            this.lstVideos.DoubleClick += new System.EventHandler(this.lstVideos_DoubleClick);
            this.lstVideos.KeyDown += new System.Windows.Forms.KeyEventHandler(this.lstVideos_KeyDown);
            // 
            // colName
            // 
            this.colName.Text = "Name";
            this.colName.Width = 160;
            // 
            // colDuration
            // 
            this.colDuration.Text = "Duration";
            this.colDuration.Width = 70;
            // 
            // colDimensions
            // 
            this.colDimensions.Text = "Dimensions";
            this.colDimensions.Width = 90;
            // 
            // colPath
            // 
            this.colPath.Text = "Path";
            this.colPath.Width = 300;
            // 
            // ctlVideoDetailsView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lstVideos);
            this.Name = "ctlVideoDetailsView";
            this.Size = new System.Drawing.Size(600, 400);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
