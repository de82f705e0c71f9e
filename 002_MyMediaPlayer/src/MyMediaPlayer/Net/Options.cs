/*
 * Holds the player's user settings as plain get/set properties over private fields. It covers the
 * window's position, size and maximised state, the media library view mode, and whether to
 * remember positioning and the now-playing list. It also keeps login settings for Last.fm, Flickr
 * and Picasa. No setter validates its value. For each service the ask-for-login and
 * use-default-login flags are kept as opposites: each setter also sets the other flag to the
 * negation, so the two never agree.
 */
namespace MyMediaPlayer.Net
{
    public class Options
    {
        // positioning
        private bool bRememberPositioningAndViews = true;
        /// <summary>
        /// Starts on, while RememberNowPlayingList below starts off.
        /// </summary>
        public bool RememberPositioningAndViews
        {
            get
            {
                return bRememberPositioningAndViews;
            }
            set
            {
                bRememberPositioningAndViews = value;
            }

        }

        private bool bRememberNowPlayingList = false;
        public bool RememberNowPlayingList
        {
            get
            {
                return bRememberNowPlayingList;
            }
            set
            {
                bRememberNowPlayingList = value;
            }
        }

        // metrics
        private int iWindowX;
        /// <summary>
        /// iWindowX above and these three have no initialiser, so a new Options reports 0 for
        /// position and size until they are set.
        /// </summary>
        private int iWindowY;
        private int iWindowWidth;
        private int iWindowHeight;

        // main media library view
        private frmMain.View vwMediaView = frmMain.View.Details;

        // window state
        private bool bIsWindowMaximised;

        // Properties
        public int WindowX
        {
            get
            {
                return iWindowX;
            }
            set
            {
                iWindowX = value;
            }

        }
        public int WindowY
        {
            get
            {
                return iWindowY;
            }
            set
            {
                iWindowY = value;
            }
        }
        public int WindowWidth
        {
            get
            {
                return iWindowWidth;
            }
            set
            {
                iWindowWidth = value;
            }
        }
        public int WindowHeight
        {
            get
            {
                return iWindowHeight;
            }
            set
            {
                iWindowHeight = value;
            }
        }
        /// <summary>
        /// Kept separate from the four metric fields; setting it changes none of them.
        /// </summary>
        public bool IsWindowMaximised
        {
            get
            {
                return bIsWindowMaximised;
            }
            set
            {
                bIsWindowMaximised = value;
            }
        }
        /// <summary>
        /// Starts as frmMain.View.Details, and it is one value shared by every tab page, not one
        /// per page.
        /// </summary>
        public frmMain.View MediaView // for each of the tab pages in the tabwindows
        {
            get
            {
                return vwMediaView;
            }
            set
            {
                vwMediaView = value;
            }
        }

        /// <summary>
        /// Independent of the ask/default pair below; neither of their setters touches it.
        /// </summary>
        bool bLastFMAutoLogin = false;
        public bool LastFMAutoLogin
        {
            get
            {
                return bLastFMAutoLogin;
            }
            set
            {
                bLastFMAutoLogin = value;
            }
        }

        /// <summary>
        /// Starts true while LastFMUseDefaultLogin starts false, so the pair begins as opposites.
        /// </summary>
        bool bLastFMAskForLogin = true;
        public bool LastFMAskForLogin 
        { 
            get
            {
                return bLastFMAskForLogin;
            }
            set
            {
                bLastFMAskForLogin = value;
                // Whichever of the two setters runs last decides both flags: setting this to false
                // turns LastFMUseDefaultLogin on.
                bLastFMUseDefaultLogin = !bLastFMAskForLogin;
            }
        }

        bool bLastFMUseDefaultLogin = false;
        public bool LastFMUseDefaultLogin
        {
            get
            {
                return bLastFMUseDefaultLogin;
            }
            set
            {
                bLastFMUseDefaultLogin = value;
                // Mirror of the LastFMAskForLogin setter: setting this to true turns
                // LastFMAskForLogin off.
                bLastFMAskForLogin = !bLastFMUseDefaultLogin;
            }
        }

        /// <summary>
        /// Credentials start as empty strings, not null; the setters store whatever they are given,
        /// null included.
        /// </summary>
        string strLastFMUsername = string.Empty;
        public string LastFMUsername
        {
            get
            {
                return strLastFMUsername;
            }
            set
            {
                strLastFMUsername = value;
            }
        }

        string strLastFMPassword = string.Empty;
        public string LastFMPassword
        {
            get
            {
                return strLastFMPassword;
            }
            set
            {
                strLastFMPassword = value;
            }
        }

        /// <summary>
        /// Same opposite-pair rule as the Last.fm flags, also starting with ask true and default
        /// false.
        /// </summary>
        bool bFlickrAskForLogin = true;
        public bool FlickrAskForLogin
        {
            get
            {
                return bFlickrAskForLogin;
            }
            set
            {
                bFlickrAskForLogin = value;
                // Updates the partner flag, so FlickrUseDefaultLogin always reads as the negation
                // of this one.
                bFlickrUseDefaultLogin = !bFlickrAskForLogin;
            }
        }

        bool bFlickrUseDefaultLogin = false;
        public bool FlickrUseDefaultLogin
        {
            get
            {
                return bFlickrUseDefaultLogin;
            }
            set
            {
                bFlickrUseDefaultLogin = value;
                // Setting this to true turns FlickrAskForLogin off.
                bFlickrAskForLogin = !bFlickrUseDefaultLogin;
            }
        }

        string strFlickrUsername = string.Empty;
        public string FlickrUsername
        {
            get
            {
                return strFlickrUsername;
            }
            set
            {
                strFlickrUsername = value;
            }
        }

        string strFlickrPassword = string.Empty;
        public string FlickrPassword
        {
            get
            {
                return strFlickrPassword;
            }
            set
            {
                strFlickrPassword = value;
            }
        }


        /// <summary>
        /// Picasa follows the same opposite-pair rule and the same starting values.
        /// </summary>
        bool bPicasaAskForLogin = true;
        public bool PicasaAskForLogin
        {
            get
            {
                return bPicasaAskForLogin;
            }
            set
            {
                bPicasaAskForLogin = value;
                // Setting this to false turns PicasaUseDefaultLogin on.
                bPicasaUseDefaultLogin = !bPicasaAskForLogin;
            }
        }

        bool bPicasaUseDefaultLogin = false;
        public bool PicasaUseDefaultLogin
        {
            get
            {
                return bPicasaUseDefaultLogin;
            }
            set
            {
                bPicasaUseDefaultLogin = value;
                // Setting this to true turns PicasaAskForLogin off.
                bPicasaAskForLogin = !bPicasaUseDefaultLogin;
            }
        }

        string strPicasaUsername = string.Empty;
        public string PicasaUsername
        {
            get
            {
                return strPicasaUsername;
            }
            set
            {
                strPicasaUsername = value;
            }
        }

        string strPicasaPassword = string.Empty;
        public string PicasaPassword
        {
            get
            {
                return strPicasaPassword;
            }
            set
            {
                strPicasaPassword = value;
            }
        }
    }
}
