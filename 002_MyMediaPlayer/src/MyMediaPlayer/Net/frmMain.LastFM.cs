using System;
using System.Windows.Forms;

namespace MyMediaPlayer.Net
{
    public partial class frmMain : Form
    {
        #region "Last.fm"
        /// <summary>
        /// Switching scrobbling on signs in to Last.fm unless already signed in. A failed or
        /// cancelled sign-in leaves lastFM null and switches scrobbling off again.
        /// </summary>
        private void enableAudioscrobblingToolStripMenuItem_CheckedChanged(object sender, EventArgs e)
        {
            if ((this.enableAudioscrobblingToolStripMenuItem.Checked == true) && (this.lastFM == null))
            {
                this.LastFMSignIn();
                if (this.lastFM == null)
                    this.enableAudioscrobblingToolStripMenuItem.Checked = false;
            }
        }

        /// <summary>
        /// Called from the form's Load: signs in at start when the options ask for it.
        /// </summary>
        private void LastFMAutoLogin()
        {
            if (this.options.LastFMAutoLogin == true)
                this.LastFMSignIn();
        }

        private void LastFMSignIn()
        {
            LastFM.LoadSettings();
            this.lastFM = LastFM.SignIn(this.options, this);
        }
        #endregion
    }
}
