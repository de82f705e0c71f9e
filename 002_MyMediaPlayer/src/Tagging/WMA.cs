/*
 * Reads tag data from a WMA file: the fixed content-description strings, a set of named extended
 * descriptors and an embedded picture. Load checks the first object against the header GUID, then
 * loops over the declared number of child objects, parsing the two description objects and seeking
 * past all others. Strings are decoded from raw bytes as UTF-16 with null characters removed. The
 * picture is written to a file under the temp path and also loaded as an Image. IsGUIDSame does
 * the GUID tests, and DescriptorValueDataTypes names the descriptor value types.
 */
using System;
using System.IO;
using System.Text;

using System.Drawing;

namespace Tagging
{
    class WMA : Tag
    {
        #region Variables

        protected string strCopyright;
        protected string strRating;
        protected int iDiscNum;
        protected int iNumDiscs;
        /// <summary>
        /// imgCover holds the last WM/Picture found, so a later picture in the same file replaces
        /// an earlier one.
        /// </summary>
        protected Image imgCover;
        protected string strAlbumArtist;
        protected string strComposer;
        protected string strOriginalArtist;
        /// <summary>
        /// Each GUID is stored as 16 bytes in the order they appear in the file and is compared
        /// byte by byte with IsGUIDSame.
        /// </summary>
        private readonly byte[] kHeaderGUID = { 0x30, 0x26, 0xb2, 0x75, 0x8e, 0x66, 0xcf, 0x11, 0xa6, 0xd9, 0x00, 0xaa, 0x00, 0x62, 0xce, 0x6c };
        private readonly byte[] kContentDescriptionGUID = { 0x33, 0x26, 0xb2, 0x75, 0x8e, 0x66, 0xcf, 0x11, 0xa6, 0xd9, 0x00, 0xaa, 0x00, 0x62, 0xce, 0x6c };
        private readonly byte[] kExtendedContentDescriptionGUID = { 0x40, 0xa4, 0xd0, 0xd2, 0x07, 0xe3, 0xd2, 0x11, 0x97, 0xf0, 0x00, 0xa0, 0xc9, 0x5e, 0xa8, 0x50 };
        protected string strUserWebPage;
        protected string strEncodedBy;
        protected string strLyrics;
        protected string strGroupDescription;
        protected int iBPM;
        protected string strPublisher;
        #endregion

        #region Properties

        public string Copyright
        {
            get
            {
                return strCopyright;
            }
        }

        public string Rating
        {
            get
            {
                return strRating;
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

        public Image Cover
        {
            get
            {
                return imgCover;
            }
        }

        public string AlbumArtist
        {
            get
            {
                return strAlbumArtist;
            }
        }

        public string Composer
        {
            get
            {
                return strComposer;
            }
        }

        public string OriginalArtist
        {
            get
            {
                return strOriginalArtist;
            }
        }

        public string UserWebPage
        {
            get
            {
                return strUserWebPage;
            }
        }

        public string EncodedBy
        {
            get
            {
                return strEncodedBy;
            }
        }

        public string Lyrics
        {
            get
            {
                return strLyrics;
            }
        }

        public string GroupDescription
        {
            get
            {
                return strGroupDescription;
            }
        }

        public int BPM
        {
            get
            {
                return iBPM;
            }
        }

        public string Publisher
        {
            get
            {
                return strPublisher;
            }
        }

        #endregion

        #region Methods

        #region LoadWmaTag

        public override void Load(string Filename)
        {
            // Variables
            FileStream fs;
            BinaryReader br;
            byte[] arrGUID = new byte[16];
            Int64 qwObjSize = 0;
            UInt32 dwObjCount;
            byte bReserved1;
            byte bReserved2;
            UInt16 wTitleLength;
            UInt16 wArtistLength;
            UInt16 wCopyrightLength;
            UInt16 wDescLength;
            UInt16 wRatingLength;
            UInt16 wNumDesRec;
            UInt16 wNameLength;
            UInt16 wValueType;
            UInt16 wValueLength;
            string strName;
            byte[] arrValue;
            string sVal;
            byte bPict;
            Int32 iImgSize;
            BinaryReader brImage;

            // Open The File
            fs = File.OpenRead(Filename);
            // Every string is decoded from raw bytes with Encoding.Unicode, so the encoding given
            // to br plays no part in the results; br only reads bytes and integers.
            br = new BinaryReader(fs, Encoding.UTF7);

            try
            {
                // Read The Header Object
                br.Read(arrGUID, 0, 16);
                // Each object starts with a 16-byte GUID and a 64-bit size that includes those 24
                // header bytes.
                qwObjSize = br.ReadInt64();
                // If the file's first object is not the header object, nothing more is read and
                // every field keeps its value.
                if (IsGUIDSame(arrGUID, kHeaderGUID))
                {
                    // Read Tag
                    dwObjCount = br.ReadUInt32();
                    // The two reserved bytes complete the fixed part of the header object, so the
                    // first child object starts right after them.
                    bReserved1 = br.ReadByte();
                    bReserved2 = br.ReadByte();

                    // Loop The Objects
                    for (UInt32 i = 0; i < dwObjCount; i++)
                    {
                        // Read The GUID
                        br.Read(arrGUID, 0, 16);
                        // qwObjSize is needed only for objects that are skipped; the two parsed
                        // objects are consumed by reading their fields.
                        qwObjSize = br.ReadInt64();

                        // Is This The Tag?
                        if (IsGUIDSame(arrGUID, kContentDescriptionGUID))
                        {
                            // Read Length Of Info
                            wTitleLength = br.ReadUInt16();
                            wArtistLength = br.ReadUInt16();
                            wCopyrightLength = br.ReadUInt16();
                            wDescLength = br.ReadUInt16();
                            wRatingLength = br.ReadUInt16();

                            // Read The Strings
                            strTitle = Encoding.Unicode.GetString(br.ReadBytes(wTitleLength));
                            strTitle = strTitle.Replace("\0", String.Empty);
                            strArtist = Encoding.Unicode.GetString(br.ReadBytes(wArtistLength));
                            strArtist = strArtist.Replace("\0", String.Empty);
                            strCopyright = Encoding.Unicode.GetString(br.ReadBytes(wCopyrightLength));
                            strCopyright = strCopyright.Replace("\0", String.Empty);
                            strComments = Encoding.Unicode.GetString(br.ReadBytes(wDescLength));
                            strComments = strComments.Replace("\0", String.Empty);
                            strRating = Encoding.Unicode.GetString(br.ReadBytes(wRatingLength));
                            strRating = strRating.Replace("\0", String.Empty);
                        }
                        else if (IsGUIDSame(arrGUID, kExtendedContentDescriptionGUID))
                        {
                            // Read The Number Of Records
                            wNumDesRec = br.ReadUInt16();

                            // Loop Through And Read
                            for (int j = 0; j < wNumDesRec; j++)
                            {
                                // Read The Descriptor Name
                                wNameLength = br.ReadUInt16();
                                strName = Encoding.Unicode.GetString(br.ReadBytes(wNameLength));
                                strName = strName.Replace("\0", String.Empty);

                                // Get The Type Of Value
                                wValueType = br.ReadUInt16();
                                wValueLength = br.ReadUInt16();

                                // Is This The Album Artist?
                                if (strName == "WM/AlbumArtist" && wValueType == (UInt16)DescriptorValueDataTypes.Unicode)
                                {
                                    strAlbumArtist = Encoding.Unicode.GetString(br.ReadBytes(wValueLength));
                                    strAlbumArtist = strAlbumArtist.Replace("\0", String.Empty);
                                }
                                else if (strName == "WM/AlbumTitle" && wValueType == (UInt16)DescriptorValueDataTypes.Unicode)
                                {
                                    // Read The String And Set The Album
                                    strAlbum = Encoding.Unicode.GetString(br.ReadBytes(wValueLength));
                                    strAlbum = strAlbum.Replace("\0", String.Empty);
                                }
                           
                                // Is This The Year?
                                else if ((strName == "WM/Year") && (wValueType == (UInt16)DescriptorValueDataTypes.Unicode))
                                {
                                    // Read The String And Set The Year
                                    sVal = Encoding.Unicode.GetString(br.ReadBytes(wValueLength));
                                    sVal = sVal.Replace("\0", String.Empty);
                                    // TryParse leaves iYear at 0 when the first integer in the
                                    // text cannot be parsed.
                                    Int32.TryParse(MyUtils.StringUtils.GetFirstInteger(sVal), out iYear);
                                }
                                else if (strName == "WM/PartOfSet" && wValueType == (UInt16)DescriptorValueDataTypes.Unicode)
                                {
                                    sVal = Encoding.Unicode.GetString(br.ReadBytes(wValueLength));
                                    sVal = sVal.Replace("\0", String.Empty);
                                    // For text such as 2/3, the first integer gives disc 2 and the
                                    // text after the slash gives 3 discs; without a slash
                                    // iNumDiscs keeps its value. Convert.ToInt32 throws on text it
                                    // cannot parse, unlike the TryParse used for the year.
                                    iDiscNum = Convert.ToInt32(MyUtils.StringUtils.GetFirstInteger(sVal));
                                    if (sVal.IndexOf("/") >= 0)
                                        iNumDiscs = Convert.ToInt32(MyUtils.StringUtils.GetFirstInteger(sVal.Substring(sVal.IndexOf("/") + 1)));
                                }
                                else if (strName == "WM/TrackNumber" && wValueType == (UInt16)DescriptorValueDataTypes.Unicode)
                                {
                                    sVal = Encoding.Unicode.GetString(br.ReadBytes(wValueLength));
                                    sVal = sVal.Replace("\0", String.Empty);
                                    // This uses the same split as the disc number, so 5/12 gives
                                    // track 5 of 12 tracks.
                                    iTrackNum = Convert.ToInt32(MyUtils.StringUtils.GetFirstInteger(sVal));
                                    if (sVal.IndexOf("/") >= 0)
                                        iNumTracks = Convert.ToInt32(MyUtils.StringUtils.GetFirstInteger(sVal.Substring(sVal.IndexOf("/") + 1)));
                                }
                                // Is This The Genre?
                                else if ((strName == "WM/Genre") && (wValueType == (UInt16)DescriptorValueDataTypes.Unicode))
                                {
                                    // Read The String And Set The Genre
                                    strGenre = Encoding.Unicode.GetString(br.ReadBytes(wValueLength));
                                    strGenre = strGenre.Replace("\0", String.Empty);
                                }
                                // Is This The Comments?
                                else if ((strName == "WM/Comments") && (wValueType == (UInt16)DescriptorValueDataTypes.Unicode))
                                {
                                    // Read The String And Set The Comments
                                    strComments = Encoding.Unicode.GetString(br.ReadBytes(wValueLength));
                                    strComments = strComments.Replace("\0", String.Empty);
                                }
                                else if (strName == "WM/Composer" && wValueType == (UInt16)DescriptorValueDataTypes.Unicode)
                                {
                                    strComposer = Encoding.Unicode.GetString(br.ReadBytes(wValueLength));
                                    strComposer = strComposer.Replace("\0", String.Empty);
                                }
                                else if (strName == "WM/OriginalArtist" && wValueType == (UInt16)DescriptorValueDataTypes.Unicode)
                                {
                                    strOriginalArtist = Encoding.Unicode.GetString(br.ReadBytes(wValueLength));
                                    strOriginalArtist = strOriginalArtist.Replace("\0", String.Empty);
                                }
                                else if (strName == "WM/UserWebURL" && wValueType == (UInt16)DescriptorValueDataTypes.Unicode)
                                {
                                    strUserWebPage = Encoding.Unicode.GetString(br.ReadBytes(wValueLength));
                                    strUserWebPage = strUserWebPage.Replace("\0", String.Empty);
                                }
                                else if (strName == "WM/EncodedBy" && wValueType == (UInt16)DescriptorValueDataTypes.Unicode)
                                {
                                    strEncodedBy = Encoding.Unicode.GetString(br.ReadBytes(wValueLength));
                                    strEncodedBy = strEncodedBy.Replace("\0", String.Empty);
                                }
                                else if (strName == "WM/Lyrics" && wValueType == (UInt16)DescriptorValueDataTypes.Unicode)
                                {
                                    strLyrics = Encoding.Unicode.GetString(br.ReadBytes(wValueLength));
                                    strLyrics = strLyrics.Replace("\0", String.Empty);
                                }
                                else if (strName == "WM/ContentGroupDescription" && wValueType == (UInt16)DescriptorValueDataTypes.Unicode)
                                {
                                    strGroupDescription = Encoding.Unicode.GetString(br.ReadBytes(wValueLength));
                                    strGroupDescription = strGroupDescription.Replace("\0", String.Empty);
                                }
                                else if (strName == "WM/BeatsPerMinute" && wValueType == (UInt16)DescriptorValueDataTypes.Unicode)
                                {
                                    sVal = Encoding.Unicode.GetString(br.ReadBytes(wValueLength));
                                    sVal = sVal.Replace("\0", String.Empty);
                                    // iBPM becomes 0 when no integer can be parsed.
                                    Int32.TryParse(MyUtils.StringUtils.GetFirstInteger(sVal), out iBPM);
                                }
                                else if (strName == "WM/Publisher" && wValueType == (UInt16)DescriptorValueDataTypes.Unicode)
                                {
                                    strPublisher = Encoding.Unicode.GetString(br.ReadBytes(wValueLength));
                                    strPublisher = strPublisher.Replace("\0", String.Empty);
                                }
                                // Is This The Cover Art?
                                else if ((strName == "WM/Picture") && (wValueType == (UInt16)DescriptorValueDataTypes.Bytes))
                                {
                                    // Read The Image Type
                                    bPict = br.ReadByte();

                                    // Read The Length
                                    iImgSize = br.ReadInt32();

                                    // Create The UTF-16LE Image Reader
                                    brImage = new BinaryReader(fs, Encoding.Unicode);

                                    // Read The Strings
                                    strName = MyUtils.StringUtils.ReadTerminatedString(brImage);
                                    sVal = MyUtils.StringUtils.ReadTerminatedString(brImage);

                                    // Read The Image
                                    if (iImgSize < 0 || iImgSize > fs.Length - fs.Position)
                                        throw new InvalidDataException("Invalid picture size in WMA file.");
                                    arrValue = new byte[iImgSize];
                                    br.Read(arrValue, 0, iImgSize);

                                    // Write The Cover Art File
                                    string name = MyUtils.StringUtils.MakeDir(Path.GetTempPath()) + "cover.jpg";

                                        if (this.Album != String.Empty && this.Album != null)
                                            name = MyUtils.StringUtils.MakeDir(Path.GetTempPath()) +string.Format("{0}.jpg", MyUtils.StringUtils.ValidateFilename(this.Album));
                                        FileStream fscover = null;
                                        BinaryWriter bwcover = null;
                                        // Any failure while creating or writing the file is
                                        // swallowed, and the finally closes whichever of the
                                        // writer and stream were opened, so the cover Image below
                                        // is still built.
                                        try
                                        {
                                            fscover = File.Create(name);
                                            bwcover = new BinaryWriter(fscover);
                                            bwcover.Write(arrValue);
                                        }
                                        catch
                                        {
                                        }
                                        finally
                                        {
                                            if (bwcover != null)
                                                bwcover.Close();
                                            if (fscover != null)
                                                fscover.Close();
                                        }

                                    // The Image is read from the bytes in memory, not from the
                                    // written file. The MemoryStream stays open, as GDI+ needs for
                                    // the lifetime of the Image, and invalid image bytes make
                                    // Image.FromStream throw.
                                    imgCover = Image.FromStream(new MemoryStream(arrValue));
                                }
                                else
                                {
                                    // Skip The Bytes
                                    arrValue = br.ReadBytes(wValueLength);
                                }

                            }
                        }
                        else
                        {
                            // Skip The Object
                            fs.Seek(qwObjSize - 24, SeekOrigin.Current);
                        }
                    }
                }
            }
            finally
            {
                // Close The Stream
                br.Close();
                // Closing br already closes fs, and a second Close on a closed FileStream has no
                // effect. Both closes run even when parsing throws, and the exception still
                // reaches the caller.
                fs.Close();
            }

            // Exit
            return;
        }

        #endregion

        #region Support Methods

        /// <summary>
        /// Returns true when the two arrays agree on every byte up to the shorter length, stopping
        /// at the first difference. An empty array therefore matches anything, and two 16-byte
        /// GUIDs that differ only in the last byte compare false.
        /// </summary>
        public static Boolean IsGUIDSame(byte[] arrGUID1, byte[] arrGUID2)
        {
            Boolean fRslt;
            int iLen;
            int i;

            // Variables
            fRslt = true;

            // Length Is The Lower Of The 2 Lengths
            iLen = Math.Min(arrGUID1.Length, arrGUID2.Length);

            // Loop Through And Compare
            for (i = 0; i < iLen; i++)
            {
                // Is There A Difference?
                if (arrGUID1[i] != arrGUID2[i])
                {
                    fRslt = false;
                    break;
                }
            }

            // Exit
            return fRslt;
        }
        #endregion

        /// <summary>
        /// Values are those of a descriptor's 16-bit value type field. Load compares against
        /// Unicode for text items and Bytes for the picture, and values of any other type are
        /// skipped.
        /// </summary>
        private enum DescriptorValueDataTypes
        {
            Unicode = 0,
            Bytes = 1, 
            Bool = 2, 
            DWord = 3,
            QWord = 4, 
            Word = 5
        }
#endregion

    }

}
