/*
 * Asks the user to pick one answer for a file already at the destination. The message splits the
 * destination path into file name and folder. Each button passes Choose a pair of answers, and
 * Choose keeps one of them by the check box and closes the dialog. The caller reads Status once
 * ShowDialog returns.
 */
using System;
using System.Windows.Forms;

namespace MyMediaPlayer.Net
{
    /// <summary>
    /// Asks what to do with a file that is already in the folder files are copied or moved to.
    /// The button clicked gives the choice; the check box makes it the "All" choice, kept for
    /// every file after this one.
    /// </summary>
    public class frmFileExists : Form
    {
        /// <summary>
        /// Stays Unknown if the window is closed without a button; frmCopyFiles then leaves the
        /// file and asks again for the next one.
        /// </summary>
        protected FileExistsStatus fesStatus = FileExistsStatus.Unknown;

        public frmFileExists(string strFilename)
        {
            InitializeComponent();

            // For example, "C:\Music\a.mp3" shows "a.mp3" in "C:\Music"; the \n puts the question
            // on a second line.
            lblMessage.Text = string.Format("The file \"{0}\" already exists in \"{1}\".\nWhat do you want to do with it?",
                System.IO.Path.GetFileName(strFilename), System.IO.Path.GetDirectoryName(strFilename));
        }

        /// <summary>
        /// The choice made, Unknown when the dialog was closed without one.
        /// </summary>
        public FileExistsStatus Status
        {
            get
            {
                return fesStatus;
            }
        }

        private void Choose(FileExistsStatus fesOnce, FileExistsStatus fesAll)
        {
            // The check box is read at the click, so ticking it has no effect until a button is
            // pressed.
            fesStatus = chkAll.Checked ? fesAll : fesOnce;
            // No button has its own DialogResult, so setting it here is what ends the modal
            // ShowDialog.
            DialogResult = DialogResult.OK;
        }

        private void btnDontOverwrite_Click(object sender, EventArgs e)
        {
            Choose(FileExistsStatus.DontOverwriteOnce, FileExistsStatus.DontOverwriteAll);
        }

        private void btnOverwrite_Click(object sender, EventArgs e)
        {
            Choose(FileExistsStatus.OverwriteOnce, FileExistsStatus.OverwriteAll);
        }

        private void btnOverwriteOlder_Click(object sender, EventArgs e)
        {
            Choose(FileExistsStatus.OverwriteOlderOnce, FileExistsStatus.OverwriteOlderAll);
        }

        private void btnOverwriteSmaller_Click(object sender, EventArgs e)
        {
            Choose(FileExistsStatus.OverwriteSmallerOnce, FileExistsStatus.OverwriteSmallerAll);
        }

        #region Windows Form Designer generated code
        private System.Windows.Forms.Label lblMessage;
        private System.Windows.Forms.Button btnDontOverwrite;
        private System.Windows.Forms.Button btnOverwrite;
        private System.Windows.Forms.Button btnOverwriteOlder;
        private System.Windows.Forms.Button btnOverwriteSmaller;
        private System.Windows.Forms.CheckBox chkAll;

        private void InitializeComponent()
        {
            this.lblMessage = new System.Windows.Forms.Label();
            this.btnDontOverwrite = new System.Windows.Forms.Button();
            this.btnOverwrite = new System.Windows.Forms.Button();
            this.btnOverwriteOlder = new System.Windows.Forms.Button();
            this.btnOverwriteSmaller = new System.Windows.Forms.Button();
            this.chkAll = new System.Windows.Forms.CheckBox();
            this.SuspendLayout();
            // 
            // lblMessage
            // 
            this.lblMessage.Location = new System.Drawing.Point(12, 9);
            this.lblMessage.Name = "lblMessage";
            this.lblMessage.Size = new System.Drawing.Size(456, 44);
            this.lblMessage.TabIndex = 0;
            // 
            // btnDontOverwrite
            // 
            this.btnDontOverwrite.Location = new System.Drawing.Point(12, 60);
            this.btnDontOverwrite.Name = "btnDontOverwrite";
            this.btnDontOverwrite.Size = new System.Drawing.Size(108, 23);
            this.btnDontOverwrite.TabIndex = 1;
            this.btnDontOverwrite.Text = "Don't overwrite";
            this.btnDontOverwrite.Click += new System.EventHandler(this.btnDontOverwrite_Click);
            // 
            // btnOverwrite
            // 
            this.btnOverwrite.Location = new System.Drawing.Point(128, 60);
            this.btnOverwrite.Name = "btnOverwrite";
            this.btnOverwrite.Size = new System.Drawing.Size(108, 23);
            this.btnOverwrite.TabIndex = 2;
            this.btnOverwrite.Text = "Overwrite";
            this.btnOverwrite.Click += new System.EventHandler(this.btnOverwrite_Click);
            // 
            // btnOverwriteOlder
            // 
            this.btnOverwriteOlder.Location = new System.Drawing.Point(244, 60);
            this.btnOverwriteOlder.Name = "btnOverwriteOlder";
            this.btnOverwriteOlder.Size = new System.Drawing.Size(108, 23);
            this.btnOverwriteOlder.TabIndex = 3;
            this.btnOverwriteOlder.Text = "Overwrite if older";
            this.btnOverwriteOlder.Click += new System.EventHandler(this.btnOverwriteOlder_Click);
            // 
            // btnOverwriteSmaller
            // 
            this.btnOverwriteSmaller.Location = new System.Drawing.Point(360, 60);
            this.btnOverwriteSmaller.Name = "btnOverwriteSmaller";
            this.btnOverwriteSmaller.Size = new System.Drawing.Size(108, 23);
            this.btnOverwriteSmaller.TabIndex = 4;
            this.btnOverwriteSmaller.Text = "Overwrite if smaller";
            this.btnOverwriteSmaller.Click += new System.EventHandler(this.btnOverwriteSmaller_Click);
            // 
            // chkAll
            // 
            this.chkAll.AutoSize = true;
            this.chkAll.Location = new System.Drawing.Point(12, 92);
            this.chkAll.Name = "chkAll";
            this.chkAll.Size = new System.Drawing.Size(200, 17);
            this.chkAll.TabIndex = 5;
            this.chkAll.Text = "Do this for all the files that follow";
            // 
            // frmFileExists
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(480, 121);
            this.Controls.Add(this.lblMessage);
            this.Controls.Add(this.btnDontOverwrite);
            this.Controls.Add(this.btnOverwrite);
            this.Controls.Add(this.btnOverwriteOlder);
            this.Controls.Add(this.btnOverwriteSmaller);
            this.Controls.Add(this.chkAll);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmFileExists";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "File Exists";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
