/*
 * Reads iTunes-style metadata from an MPEG-4 file into the inherited Tag fields and the extra
 * fields below, which are exposed read-only. Load walks atoms in a single loop and skips most of
 * them by their size. It does not skip moov, so moov's children are read as if they were top
 * level, and any udta it meets is parsed straight down through meta, hdlr and ilst. Each ilst item
 * is decoded by its four-character name, with GetPayloadLength and ReadPayloadText taking the
 * payload size from the data atom header. Fields are never reset, so values a file lacks keep
 * whatever an earlier Load set.
 */
using System;
using System.Text;
using System.IO;
using System.Drawing;

namespace Tagging
{
    class MP4 : Tag
    {
        protected string strAlbumArtist;
        protected int iDiscNum;
        protected int iNumDiscs;
        protected string strComposer;
        protected string strEncodedBy;
        protected int iBPM;
        protected string strCopyright;
        protected string strDescription;
        protected string strLyrics;
        protected Image imgCover;

        public string AlbumArtist { get { return strAlbumArtist; } }
        public int DiscNum { get { return iDiscNum; } }
        public int NumDiscs { get { return iNumDiscs; } }
        public string Composer { get { return strComposer; } }
        public string EncodedBy { get { return strEncodedBy; } }
        public int BPM { get { return iBPM; } }
        public string Copyright { get { return strCopyright; } }
        public string Description { get { return strDescription; } }
        public string Lyrics { get { return strLyrics; } }
        public Image Cover { get { return imgCover; } }

        public override void Load(string Filename)
        {
            FileStream fs = System.IO.File.OpenRead(Filename);
            // Latin-1 gives one char per byte, so the four-character atom names read as written
            // (© is 0xA9); tag texts are UTF-8 and are decoded from their bytes.
            BinaryReader r = new BinaryReader(fs, FileUtils.Latin1);

            try
            {
                while (fs.Position < fs.Length)
                {
                    try
                    {
                        // Sizes are big-endian and are byte-swapped, but the tag is left as
                        // BinaryReader reads it, little-endian, so the cases below compare
                        // reversed values: the bytes "moov" (6D 6F 6F 76) read as 0x766F6F6D.
                        UInt64 atomLen = FileUtils.SwapUInt32(r.ReadUInt32());
                        UInt32 atomTag = r.ReadUInt32();

                        // A size of 1 means a 64-bit extended size follows; its 8 bytes are taken off,
                        // so the size counts an 8-byte header like the others.
                        if (atomLen == 1)
                            atomLen = (UInt64)FileUtils.SwapInt64(r.ReadInt64()) - 8;

                        // A zero size ends parsing; skipping it by atomLen - 8 would seek back
                        // over the header just read and reread the same atom forever.
                        if (atomLen == 0)
                            break;

                        switch (atomTag)
                        {
                            case 0x70797466: //ftyp
                                uint majorBrand = r.ReadUInt32();
                                uint minorVersion = r.ReadUInt32();

                                // After the 8-byte header, major brand and minor version, the body
                                // holds 4-byte compatible brands; a 24-byte ftyp gives (24 - 16) /
                                // 4 = 2 brands, read and dropped only to move past the atom.
                                for (int i = 0; i < ((int)atomLen - 16) / 4; i++)
                                {
                                    uint compatibleBrand = r.ReadUInt32();
                                }
                                break;
                            case 0x766F6F6D: //moov
                                // Only the moov header is consumed, so the loop continues into its
                                // children.
                                break;
                            case 0x61746475: //udta
                                // The first child of udta is read as meta, a full atom whose 4
                                // version and flag bytes follow its header.
                                uint metaAtomLen = FileUtils.SwapUInt32(r.ReadUInt32());
                                uint metaAtomTag = r.ReadUInt32();
                                uint metaAtomVerFlags = r.ReadUInt32();

                                uint hdlrAtomLen = FileUtils.SwapUInt32(r.ReadUInt32());
                                uint hdlrAtomTag = r.ReadUInt32();

                                // Only hdlr's length is needed, for the offset below, so its body
                                // is skipped.
                                fs.Seek(hdlrAtomLen - 8, SeekOrigin.Current);

                                // ilst header; its items follow
                                uint ilstLen = FileUtils.SwapUInt32(r.ReadUInt32());
                                uint ilstTag = r.ReadUInt32();

                                // Byte position within udta of the first item: 28 fixed header bytes
                                // plus the handler atom length.
                                uint offset = hdlrAtomLen + 28;

                                // Each item is read as holding exactly one data atom.
                                while (offset < atomLen)
                                {
                                    // Each item begins with its 8-byte header and the data atom's
                                    // 16-byte header (size, tag, type byte, 3 type bytes, 4
                                    // reserved), so 24 bytes are read before any payload; with a
                                    // 33-byte hdlr the first item starts at udta byte 33 + 28 =
                                    // 61.
                                    uint ilstAtomLen = FileUtils.SwapUInt32(r.ReadUInt32());
                                    string ilstAtomTag = new string(r.ReadChars(4));

                                    uint dataAtomLen = FileUtils.SwapUInt32(r.ReadUInt32());
                                    uint dataAtomTag = r.ReadUInt32();
                                    byte typeInd = r.ReadByte();
                                    byte[] wellKnownType = r.ReadBytes(3);
                                    uint reserved = r.ReadUInt32();

                                    // offset advances by the whole item size before the payload is
                                    // read, so each case must leave the stream exactly at the
                                    // item's end for the next header to line up.
                                    offset += ilstAtomLen;

                                    // Names are lower-cased before matching, so "aART" matches
                                    // "aart"; the Latin-1 reader makes each name exactly four
                                    // characters.
                                    switch (ilstAtomTag.ToLower())
                                    {
                                        case "©alb":
                                            strAlbum = ReadPayloadText(r, fs, dataAtomLen);
                                            break;
                                        case "©art":
                                            strArtist = ReadPayloadText(r, fs, dataAtomLen);
                                            break;
                                        case "aart":
                                            strAlbumArtist = ReadPayloadText(r, fs, dataAtomLen);
                                            break;
                                        case "©cmt":
                                            strComments = ReadPayloadText(r, fs, dataAtomLen);
                                            break;
                                        // When no integer can be parsed from the date text,
                                        // TryParse sets iYear to 0.
                                        case "©day":
                                            // The year leads a date such as "2004-05-01".
                                            Int32.TryParse(MyUtils.StringUtils.GetFirstInteger(ReadPayloadText(r, fs, dataAtomLen)), out iYear);
                                            break;
                                        case "©nam":
                                            strTitle = ReadPayloadText(r, fs, dataAtomLen);
                                            break;
                                        case "©gen":
                                            strGenre = ReadPayloadText(r, fs, dataAtomLen);
                                            break;
                                        case "trkn": //Track $x of $y, as 16 bit numbers after 2 empty bytes
                                            // The 4 bytes read as one big-endian number hold the 2
                                            // empty bytes plus the track number, so bytes 00 00 00
                                            // 05 give 5; with the 2-byte total, 6 payload bytes
                                            // are consumed, and the seek skips the rest of the
                                            // payload.
                                            iTrackNum = (int)FileUtils.SwapUInt32(r.ReadUInt32());
                                            iNumTracks = FileUtils.SwapUInt16(r.ReadUInt16());
                                            fs.Seek(dataAtomLen - 16 - 6, SeekOrigin.Current);
                                            break;
                                        case "disk": //Disk $x of $y
                                            iDiscNum = (int)FileUtils.SwapUInt32(r.ReadUInt32());
                                            iNumDiscs = FileUtils.SwapUInt16(r.ReadUInt16());
                                            fs.Seek(dataAtomLen - 16 - 6, SeekOrigin.Current);
                                            break;
                                        case "©wrt":
                                            strComposer = ReadPayloadText(r, fs, dataAtomLen);
                                            break;
                                        case "©too":
                                            strEncodedBy = ReadPayloadText(r, fs, dataAtomLen);
                                            break;
                                        case "tmpo":
                                            // Only the 2-byte tempo is read and nothing is
                                            // skipped, so the next item lines up when the payload
                                            // is exactly 2 bytes.
                                            iBPM = FileUtils.SwapUInt16(r.ReadUInt16());
                                            break;
                                        case "cprt":
                                            strCopyright = ReadPayloadText(r, fs, dataAtomLen);
                                            break;
                                        case "desc":
                                            strDescription = ReadPayloadText(r, fs, dataAtomLen);
                                            break;
                                        case "©lyr":
                                            strLyrics = ReadPayloadText(r, fs, dataAtomLen);
                                            break;
                                        case "covr":
                                            // The image bytes are written to the system temp
                                            // folder and loaded back as an Image; the file is
                                            // cover.jpg unless Album is non-empty, in which case
                                            // Album, made into a valid file name, names it.
                                            int coverLen = GetPayloadLength(fs, dataAtomLen);
                                            byte[] data = new byte[coverLen];
                                            r.Read(data, 0, coverLen);

                                            string strCoverPath = MyUtils.StringUtils.MakeDir(System.IO.Path.GetTempPath()) + "cover.jpg";
                                            if (Album != string.Empty && Album != null)
                                                strCoverPath = MyUtils.StringUtils.MakeDir(System.IO.Path.GetTempPath()) + string.Format("{0}.jpg", MyUtils.StringUtils.ValidateFilename(Album));

                                            FileStream fsCover = null;
                                            BinaryWriter w = null;
                                            // If creating or writing the file fails, the catch's
                                            // break leaves the case after the finally has closed
                                            // the writer and stream, and imgCover keeps its
                                            // previous value.
                                            try
                                            {
                                                fsCover = File.Create(strCoverPath);
                                                w = new BinaryWriter(fsCover);
                                                w.Write(data);
                                            }
                                            catch { break; }
                                            finally
                                            {
                                                if (w != null) w.Close();
                                                if (fsCover != null) fsCover.Close();
                                            }

                                            // Image.FromFile keeps the file locked while the Image is
                                            // alive, so a later load writing the same name fails its
                                            // write and leaves the cover unset.
                                            imgCover = Image.FromFile(strCoverPath);
                                            break;
                                        case "----":
                                            // A "----" item holds other atoms rather than one data
                                            // atom, so the 16 bytes read as a data header belong
                                            // to its body; seeking the item size less the 24 bytes
                                            // already read lands on the next item.
                                            fs.Seek((int)(ilstAtomLen - 24), SeekOrigin.Current);
                                            break;
                                        default:
                                            // A payload running past the end of the file makes
                                            // GetPayloadLength throw, which ends parsing.
                                            fs.Seek(GetPayloadLength(fs, dataAtomLen), SeekOrigin.Current);
                                            break;
                                    }
                                }
                                break;
                            default:
                                // The seek is atomLen less its 8-byte header; an extended-size
                                // atom already had its extra 8 bytes taken off above, so it is
                                // skipped correctly as well.
                                fs.Seek((long)atomLen - 8, SeekOrigin.Current);
                                break;
                        }
                    }
                    catch (EndOfStreamException)
                    {
                        // Running out of data or a read error ends the loop quietly, keeping what
                        // was parsed; other exception types reach the caller after the finally
                        // closes the file.
                        break;
                    }
                    catch (IOException)
                    {
                        break;
                    }
                }
            }
            finally
            {
                r.Close();
                fs.Close();
            }
        }

        /// <summary>
        /// A text payload, which MP4 tags keep as UTF-8.
        /// </summary>
        private static string ReadPayloadText(BinaryReader r, FileStream fs, uint dataAtomLen)
        {
            // Example: a data atom of size 21 yields 5 payload bytes decoded as UTF-8.
            return Encoding.UTF8.GetString(r.ReadBytes(GetPayloadLength(fs, dataAtomLen)));
        }

        private static int GetPayloadLength(FileStream fs, uint dataAtomLen)
        {
            // dataAtomLen < 16 is tested first so the unsigned subtraction after it cannot wrap;
            // the second test keeps the payload within the bytes left in the file, so a corrupt
            // size raises EndOfStreamException, which Load treats as end of data, instead of an
            // oversized read or allocation.
            if (dataAtomLen < 16 || dataAtomLen - 16 > fs.Length - fs.Position)
                throw new EndOfStreamException();
            return (int)(dataAtomLen - 16);
        }
    }
}
