using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;

namespace MyMediaPlayer.Net
{
    /// <summary>
    /// Copies the files into the folder as soon as it is shown, one by one with a progress bar,
    /// and closes when done. A file already in the folder is left or replaced as the user answers
    /// in frmFileExists; an "All" answer is kept for the files that follow. frmMoveFiles moves
    /// instead of copying and shares all the rest.
    /// </summary>
    public class frmCopyFiles : Form
    {
        protected List<string> lstFilenames;
        protected string strFolder;
        // The "All" answer once given; while Unknown each file that exists asks again.
        protected FileExistsStatus fesAll = FileExistsStatus.Unknown;
        protected bool bBusy = false;
        protected bool bCancel = false;

        /// <summary>
        /// Asks what to do with the file (its place in the folder) that is already there. Shows
        /// frmFileExists; tests put their own answers here.
        /// </summary>
        internal Func<string, FileExistsStatus> AskFileExists;

        public frmCopyFiles(List<string> filenames, string folder)
        {
            InitializeComponent();

            lstFilenames = filenames;
            strFolder = folder;
            AskFileExists = AskFileExistsDialog;
        }

        private FileExistsStatus AskFileExistsDialog(string strDestination)
        {
            using (frmFileExists frmFileExistsTemp = new frmFileExists(strDestination))
            {
                frmFileExistsTemp.ShowDialog(this);
                return frmFileExistsTemp.Status;
            }
        }

        /// <summary>
        /// Works through the files on the UI thread, letting the window paint and the Cancel
        /// button work between files.
        /// </summary>
        internal void ProcessFiles()
        {
            bBusy = true;
            pbarProgress.Maximum = lstFilenames.Count;

            for (int iFile = 0; iFile < lstFilenames.Count && bCancel == false; iFile++)
            {
                lblFilename.Text = lstFilenames[iFile];
                Application.DoEvents();

                try
                {
                    ProcessFile(lstFilenames[iFile], Path.Combine(strFolder, Path.GetFileName(lstFilenames[iFile])));
                }
                catch (Exception ex) when ((ex is IOException) || (ex is UnauthorizedAccessException))
                {
                    // The file is skipped, the others go on.
                    MessageBox.Show(this, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }

                pbarProgress.Value = iFile + 1;
            }

            bBusy = false;
        }

        private void ProcessFile(string strSource, string strDestination)
        {
            // A file already in the folder is its own destination: nothing to do.
            if (Path.GetFullPath(strSource) == Path.GetFullPath(strDestination))
                return;

            if (File.Exists(strDestination))
            {
                FileExistsStatus fes = fesAll;

                if (fes == FileExistsStatus.Unknown)
                {
                    fes = AskFileExists(strDestination);

                    switch (fes)
                    {
                        case FileExistsStatus.DontOverwriteAll:
                        case FileExistsStatus.OverwriteAll:
                        case FileExistsStatus.OverwriteOlderAll:
                        case FileExistsStatus.OverwriteSmallerAll:
                            fesAll = fes;
                            break;
                    }
                }

                if (IsOverwrite(fes, strSource, strDestination) == false)
                    return;
            }

            TransferFile(strSource, strDestination);
        }

        /// <summary>
        /// Whether the answer lets the source replace the file already at the destination. Older
        /// compares the last write times, smaller the lengths, of the file there against the source.
        /// No answer (the dialog closed) leaves the file there.
        /// </summary>
        private static bool IsOverwrite(FileExistsStatus fes, string strSource, string strDestination)
        {
            switch (fes)
            {
                case FileExistsStatus.OverwriteOnce:
                case FileExistsStatus.OverwriteAll:
                    return true;
                case FileExistsStatus.OverwriteOlderOnce:
                case FileExistsStatus.OverwriteOlderAll:
                    return File.GetLastWriteTimeUtc(strDestination) < File.GetLastWriteTimeUtc(strSource);
                case FileExistsStatus.OverwriteSmallerOnce:
                case FileExistsStatus.OverwriteSmallerAll:
                    return new FileInfo(strDestination).Length < new FileInfo(strSource).Length;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Puts the source at the destination, replacing what is there.
        /// </summary>
        protected virtual void TransferFile(string strSource, string strDestination)
        {
            File.Copy(strSource, strDestination, true);
        }

        private void frmCopyFiles_Shown(object sender, EventArgs e)
        {
            ProcessFiles();
            Close();
        }

        private void frmCopyFiles_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Closed while working: stop after the current file, ProcessFiles' caller closes.
            if (bBusy == true)
            {
                bCancel = true;
                e.Cancel = true;
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            bCancel = true;
        }

        #region Windows Form Designer generated code
        private System.Windows.Forms.Label lblFilename;
        private System.Windows.Forms.ProgressBar pbarProgress;
        private System.Windows.Forms.Button btnCancel;

        private void InitializeComponent()
        {
            this.lblFilename = new System.Windows.Forms.Label();
            this.pbarProgress = new System.Windows.Forms.ProgressBar();
            this.btnCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lblFilename
            // 
            this.lblFilename.AutoEllipsis = true;
            this.lblFilename.Location = new System.Drawing.Point(12, 9);
            this.lblFilename.Name = "lblFilename";
            this.lblFilename.Size = new System.Drawing.Size(376, 18);
            this.lblFilename.TabIndex = 0;
            // 
            // pbarProgress
            // 
            this.pbarProgress.Location = new System.Drawing.Point(12, 32);
            this.pbarProgress.Name = "pbarProgress";
            this.pbarProgress.Size = new System.Drawing.Size(376, 20);
            this.pbarProgress.TabIndex = 1;
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(313, 62);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 2;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // frmCopyFiles
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(400, 95);
            this.Controls.Add(this.lblFilename);
            this.Controls.Add(this.pbarProgress);
            this.Controls.Add(this.btnCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmCopyFiles";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Copying Files";
            this.Shown += new System.EventHandler(this.frmCopyFiles_Shown);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmCopyFiles_FormClosing);
            this.ResumeLayout(false);
        }
        #endregion
    }
}
