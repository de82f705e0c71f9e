using System;
using System.Configuration;
using System.Windows.Forms;
using LastFmLib;
using LastFmLib.API20;
using LastFmLib.API20.Tracks;
using LastFmLib.API20.Types;
using LastFmLib.General.LastFmMethods;

namespace MyMediaPlayer.Net
{
    /// <summary>
    /// The player's Last.fm connection: signs in through LastFmLib and scrobbles ended tracks with
    /// the session it signed in with.
    /// </summary>
    public class LastFM
    {
        private Session sesLastFM;

        internal LastFM(Session session)
        {
            sesLastFM = session;
        }

        /// <summary>
        /// Points LastFmLib at the Last.fm address, api key and secret of the program's settings
        /// (appSettings LastFMBaseHost, LastFMApiKey and LastFMApiSecret).
        /// </summary>
        public static void LoadSettings()
        {
            LastFmLib.General.Settings.BaseHost = new Uri(ConfigurationManager.AppSettings["LastFMBaseHost"]);
            Settings20.AuthData = new AuthData(ConfigurationManager.AppSettings["LastFMApiKey"], ConfigurationManager.AppSettings["LastFMApiSecret"]);
        }

        /// <summary>
        /// Signs in with the stored user name and password when the options say
        /// LastFMUseDefaultLogin, else asks the user in LastFmLib's permission dialog. Null when
        /// the sign-in failed or was cancelled.
        /// </summary>
        public static LastFM SignIn(Options opts, IWin32Window owner)
        {
            Session session = null;
            if (opts.LastFMUseDefaultLogin == true)
            {
                session = new LastFmAuthMethods().GetMobileSession(opts.LastFMUsername, new MD5Hash(opts.LastFMPassword));
            }
            else
            {
                using (SimplePermissionGrantingDialog dlgLogin = new SimplePermissionGrantingDialog())
                {
                    if (dlgLogin.ShowDialog(owner) == DialogResult.OK)
                        session = dlgLogin.Session;
                }
            }
            return (session == null) ? null : new LastFM(session);
        }

        /// <summary>
        /// Scrobbles a track that has just ended after the given seconds. A submit that fails
        /// (error answer or network fault) is dropped; LastFmLib's Start does not throw for it.
        /// </summary>
        public void SubmitTrack(string artist, string title, int seconds, string album, int trackNum)
        {
            TrackScrobble request = new TrackScrobble(artist, title, DateTime.Now.AddSeconds(-seconds), album, seconds, trackNum);
            request.AuthData = Settings20.AuthData;
            request.Session = sesLastFM;
            request.Start();
        }
    }
}
