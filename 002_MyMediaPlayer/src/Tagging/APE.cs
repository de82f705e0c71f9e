/*
 * Reads the text items of an APEv2 tag into the base Tag fields and into this class's own extra
 * fields. Load tries two footer positions and then walks the items from the tag's start up to the
 * footer. It decodes each UTF-8 value and picks the field by the key in lower case. Track and disc
 * values such as "3/12" go through ReadNumbers, and the year keeps only its first integer.
 */
using System;
using System.IO;
using System.Text;
using MyUtils;

namespace Tagging
{
    /// <summary>
    /// Reads APEv2 tags (Monkey's Audio, Musepack, WavPack ...). The tag ends with a 32 byte
    /// "APETAGEX" footer at the end of the file, or just before a 128 byte ID3v1 tag.
    /// </summary>
    class APE : Tag
    {
        #region Variables

        /// <summary>
        /// Only Load sets these extra fields, and a field whose item the tag lacks keeps null or 0.
        /// </summary>
        protected string strTitleDescription;
        protected string strComposer;
        protected string strCopyright;
        protected string strPublisher;
        protected int iDiscNum;
        protected int iNumDiscs;

        #endregion

        #region Properties

        /// <summary>
        /// (Subtitle) Title-Description
        /// </summary>
        public string TitleDescription
        {
            get
            {
                return strTitleDescription;
            }
        }

        public string Composer
        {
            get
            {
                return strComposer;
            }
        }

        public string Copyright
        {
            get
            {
                return strCopyright;
            }
        }

        public string Publisher
        {
            get
            {
                return strPublisher;
            }
        }

        public int DiscNum
        {
            get
            {
                return iDiscNum;
            }
        }

        public int NumDiscs
        {
            get
            {
                return iNumDiscs;
            }
        }

        #endregion

        #region Methods

        public override void Load(string Filename)
        {
            FileStream fs = File.OpenRead(Filename);
            BinaryReader br = new BinaryReader(fs, Encoding.UTF8);

            // The first position is a footer at the very end of the file. The second, 160 = 32 +
            // 128 bytes before the end, is a footer followed by an ID3v1 tag. In a 100 byte file
            // the second offset is negative and is skipped.
            foreach (long lFooter in new long[] { fs.Length - 32, fs.Length - 160 })
            {
                if (lFooter < 0)
                    continue;
                fs.Seek(lFooter, SeekOrigin.Begin);
                // Only the eight bytes "APETAGEX" count as a footer; otherwise the next position
                // is tried, and if neither matches, no field changes.
                if (Encoding.ASCII.GetString(br.ReadBytes(8)) != "APETAGEX")
                    continue;

                // The version field comes before the size and item count, so it has to be read to
                // reach them.
                uint iVersion = br.ReadUInt32();
                // Size of the items and the footer, without the header
                uint iTagSize = br.ReadUInt32();
                uint iNumItems = br.ReadUInt32();

                // The size counts the items plus the 32 byte footer, so lFooter + 32 - iTagSize is
                // where the first item starts. For example, a footer at 968 with size 132 puts the
                // items at 868.
                fs.Seek(lFooter + 32 - iTagSize, SeekOrigin.Begin);
                // The loop stops after the stated number of items or on reaching the footer,
                // whichever comes first. An item count larger than the items present therefore
                // ends at the footer.
                for (uint n = 0; n < iNumItems && fs.Position < lFooter; n++)
                {
                    // Each item is laid out as its value length, its flags, a key ending at a zero
                    // byte, then the value bytes.
                    int iValueSize = br.ReadInt32();
                    uint iItemFlags = br.ReadUInt32();
                    string strKey = FileUtils.ReadTerminatedString(br);
                    byte[] value = br.ReadBytes(iValueSize);

                    // Bits 1-2 tell binary data and links from UTF-8 text; several values are
                    // split by '\0', the first is kept
                    if ((iItemFlags & 6) != 0)
                        continue;
                    // For example, "Rock\0Pop" keeps "Rock".
                    string strValue = StringUtils.TerminateString(Encoding.UTF8.GetString(value), '\0');

                    // Keys match in any case, so "Title" and "TITLE" both fill the title; a key
                    // not listed here is skipped.
                    switch (strKey.ToLower())
                    {
                        case "title":
                            strTitle = strValue;
                            break;
                        case "subtitle":
                            strTitleDescription = strValue;
                            break;
                        case "artist":
                            strArtist = strValue;
                            break;
                        case "album":
                            strAlbum = strValue;
                            break;
                        case "track":
                            ReadNumbers(strValue, ref iTrackNum, ref iNumTracks);
                            break;
                        case "disc":
                            ReadNumbers(strValue, ref iDiscNum, ref iNumDiscs);
                            break;
                        case "genre":
                            strGenre = strValue;
                            break;
                        case "year":
                            // When the text holds no integer, TryParse sets iYear to 0.
                            Int32.TryParse(StringUtils.GetFirstInteger(strValue), out iYear);
                            break;
                        case "comment":
                            strComments = strValue;
                            break;
                        case "composer":
                            strComposer = strValue;
                            break;
                        case "copyright":
                            strCopyright = strValue;
                            break;
                        case "publisher":
                            strPublisher = strValue;
                            break;
                    }
                }
                // Once a footer has been found, the other position is not tried.
                break;
            }

            br.Close();
            fs.Close();
        }

        /// <summary>
        /// "3/12" gives 3 and 12, "3" gives 3 and leaves the count as it is.
        /// </summary>
        protected static void ReadNumbers(string strNumbers, ref int iNum, ref int iCount)
        {
            // On failure, TryParse writes 0 into iNum, so a value without a number clears it. The
            // count changes only when a '/' is present, and a count after it that doesn't parse
            // becomes 0.
            Int32.TryParse(StringUtils.GetFirstInteger(strNumbers), out iNum);
            if (strNumbers.IndexOf('/') >= 0)
                Int32.TryParse(StringUtils.GetFirstInteger(strNumbers.Substring(strNumbers.IndexOf('/') + 1)), out iCount);
        }

        #endregion
    }
}
