/*
 * Parses the ID3v2 tag at the start of an MP3 file and fills the text, link, comment, track, disc
 * and picture fields that the read-only properties expose. Load checks the "ID3" marker, decodes
 * the header size and skips any extended header. It then walks the frames one after another,
 * choosing a branch by the four-character ID, and each branch has to leave the stream at the start
 * of the next frame header. Text frames go through ReadFrameString, which reads its own encoding
 * byte. Pictures go through ReadPicture, which writes the image bytes to a temp-folder file and
 * loads them back from there. Unknown frames are skipped by size, and the walk stops at padding,
 * past the tag size, at a frame too long for the file or at end of stream.
 */
using System;
using System.IO;
using MyUtils;

namespace Tagging
{
    /// <summary>
    /// Class to read ID3v2 tags from mp3 files.
    /// </summary>
    class ID3v2 : Tag
    {
        /// <summary>
        /// Bit masks for the flags byte that follows the two version bytes in the tag header; Load
        /// tests only ExtendedHeader, so the other bits have no effect on parsing.
        /// </summary>
        [Flags]
        private enum HeaderFlags 
        {
            Unsynchronisation = 0x80,
            ExtendedHeader = 0x40,
            Experimental = 0x20,
            Footer = 0x10
        }

        /// <summary>
        /// Values of the encoding byte that opens text, COMM and APIC frames; ReadFrameString and
        /// the COMM and APIC branches switch on it, and a byte outside 0 to 3 matches no case.
        /// </summary>
        private enum TextEncoding
        {
            Latin1 = 0,
            UTF16 = 1,
            UTF16BE = 2,
            UTF8 = 3
        }

        /// <summary>
        /// Picture type codes from the APIC frame, numbered implicitly from 0 so the cast from the
        /// raw byte lines up, e.g. byte 3 is FrontCover and byte 8 is Artist; inserting or
        /// reordering members would shift every later value.
        /// </summary>
        private enum PictureType 
            {
            Other,
            Icon,
            OtherIcon,
            FrontCover,
            BackCover,
            Leaflet,
            Media,
            LeadArtist,
            Artist,
            Conductor,
            Band,
            Composer,
            Lyricist,
            RecordingLocation,
            DuringRecording,
            DuringPerformance,
            Video,
            Fish,
            Illustration,
            ArtistLogo,
            StudioLogo
        }

        // ## New v2.4 tags ##
        protected string strTitleDescription;
        /// <summary>
        /// Each field stays at its default until Load meets the matching frame, and Load never
        /// clears them, so loading a second file on the same instance keeps values from the first
        /// for frames the second lacks.
        /// </summary>
        protected string strOriginalAlbum;
        protected string strBand;
        protected string strConductor;
        protected string strRemixedBy;
        protected string strOriginalArtist;
        protected string strLyricist;
        protected string strOriginalLyricist;
        protected string strComposer;
        protected string strEncodedBy;
        /// <summary>
        /// Both disc fields come from one TPOS frame, e.g. "1/2" gives 1 and 2; without a slash
        /// iNumDiscs keeps its earlier value.
        /// </summary>
        protected int iDiscNum;
        protected int iNumDiscs;

        // ## New v2.4 web link tags ##
        protected string strCommercialInfo;
        /// <summary>
        /// These are filled from W frames, which have no encoding byte, so the frame body is read
        /// whole as characters.
        /// </summary>
        protected string strCopyrightWebPage;
        protected string strAudioFileWebPage;
        protected string strArtistWebPage;
        protected string strAudioSourceWebPage;
        protected string strRadioWebPage;
        protected string strPaymentWebPage;
        protected string strPublishersWebPage;

        // Album Art
        protected System.Drawing.Image imgCover;
        /// <summary>
        /// Together with imgCover, these hold pictures from APIC frames of the five types Load
        /// keeps; a picture whose file cannot be written leaves its field null.
        /// </summary>
        protected System.Drawing.Image imgBackCover;
        protected System.Drawing.Image imgLeaflet;
        protected System.Drawing.Image imgMedia;
        protected System.Drawing.Image imgArtist;

        //#########################################
        //### Class Propery Accessors ###
        //#########################################
        
        /// <summary>
        /// (TIT3) Title-Description
        /// </summary>
        public string TitleDescription
        {
            get
            {
                return this.strTitleDescription;
            }
        }

        /// <summary>
        /// (TOAL) Original-Album
        /// </summary>
        public string OriginalAlbum
        {
            get
            {
                return this.strOriginalAlbum;
            }
        }

        /// <summary>
        /// (TPE2) Band
        /// </summary>
        public string Band
        {
            get
            {
                return this.strBand;
            }
        }

        /// <summary>
        /// (TPE3) Conductor
        /// </summary>
        public string Conductor
        {
            get
            {
                return this.strConductor;
            }
        }

        /// <summary>
        /// (TPE4) Remixed-By
        /// </summary>
        public string RemixedBy
        {
            get
            {
                return this.strRemixedBy;
            }
        }

        /// <summary>
        /// (TOPE) Original-Artist
        /// </summary>
        public string OriginalArtist
        {
            get
            {
                return this.strOriginalArtist;
            }
        }

        /// <summary>
        /// (TEXT) Lyricist
        /// </summary>
        public string Lyricist
        {
            get
            {
                return this.strLyricist;
            }
        }

        /// <summary>
        /// (TOLY) Origninal-Lyricist
        /// </summary>
        public string OriginalLyricist
        {
            get
            {
                return this.strOriginalLyricist;
            }
        }

        /// <summary>
        /// (TCOM) Composer
        /// </summary>
        public string Composer
        {
            get
            {
                return this.strComposer;
            }
        }

        /// <summary>
        /// (TENC) Encoded-By
        /// </summary>
        public string EncodedBy
        {
            get
            {
                return this.strEncodedBy;
            }
        }

        /// <summary>
        /// (TPOS) Disc-Number
        /// </summary>
        public int DiscNum
        {
            get
            {
                return this.iDiscNum;
            }
        }

        /// <summary>
        /// (TPOS) Disc-Number-Amount
        /// </summary>
        public int NumDiscs
        {
            get
            {
                return this.iNumDiscs;
            }
        }

        /// <summary>
        /// (WCOM) Commercial-Info-Link
        /// </summary>
        public string CommercialInfo
        {
            get
            {
                return this.strCommercialInfo;
            }
        }

        /// <summary>
        /// (WCOP) Copyright-Page-Link
        /// </summary>
        public string CopyrightWebPage
        {
            get
            {
                return this.strCopyrightWebPage;
            }
        }

        /// <summary>
        /// (WOAF) Audio-File-Link
        /// </summary>
        public string AudioFileWebPage
        {
            get
            {
                return this.strAudioFileWebPage;
            }
        }

        /// <summary>
        /// (WOAR) Artist-Website-Link
        /// </summary>
        public string ArtistWebPage
        {
            get
            {
                return this.strArtistWebPage;
            }
        }

        /// <summary>
        /// (WOAS) Audio-Source-Link
        /// </summary>
        public string AudioSourceWebPage
        {
            get
            {
                return this.strAudioSourceWebPage;
            }
        }

        /// <summary>
        /// (WORS) Radio-Webpage-Link
        /// </summary>
        public string RadioWebPage
        {
            get
            {
                return this.strRadioWebPage;
            }
        }

        /// <summary>
        /// (WPAY) Payment-Page-Link
        /// </summary>
        public string PaymentWebPage
        {
            get
            {
                return this.strPaymentWebPage;
            }
        }

        /// <summary>
        /// (WPUB) Publishers-Page-Link
        /// </summary>
        public string PublishersWebPage
        {
            get
            {
                return this.strPublishersWebPage;
            }
        }

        /// <summary>
        /// Picture
        /// </summary>
        public System.Drawing.Image Cover
        {
            get
            {
                return this.imgCover;
            }
        }

        /// <summary>
        /// These return null unless the tag held a picture of that type that could be saved and
        /// loaded.
        /// </summary>
        public System.Drawing.Image BackCover
        {
            get
            {
                return this.imgBackCover;
            }
        }

        public System.Drawing.Image Leaflet
        {
            get
            {
                return this.imgLeaflet;
            }
        }

        public System.Drawing.Image MediaImage
        {
            get
            {
                return this.imgMedia;
            }
        }

        public System.Drawing.Image ArtistImage
        {
            get
            {
                return this.imgArtist;
            }
        }

        /// <summary>
        /// Load the selected file as an MP3 file with ID3v2 tags,
        /// and populate the variables.
        /// </summary>
        /// <param name="Filename">File to read.</param>
        public override void Load(string Filename)
        {
            // Open file with a filestream
            FileStream fs = File.OpenRead(Filename);
            // Create a Binary Reader on the FileStream
            BinaryReader br = new BinaryReader(fs, System.Text.Encoding.UTF8);
            // The reader decodes characters as UTF-8, so ReadChars counts characters, not bytes;
            // for the ASCII marker and frame IDs the two are the same.
            try
            {
                // Represent the first 3 chars as an ID3 File Identifier (not a frame ID identifer)
                string tagIdentifier = new string(br.ReadChars(3)); // Tag begins with "ID3"
                // Without the marker no field is set; the file is only opened and closed.
                if (tagIdentifier == "ID3")
                {
                    // After the marker come major version, revision, flags and four size bytes;
                    // only the major version changes how sizes are decoded below.
                    byte majorVersion = br.ReadByte(); // Major VERSION # of the tag. (If this was 4, it's an ID3v2.4 tag) 
                    byte revisionNum = br.ReadByte(); // ReVISION # of tag - easier code reading if we read it.
                    byte headerFlags = br.ReadByte(); // Header flags.
                    // Per ID3v2 the size is big-endian, while BinaryReader reads little-endian,
                    // hence the swap. It is also syncsafe, seven bits per byte, so bytes 00 00 02
                    // 01 give 2 × 128 + 1 = 257. The size excludes the 10-byte header.
                    uint tagSize = FileUtils.FromSyncsafe(FileUtils.SwapUInt32(br.ReadUInt32()));
                    if ((headerFlags & (byte)HeaderFlags.ExtendedHeader) == (byte)HeaderFlags.ExtendedHeader)
                    {
                        //EXTENDED HEADER SKIPPER - BETWEEN HEADER + FRAMES
                        uint iExtendedHeaderLength = FileUtils.SwapUInt32(br.ReadUInt32());
                        // In v2.4 the extended header size is syncsafe and counts its own four
                        // size bytes, already read here, hence the −4; in v2.3 the size excludes
                        // them and is used as read.
                        if (majorVersion == 4)
                            iExtendedHeaderLength = FileUtils.FromSyncsafe(iExtendedHeaderLength) - 4;
                        fs.Seek(iExtendedHeaderLength, SeekOrigin.Current);
                    }

                    while (fs.Position <= tagSize) // a 10-byte frame header still fits before the tag ends at 10 + tagSize
                    {
                        try
                        {
                            char[] frameID = br.ReadChars(4); // A frame is 4 chars - compare later.
                            // Frame sizes are plain big-endian integers in v2.3 and syncsafe only
                            // in v2.4, so bytes 00 00 01 00 mean 256 in v2.3 but 128 in v2.4.
                            int iFrameSize = (int)FileUtils.SwapUInt32(br.ReadUInt32());
                            if (majorVersion == 4)
                                iFrameSize = (int)FileUtils.FromSyncsafe((uint)iFrameSize);

                            // The two flag bytes are read only to move past them; their values are
                            // not used.
                            byte statusFlags = br.ReadByte(); // 2 bytes for a flag (not really, we don't need to pare this)
                            byte formatFlags = br.ReadByte();

                            // A frame can never extend past the end of the file
                            if ((iFrameSize < 0) || (iFrameSize > fs.Length - fs.Position))
                            {
                                // Stopping here keeps a damaged size from driving a read or seek
                                // past the end of the file; values parsed so far are kept.
                                break;
                            }

                            // Every branch must consume exactly iFrameSize bytes after the 10-byte
                            // header, because the next iteration reads the next header from
                            // wherever the stream stands.
                            if (IsFrameEquals(frameID, "TCON"))
                            {
                                // The −1 removes the encoding byte, which ReadFrameString reads
                                // itself; a TCON frame of size 5 holds one encoding byte and four
                                // bytes of text.
                                strGenre = ReadFrameString(fs, iFrameSize - 1);
                            }
                            else if (IsFrameEquals(frameID, "TIT2"))
                            {
                                strTitle = ReadFrameString(fs, iFrameSize - 1);
                            }
                            else if (IsFrameEquals(frameID, "TIT3"))
                            {
                                strTitleDescription = ReadFrameString(fs, iFrameSize - 1);
                            }
                            else if (IsFrameEquals(frameID, "TALB"))
                            {
                                strAlbum = ReadFrameString(fs, iFrameSize - 1);
                            }
                            else if (IsFrameEquals(frameID, "TOAL"))
                            {
                                strOriginalAlbum = ReadFrameString(fs, iFrameSize - 1);
                            }
                            else if (IsFrameEquals(frameID, "TPE1"))
                            {
                                strArtist = ReadFrameString(fs, iFrameSize - 1);
                            }
                            else if (IsFrameEquals(frameID, "TPE2"))
                            {
                                strBand = ReadFrameString(fs, iFrameSize - 1);
                            }
                            else if (IsFrameEquals(frameID, "TPE3"))
                            {
                                strConductor = ReadFrameString(fs, iFrameSize - 1);
                            }
                            else if (IsFrameEquals(frameID, "TPE4"))
                            {
                                strRemixedBy = ReadFrameString(fs, iFrameSize - 1);
                            }
                            else if (IsFrameEquals(frameID, "TOPE"))
                            {
                                strOriginalArtist = ReadFrameString(fs, iFrameSize - 1);
                            }
                            else if (IsFrameEquals(frameID, "TEXT"))
                            {
                                strLyricist = ReadFrameString(fs, iFrameSize - 1);
                            }
                            else if (IsFrameEquals(frameID, "TOLY"))
                            {
                                strOriginalLyricist = ReadFrameString(fs, iFrameSize - 1);
                            }
                            else if (IsFrameEquals(frameID, "TCOM"))
                            {
                                strComposer = ReadFrameString(fs, iFrameSize - 1);
                            }
                            else if (IsFrameEquals(frameID, "TENC"))
                            {
                                strEncodedBy = ReadFrameString(fs, iFrameSize - 1);
                            }
                            else if (IsFrameEquals(frameID, "TRCK"))
                            {
                                // The track text is split at the first slash: for "3/12",
                                // GetFirstInteger parses the part before it into iTrackNum and the
                                // part after it into iNumTracks; with no slash iNumTracks keeps
                                // its earlier value.
                                string strTrackNo = ReadFrameString(fs, iFrameSize - 1);
                                iTrackNum = Convert.ToInt32(StringUtils.GetFirstInteger(strTrackNo));
                                if (strTrackNo.IndexOf("/") >= 0)
                                    iNumTracks = Convert.ToInt32(StringUtils.GetFirstInteger(strTrackNo.Substring(strTrackNo.IndexOf("/") + 1)));
                            }
                            else if (IsFrameEquals(frameID, "TPOS"))
                            {
                                string strDiscNo = ReadFrameString(fs, iFrameSize - 1);
                                iDiscNum = Convert.ToInt32(StringUtils.GetFirstInteger(strDiscNo));
                                if (strDiscNo.IndexOf("/") >= 0)
                                    iNumDiscs = Convert.ToInt32(StringUtils.GetFirstInteger(strDiscNo.Substring(strDiscNo.IndexOf("/") + 1)));
                            }
                            else if (IsFrameEquals(frameID, "WCOM"))
                            {
                                // URL frames have no encoding byte, so the whole body is read
                                // through the UTF-8 reader; this consumes exactly iFrameSize bytes
                                // only while each character is a single byte.
                                strCommercialInfo = new string(br.ReadChars(iFrameSize));
                            }
                            else if (IsFrameEquals(frameID, "WCOP"))
                            {
                                strCopyrightWebPage = new string(br.ReadChars(iFrameSize));
                            }
                            else if (IsFrameEquals(frameID, "WOAF"))
                            {
                                strAudioFileWebPage = new string(br.ReadChars(iFrameSize));
                            }
                            else if (IsFrameEquals(frameID, "WOAR"))
                            {
                                strArtistWebPage = new string(br.ReadChars(iFrameSize));
                            }
                            else if (IsFrameEquals(frameID, "WOAS"))
                            {
                                strAudioSourceWebPage = new string(br.ReadChars(iFrameSize));
                            }
                            else if (IsFrameEquals(frameID, "WORS"))
                            {
                                strRadioWebPage = new string(br.ReadChars(iFrameSize));
                            }
                            else if (IsFrameEquals(frameID, "WPAY"))
                            {
                                strPaymentWebPage = new string(br.ReadChars(iFrameSize));
                            }
                            else if (IsFrameEquals(frameID, "WPUB"))
                            {
                                strPublishersWebPage = new string(br.ReadChars(iFrameSize));
                            }
                            else if (IsFrameEquals(frameID, "COMM"))
                            {
                                // A COMM frame holds an encoding byte, a three-character language
                                // code, a terminated description, then the comment text; language
                                // and description are read only to move past them.
                                byte encoding = br.ReadByte();
                                char[] lang = br.ReadChars(3);
                                BinaryReader brComment;
                                string desc;

                                switch ((TextEncoding)encoding)
                                {
                                    case TextEncoding.Latin1:
                                        brComment = new BinaryReader(fs, FileUtils.Latin1);
  
                                        desc = FileUtils.ReadTerminatedString(brComment);
                                        // The text length subtracts what the frame has already
                                        // used: 4 for encoding and language, the description, and
                                        // 1 for its terminator. Size 20 with description "ab"
                                        // leaves 20 − 2 − 4 − 1 = 13 characters, and Latin-1 makes
                                        // characters equal bytes.
                                        strComments = new string(brComment.ReadChars(iFrameSize - desc.Length - 4 - 1));
                                        break;

                                    case TextEncoding.UTF16:
                                    case TextEncoding.UTF16BE:
                                        // UTF-16 comments are not decoded; taking the four bytes
                                        // already read off the size lands the skip on the next
                                        // frame header, and strComments keeps its earlier value.
                                        fs.Seek(iFrameSize - 4, SeekOrigin.Current);    // Skip the string length and encoding + language + padding
                                        break;

                                    case TextEncoding.UTF8:
                                        brComment = new BinaryReader(fs, System.Text.Encoding.UTF8);

                                        desc = FileUtils.ReadTerminatedString(brComment);
                                        // Here the description is measured in bytes, since UTF-8
                                        // characters can take more than one byte; a description
                                        // "é" counts 2, not 1.
                                        strComments = System.Text.Encoding.UTF8.GetString(brComment.ReadBytes(iFrameSize - System.Text.Encoding.UTF8.GetByteCount(desc) - 4 - 1));
                                        break;
                                }
                            }
                            else if (IsFrameEquals(frameID, "APIC"))
                            {
                                // Picture bytes are saved to a temp-folder file before loading.
                                // The name is "cover.jpg" unless Album already holds a non-empty
                                // value, which depends on a TALB frame coming earlier in the tag.
                                string coverImage = StringUtils.MakeDir(Path.GetTempPath()) + "cover.jpg";

                                // Album name used as filename
                                if ((this.Album != string.Empty) && (this.Album != null))
                                    coverImage = StringUtils.MakeDir(Path.GetTempPath()) + string.Format("{0}.jpg",StringUtils.ValidateFilename(this.Album));


                                // Marks where the frame body begins, so the picture length can
                                // later be found from how much of the body the header fields used.
                                long pictureStart = fs.Position;

                                byte encoding = br.ReadByte();

                                BinaryReader brPicture;
                                string mimeType;
                                byte picType;
                                string desc;

                                switch ((TextEncoding)encoding)
                                {
                                    case TextEncoding.Latin1:
                                        brPicture = new BinaryReader(fs, FileUtils.Latin1);

                                        mimeType = FileUtils.ReadTerminatedString(brPicture);
                                        picType = br.ReadByte();
                                        desc = FileUtils.ReadTerminatedString(brPicture);

                                        if (mimeType.ToLower().StartsWith("image/"))
                                            coverImage = Path.ChangeExtension(coverImage, StringUtils.ValidateFilename(mimeType.Substring(6)));

                                        long pictureBytesStart = fs.Position;
                                        // For example, a frame of size 1000 spends 1 byte on
                                        // encoding, 10 on "image/png" plus terminator, 1 on the
                                        // type byte and 1 on an empty description's terminator.
                                        // That leaves 1000 − 13 = 987 image bytes.
                                        long pictureBytesLength = iFrameSize - (pictureBytesStart - pictureStart);

                                        // Only front cover, back cover, leaflet, media and artist
                                        // pictures are saved, and every other type is skipped by
                                        // length. A later picture of a kept type replaces the
                                        // field set by an earlier one.
                                        switch ((PictureType)picType)
                                        {
                                            case PictureType.FrontCover:
                                                // All five kept types write to the same coverImage
                                                // path.
                                                imgCover = ReadPicture(br, pictureBytesLength, coverImage);
                                                break;
                                            case PictureType.BackCover:
                                                imgBackCover = ReadPicture(br, pictureBytesLength, coverImage);
                                                break;
                                            case PictureType.Leaflet:
                                                imgLeaflet = ReadPicture(br, pictureBytesLength, coverImage);
                                                break;
                                            case PictureType.Media:
                                                imgMedia = ReadPicture(br, pictureBytesLength, coverImage);
                                                break;
                                            case PictureType.Artist:
                                                imgArtist = ReadPicture(br, pictureBytesLength, coverImage);
                                                break;
                                            default:
                                                fs.Seek(pictureBytesLength, SeekOrigin.Current);
                                                break;
                                        }
                                        break;

                                    case TextEncoding.UTF16:
                                    case TextEncoding.UTF16BE:
                                        // Only the encoding byte has been read, so skipping
                                        // iFrameSize − 1 bytes reaches the next frame header;
                                        // UTF-16 pictures are not loaded.
                                        fs.Seek(iFrameSize - 1, SeekOrigin.Current);       // Skip the string length and encoding
                                        break;

                                    case TextEncoding.UTF8:
                                        brPicture = new BinaryReader(fs, System.Text.Encoding.UTF8);

                                        mimeType = FileUtils.ReadTerminatedString(brPicture);
                                        picType = br.ReadByte();
                                        desc = FileUtils.ReadTerminatedString(brPicture);

                                        if (mimeType.ToLower().StartsWith("image/"))
                                            coverImage = Path.ChangeExtension(coverImage, StringUtils.ValidateFilename(mimeType.Substring(6)));

                                        // Same steps as the Latin-1 branch; pictureBytesStart and
                                        // pictureBytesLength reuse that branch's declarations,
                                        // which C# allows across sections of one switch.
                                        pictureBytesStart = fs.Position;
                                        pictureBytesLength = iFrameSize - (pictureBytesStart - pictureStart);

                                        switch ((PictureType)picType)
                                        {
                                            case PictureType.FrontCover:
                                                imgCover = ReadPicture(br, pictureBytesLength, coverImage);
                                                break;
                                            case PictureType.BackCover:
                                                imgBackCover = ReadPicture(br, pictureBytesLength, coverImage);
                                                break;
                                            case PictureType.Leaflet:
                                                imgLeaflet = ReadPicture(br, pictureBytesLength, coverImage);
                                                break;
                                            case PictureType.Media:
                                                imgMedia = ReadPicture(br, pictureBytesLength, coverImage);
                                                break;
                                            case PictureType.Artist:
                                                imgArtist = ReadPicture(br, pictureBytesLength, coverImage);
                                                break;
                                            default:
                                                fs.Seek(pictureBytesLength, SeekOrigin.Current);
                                                break;
                                        }
                                        break;
                                }                            
                            }
                            else
                            {
                                // A frame ID of four zero bytes means the padding after the last
                                // frame has been reached, so nothing more is read.
                                if (IsFrameEquals(frameID, "\0\0\0\0"))
                                {
                                    break;
                                }
                                //WHERE NOT USING THIS INFO, SO WE SKIP OVER
                                fs.Seek(iFrameSize, SeekOrigin.Current); // Skip this frame.
                            }
                        }
                        catch (EndOfStreamException)
                        {
                            // Running out of file mid-frame ends the walk with the fields filled
                            // so far. Any other exception falls to the next catch, and the loop
                            // reads the next header from wherever the stream stopped.
                            break;
                        }
                        catch
                        {
                        }
                    }
                }
            }
            finally
            {
                // Done with the tag.
                br.Close();
                // The finally block releases the file even when parsing throws; BinaryReader.Close
                // already closes fs, so this call only repeats it.
                fs.Close(); // File is closed. unlocked.
            }
        }

        /// <summary>
        /// Compares the first four characters only; both arguments need at least four, or indexing
        /// throws IndexOutOfRangeException, which Load's general catch absorbs.
        /// </summary>
        protected static bool IsFrameEquals(char[] cFrameID, string strFrameID)
        {
            if ((cFrameID[0] == strFrameID[0]) && (cFrameID[1] == strFrameID[1]) && (cFrameID[2] == strFrameID[2]) && (cFrameID[3] == strFrameID[3]))
            {
                return true;
            }
            else
                return false;

        }

        /// <summary>
        /// Reads the encoding byte itself, then decodes count bytes of text; callers pass the frame
        /// size less one so the read ends where the frame does. An encoding byte above 3 returns an
        /// empty string without reading further.
        /// </summary>
        protected static string ReadFrameString(FileStream fs, int count)
        {
            byte encoding = (byte)fs.ReadByte();
            BinaryReader brString;
            string result = string.Empty;

            switch ((TextEncoding)encoding)
            {
                
                case TextEncoding.Latin1:
                    brString = new BinaryReader(fs, FileUtils.Latin1);
                    // Latin-1 maps each byte to one character, so count characters is count bytes.
                    result = new string(brString.ReadChars(count));
                    break;
                
                case TextEncoding.UTF16:
                    brString = new BinaryReader(fs, System.Text.Encoding.Unicode);
                    // UTF-16 takes two bytes per character, so count 10 gives 5 characters; the
                    // first is the byte order mark ID3v2 puts before UTF-16 text, and Substring
                    // drops it, leaving 4.
                    result = new string(brString.ReadChars(count / 2));
                    result = result.Substring(1, result.Length -1);
                    break;

                case TextEncoding.UTF16BE:
                    brString = new BinaryReader(fs, System.Text.Encoding.BigEndianUnicode);
                    // UTF-16BE text carries no byte order mark in ID3v2, so nothing is stripped.
                    result = new string(brString.ReadChars(count / 2));
                    break;
                
                case TextEncoding.UTF8:
                    brString = new BinaryReader(fs, System.Text.Encoding.UTF8);
                    // Reading raw bytes and decoding them in one go keeps count a byte count even
                    // when characters take several bytes.
                    result = System.Text.Encoding.UTF8.GetString(brString.ReadBytes(count));
                    break;
            }
            // The text ends at its terminator; what follows it is ignored.
            int iTerminator = result.IndexOf('\0');
            // "Rock\0" and "Rock\0\0" both give "Rock"; text without a terminator is returned
            // whole.
            return (iTerminator < 0) ? result : result.Substring(0, iTerminator);
        }

        /// <summary>
        /// Consumes iFileSize bytes from br, writes them to strCoverFilename and returns the image
        /// loaded from that file. If the file cannot be created or written it returns null, but the
        /// bytes are already consumed, so Load still lands on the next frame. Image.FromFile keeps
        /// the file locked while the returned image is alive.
        /// </summary>
        protected System.Drawing.Image ReadPicture(BinaryReader br, long iFileSize, string strCoverFilename)
        {
            // Picture data has to lie within the remaining stream
            if ((iFileSize < 0) || (iFileSize > br.BaseStream.Length - br.BaseStream.Position))
                throw new InvalidDataException("Invalid picture size.");

            // Read all data into memory
            Byte[] bImage = new byte[iFileSize];
            br.Read(bImage, 0, (int)iFileSize);

            // Save data to disk
            FileStream fs = null;
            BinaryWriter bwImage = null;
            try
            {
                // File.Create overwrites an existing file of that name, so each saved picture
                // replaces the previous one at the same path.
                fs = File.Create(strCoverFilename);
                bwImage = new BinaryWriter(fs);
                bwImage.Write(bImage);
            }
            catch
            {
                return null;
            }
            finally
            {
                // Closing the writer also closes fs; the second check covers the case where
                // File.Create succeeded but the writer was never created.
                if (bwImage != null)
                    bwImage.Close();
                if (fs != null)
                    fs.Close();
            }

            // Load into .NET from disk
            return (System.Drawing.Image.FromFile(strCoverFilename));
        }
    }
}
