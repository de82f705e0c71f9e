using System;
using System.IO;
using System.Text;

namespace Tagging
{
    class WAVE : Tag
    {
        #region Variables

        /// <summary>
        /// new DateTime() equals DateTime.MinValue, which the property returns when no date entry
        /// is found or the entry fails to parse.
        /// </summary>
        protected DateTime dtRecordedDate = new DateTime();
        protected string strCopyright;

        #endregion

        #region Properties

        public DateTime RecordedDate
        {
            get
            {
                return dtRecordedDate;
            }
        }

        public string Copyright
        {
            get
            {
                return strCopyright;
            }
        }

        #endregion

        #region Methods

        public override void Load(string Filename)
        {
            FileStream fs;
            BinaryReader br;
            string chID;
            UInt32 dwChunkSize;
            string strFileType;
            String fccSubChunkID;
            String strTest;
            UInt32 dwBytes;
            UInt32 subChunkSize;


            fs = File.OpenRead(Filename);
            br = new BinaryReader(fs, FileUtils.Latin1);

            try
            {
                //Chunk ID (RIFF) 4 bytes
                chID = new string(br.ReadChars(4));

                //Chunk datasize i.e. filesize in bytes - 8 - 4 bytes
                dwChunkSize = br.ReadUInt32();

                //File type (WAVE) 4 bytes
                strFileType = new string(br.ReadChars(4));

                //Only read the chunks of a valid wave file
                if (chID == "RIFF" && strFileType == "WAVE")
                {
                    while (fs.Position < fs.Length)
                    {
                        // Lower-casing the ID lets the list case match however the chunk ID is
                        // cased in the file.
                        fccSubChunkID = new string(br.ReadChars(4)).ToLower();
                        subChunkSize = br.ReadUInt32();


                        switch (fccSubChunkID)
                        {
                            case "list":
                                {
                                    strTest = new string(br.ReadChars(4)).ToUpper();
                                    if (strTest != "INFO")
                                        break;

                                    // dwBytes counts the bytes of the chunk consumed so far,
                                    // starting at 4 for the INFO type just read.
                                    dwBytes = 4;
                                    while (dwBytes < subChunkSize)
                                    {
                                        strTest = new string(br.ReadChars(4));
                                        // Each entry is a four-character ID, a 32-bit length and
                                        // then the data; unknown IDs are skipped by that length.
                                        UInt32 len = br.ReadUInt32();
                                        switch (strTest)
                                        {
                                            case "INAM":
                                                strTitle = FileUtils.ReadTerminatedString(br);
                                                break;
                                            case "IGNR":
                                                strGenre = FileUtils.ReadTerminatedString(br);
                                                break;
                                            case "ICRD":
                                                // With a null format provider the current culture is
                                                // used. On failure TryParseExact sets dtRecordedDate
                                                // to DateTime.MinValue, and a bare year parses to
                                                // the first day of that year.
                                                DateTime.TryParseExact(FileUtils.ReadTerminatedString(br), new string[] { "yyyy-MM-dd", "yyyy" }, null, System.Globalization.DateTimeStyles.None, out dtRecordedDate);
                                                break;
                                            case "ICMT":
                                                strComments = FileUtils.ReadTerminatedString(br);
                                                break;
                                            case "IART":
                                                strArtist = FileUtils.ReadTerminatedString(br);
                                                break;
                                            case "ICOP":
                                                strCopyright = FileUtils.ReadTerminatedString(br);
                                                break;
                                            default:
                                                fs.Seek(len, SeekOrigin.Current);
                                                break;
                                        }
                                        // Entry data is padded to an even length: an entry of
                                        // length 5 skips one pad byte, len becomes 6 and dwBytes
                                        // grows by 14 once the 8 header bytes are added.
                                        if (len % 2 != 0)
                                        {
                                            // Need 8 to be even so add a byte
                                            fs.Seek(1, SeekOrigin.Current);
                                            len++;
                                        }
                                        dwBytes += len + 8;
                                    }
                                    break;
                                }

                            default:
                                // Other subchunks are skipped with the same even padding: a size
                                // of 7 skips 8 bytes, and a size of 8 also skips 8.
                                fs.Seek(subChunkSize + subChunkSize % 2, SeekOrigin.Current);

                                break;
                        }
                    }
                }
            }
            finally
            {
                // The reader and stream are closed even when a read throws, and the exception
                // still reaches the caller.
                br.Close();
                fs.Close();
            }

            return;
        }

        #endregion
    }
}
