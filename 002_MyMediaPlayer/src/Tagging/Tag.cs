/*
 * Defines the abstract base for format-specific tag readers. It holds the metadata common to every
 * format in protected fields exposed through read-write properties, and each subclass fills those
 * fields in its Load override by parsing the file.
 */
namespace Tagging
{
    // Abstract Tag
    abstract class Tag
    {
        #region Variables

        /// <summary>
        /// Fields keep their defaults, null for strings and 0 for integers, until a Load finds the
        /// matching data, so an item missing from a file shows as null or 0.
        /// </summary>
        protected string strTitle;
        protected string strArtist;
        protected string strComments;
        protected int iTrackNum;
        protected string strAlbum;
        protected int iNumTracks;
        protected string strGenre;
        protected int iYear;

        #endregion

        #region Properties

        public string Title
        {
            get
            {
                return strTitle;
            }

            set
            {
                strTitle = value;
            }
        }

        public string Artist
        {
            get
            {
                return strArtist;
            }

            set
            {
                strArtist = value;
            }
        }

        public string Comments
        {
            get
            {
                return strComments;
            }

            set
            {
                strComments = value;
            }
        }

        public int TrackNum
        {
            get
            {
                return iTrackNum;
            }

            set
            {
                iTrackNum = value;
            }
        }

        public string Album
        {
            get
            {
                return strAlbum;
            }

            set
            {
                strAlbum = value;
            }
        }

        public int NumTracks
        {
            get
            {
                return iNumTracks;
            }

            set
            {
                iNumTracks = value;
            }
        }

        public string Genre
        {
            get
            {
                return strGenre;
            }

            set
            {
                strGenre = value;
            }
        }

        public int Year
        {
            get
            {
                return iYear;
            }

            set
            {
                iYear = value;
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Load does not clear the fields first, so calling it twice on one instance can leave
        /// values from the first file where the second file lacks them.
        /// </summary>
        public abstract void Load(string Filename);

        #endregion
    }
}
