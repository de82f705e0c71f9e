/*
 * GetValues gathers one file's values into an array aligned with strFields: seven tag values, then
 * format, size, duration and path. The public constructor titles the form with the file name and
 * hands that array to ShowValues, which adds one Field/Value row per field. GetValues is static
 * and internal and the parameterless constructor is protected, so another form can gather values
 * itself and fill the same list through ShowValues.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Un4seen.Bass;
using MyUtils;
using Tagging;

namespace MyMediaPlayer.Net
{
    /// <summary>
    /// Shows a file's tag fields, its format, size and duration, read only. frmGroupAudioProperties
    /// shows the same rows for several files.
    /// </summary>
    public class frmAudioProperties : Form
    {
        // The rows shown, in the order GetValues gives their values.
        protected static readonly string[] strFields = { "Title", "Artist", "Album", "Track", "Year", "Genre", "Comments", "Format", "Size", "Duration", "Filename" };

        /// <summary>
        /// Builds the controls only and leaves the list empty for a derived form to fill.
        /// </summary>
        protected frmAudioProperties()
        {
            InitializeComponent();
        }

        public frmAudioProperties(string filename)
            : this()
        {
            Text = string.Format("{0} Properties", Path.GetFileName(filename));
            ShowValues(GetValues(filename));
        }

        /// <summary>
        /// The values of the rows for one file. The tag's are blank when no tag could be read, the
        /// duration when the file can't be opened as a stream, and the size when it is gone.
        /// </summary>
        internal static string[] GetValues(string strFilename)
        {
            // Seven nulls, one for each tag field; they stay null when no tag is read, and
            // ShowValues shows null as blank.
            string[] strTagValues = new string[7];
            string strDuration = string.Empty;

            Tag t = TaggingUtils.LoadTag(strFilename);
            if (t != null)
            {
                string strTrack = string.Empty;
                // TrackNum 3 with NumTracks 12 gives "3/12", with NumTracks 0 gives "3"; a
                // TrackNum of 0 leaves it blank.
                if (t.TrackNum > 0)
                    strTrack = (t.NumTracks > 0) ? string.Format("{0}/{1}", t.TrackNum, t.NumTracks) : t.TrackNum.ToString();

                // A Year of 0 is shown blank rather than as "0".
                strTagValues = new string[] { t.Title, t.Artist, t.Album, strTrack, (t.Year > 0) ? t.Year.ToString() : string.Empty, t.Genre, t.Comments };
            }

            // Read as the library reads it: a decoding stream only for its length.
            int stream = Bass.BASS_StreamCreateFile(strFilename, 0, 0, BASSFlag.BASS_UNICODE | BASSFlag.BASS_STREAM_DECODE);
            // BASS returns a handle of 0 when the file cannot be opened, and the duration then
            // stays empty.
            if (stream != 0)
            {
                // The length in bytes is turned into seconds and rounded to the nearest whole
                // second, so 215.6 s becomes 216 before formatting.
                strDuration = StringUtils.GetSmallTimeFormat((long)Math.Round(Bass.BASS_ChannelBytes2Seconds(stream, Bass.BASS_ChannelGetLength(stream))));
                // The stream is freed as soon as its length is read, so the file is not kept open.
                Bass.BASS_StreamFree(stream);
            }

            string[] strValues = new string[strFields.Length];
            // The tag values fill indexes 0 to 6; the rest are set below.
            strTagValues.CopyTo(strValues, 0);
            strValues[7] = AudioUtils.GetTypeFormat(strFilename);
            // Without the file, index 8 stays null and shows blank.
            if (File.Exists(strFilename))
                strValues[8] = StringUtils.GetByteFormat(new FileInfo(strFilename).Length);
            strValues[9] = strDuration;
            strValues[10] = strFilename;

            return strValues;
        }

        protected void ShowValues(string[] strValues)
        {
            lvwProperties.Items.Clear();

            // strValues must hold at least strFields.Length (11) entries, or the loop indexes past
            // its end.
            for (int iField = 0; iField < strFields.Length; iField++)
                lvwProperties.Items.Add(new ListViewItem(new string[] { strFields[iField], strValues[iField] ?? string.Empty }));
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        #region Windows Form Designer generated code
        internal System.Windows.Forms.ListView lvwProperties;
        private System.Windows.Forms.ColumnHeader colField;
        private System.Windows.Forms.ColumnHeader colValue;
        private System.Windows.Forms.Button btnClose;

        /// <summary>
        /// CancelButton is btnClose, so Escape closes the form as the button does.
        /// </summary>
        private void InitializeComponent()
        {
            this.lvwProperties = new System.Windows.Forms.ListView();
            this.colField = new System.Windows.Forms.ColumnHeader();
            this.colValue = new System.Windows.Forms.ColumnHeader();
            this.btnClose = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lvwProperties
            // 
            this.lvwProperties.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lvwProperties.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colField,
            this.colValue});
            this.lvwProperties.FullRowSelect = true;
            this.lvwProperties.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.lvwProperties.Location = new System.Drawing.Point(12, 12);
            this.lvwProperties.Name = "lvwProperties";
            this.lvwProperties.Size = new System.Drawing.Size(400, 240);
            this.lvwProperties.TabIndex = 0;
            this.lvwProperties.View = System.Windows.Forms.View.Details;
            // 
            // colField
            // 
            this.colField.Text = "Field";
            this.colField.Width = 80;
            // 
            // colValue
            // 
            this.colValue.Text = "Value";
            this.colValue.Width = 300;
            // 
            // btnClose
            // 
            this.btnClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnClose.Location = new System.Drawing.Point(337, 262);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.TabIndex = 1;
            this.btnClose.Text = "Close";
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // frmAudioProperties
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(424, 297);
            this.Controls.Add(this.lvwProperties);
            this.Controls.Add(this.btnClose);
            this.MinimizeBox = false;
            this.Name = "frmAudioProperties";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Properties";
            this.ResumeLayout(false);
        }
        #endregion
    }
}
