using System;
using System.Text;
using System.IO;

namespace Tagging
{
	/// <summary>
	/// Summary description for AIFF.
	/// </summary>
	class AIFF : Tag
	{
		protected string strCopyright;
		public string Copyright
		{
			get
			{
				return( strCopyright );
			}
		}

		public override void Load(string Filename)
		{
			// open for read
			FileStream fs = File.OpenRead( Filename );
			BinaryReader br = new BinaryReader( fs, FileUtils.Latin1 );

			try
			{
				// check 4cc/size/type
				string fourcc = new String(br.ReadChars(4));
				// AIFF sizes are big-endian, while BinaryReader reads little-endian, so every size
				// is swapped.
				uint sizeFile = FileUtils.SwapUInt32( br.ReadUInt32() );
				string type = new String(br.ReadChars(4));
				if ( fourcc=="FORM" && type=="AIFF" )
				{
					while ( fs.Position < fs.Length )
					{
						string fourccChunk = new String( br.ReadChars(4) );
						int sizeOfChunk = (int)FileUtils.SwapUInt32( br.ReadUInt32() );
						// Sizes above int.MaxValue turn negative in the cast, for example
						// 0x80000000 becomes -2147483648, and are rejected.
						if ( sizeOfChunk < 0 )
							throw new InvalidDataException( "Invalid chunk size" );
						// A chunk that claims more bytes than remain is read only up to the end of
						// the file.
						int sizeToRead = (int)Math.Min( sizeOfChunk, Math.Max( 0, fs.Length - fs.Position ) );
						switch ( fourccChunk )
						{	
							case "NAME":
								// title
								strTitle = MyUtils.StringUtils.TerminateString( new String( br.ReadChars(sizeToRead) ), '\0' );
								break;
							case "AUTH":
								// artist
								strArtist = MyUtils.StringUtils.TerminateString( new String( br.ReadChars(sizeToRead) ), '\0' );
								break;
							case "(c) ":
								// copyright
								strCopyright = MyUtils.StringUtils.TerminateString( new String( br.ReadChars(sizeToRead) ), '\0' );
								break;
							case "ANNO":
								// comments
								strComments = MyUtils.StringUtils.TerminateString( new String( br.ReadChars(sizeToRead) ), '\0' );
								break;
							default:
								// skip the chunk
								fs.Seek( sizeOfChunk, SeekOrigin.Current );
								break;
						}
						// chunks of odd size are followed by a pad byte
						if ( sizeOfChunk % 2 != 0 )
							fs.Seek( 1, SeekOrigin.Current );
					}
				}
			}
			finally
			{
				br.Close();
				fs.Close();
			}
		}
	}
}
