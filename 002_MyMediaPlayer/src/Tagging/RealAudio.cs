using System;
using System.Text;
using System.IO;

namespace Tagging
{
    class RealAudio : Tag
    {
        #region Variables
        protected string strCopyright;
        #endregion

        #region Properties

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
            UInt32 fccType;
            UInt32 dwSize;
            UInt16 wVersion;
            UInt16 wLen;


            fs = File.OpenRead(Filename);
            br = new BinaryReader(fs, FileUtils.Latin1);

            // A truncated file makes a read throw, and the finally still closes the reader and
            // stream. The exception then reaches the caller, and any strings read before it stay
            // in the fields.
            try
            {
                while (fs.Position < fs.Length)
                {
                    fccType = br.ReadUInt32();
                    // The size counts the 8 header bytes just read, so a chunk whose size is 30
                    // leaves 22 bytes to skip.
                    dwSize = FileUtils.SwapUInt32(br.ReadUInt32());

                    switch (fccType)
                    {
                        // Is it a RealMedia header object?
                        case 0x464D522E: // .RMF
                            fs.Seek(dwSize - 8u, SeekOrigin.Current);
                            break;
                        case 0x544E4F43: // CONT
                            wVersion = br.ReadUInt16();
                            if (wVersion == 0)
                            {
                                // Read The Title String
                                wLen = FileUtils.SwapUInt16(br.ReadUInt16());
                                strTitle = new String(br.ReadChars(wLen));

                                // Read The Artist String
                                wLen = FileUtils.SwapUInt16(br.ReadUInt16());
                                strArtist = new String(br.ReadChars(wLen));

                                // Read The Copyright String
                                wLen = FileUtils.SwapUInt16(br.ReadUInt16());
                                strCopyright = new String(br.ReadChars(wLen));

                                // Read The Comments String
                                wLen = FileUtils.SwapUInt16(br.ReadUInt16());
                                strComments = new String(br.ReadChars(wLen));
                            }
                            break;
                        default:
                            fs.Seek(dwSize - 8u, SeekOrigin.Current);
                            break;


                    }
                }
            }
            finally
            {
                // Close The Stream
                br.Close();
                fs.Close();
            }

            // Exit
            return;
        }

        #endregion
    }




}
