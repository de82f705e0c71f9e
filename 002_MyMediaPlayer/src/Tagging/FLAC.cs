/*
 * Reads Vorbis comment metadata from a FLAC file into the fields inherited from Tag and the extra
 * fields declared here. After the "fLaC" marker it walks the metadata blocks, each made of a type
 * byte and a length. A VorbisComment block is parsed field by field, and every other block is
 * skipped by its length. The walk stops at the block flagged as last or at the end of the stream.
 * BoundedLength keeps each string read within the bytes that remain.
 */
using System;
using System.Text;
using System.IO;

namespace Tagging
{
	/// <summary>
	/// Summary description for FLAC.
	/// </summary>
	class FLAC : Tag
	{
		/// <summary>
		/// Numbered as the block type codes of the FLAC format, so a header byte with its top bit
		/// masked casts straight to a member.
		/// </summary>
		public enum BlockTypes
		{
			StreamInfo = 0,
			Padding,
			Application,
			SeekTable,
			VorbisComment,
			CueSheet,
			Picture
		}

		protected string strVersion;
		protected string strPerformer;
		protected string strCopyright;
		protected string strLicense;
		protected string strOrganisation;
		protected string strDescription;
		protected string strLocation;
		protected string strContact;
		protected string strISRC;
		
		public string Version
		{
			get
			{
				return( strVersion );
			}
		}
		public string Performer
		{
			get
			{
				return( strPerformer );
			}
		}
		public string Copyright
		{
			get
			{
				return( strCopyright );
			}
		}
		public string License
		{
			get
			{
				return( strLicense );
			}
		}
		public string Organisation
		{
			get
			{
				return( strOrganisation );
			}
		}
		public string Description
		{
			get
			{
				return( strDescription );
			}
		}
		public string Location
		{
			get
			{
				return( strLocation );
			}
		}
		public string Contact
		{
			get
			{
				return( strContact );
			}
		}
		public string ISRC
		{
			get
			{
				return( strISRC );
			}
		}

		public override void Load(string Filename)
		{
			// open for read
			FileStream fs = File.OpenRead( Filename );
			BinaryReader br = new BinaryReader( fs, System.Text.Encoding.UTF8 );

			try
			{
				// check for fourcc
				string fourcc = new String(br.ReadChars(4));
				if ( fourcc=="fLaC" )
				{
					// read all the blocks
					while ( fs.Position < fs.Length )
					{
						// The top bit of this header byte marks the last metadata block; it is
						// masked off below, so a last-block VorbisComment is still read.
						byte blockType = br.ReadByte();
						uint blockLength = FileUtils.ReadUInt24( fs );

						switch ( (BlockTypes)(blockType & 0x7F) )
						{
							case BlockTypes.VorbisComment:
								{
									// Vorbis comment lengths and counts are little-endian, which
									// matches BinaryReader, unlike the block header.
									uint vendorStringLength = br.ReadUInt32();
									// The read is capped at the bytes left, so a corrupt length
									// cannot ask for more than the file holds.
									string vendorString = System.Text.Encoding.UTF8.GetString( br.ReadBytes( BoundedLength( fs, vendorStringLength ) ) );

									uint numComments = br.ReadUInt32();
									// Also stops at the end of the stream even if numComments
									// promises more. The block is left by reading every comment
									// rather than by seeking blockLength.
									for ( int n=0; n < numComments && fs.Position < fs.Length; n++ )
									{
										// length in bytes of comment
										uint commentLength = br.ReadUInt32();

										// get the comment in question
										string szComment = System.Text.Encoding.UTF8.GetString( br.ReadBytes( BoundedLength( fs, commentLength ) ) );
										// Matching takes the whole field name up to "=", so a field
										// such as "ALBUMARTIST=" is not taken as ALBUM.
										if ( szComment.ToUpper().StartsWith("TITLE=") )
										{
											// Everything after the first '=' is the value, so
											// "TITLE=a=b" gives "a=b". ToUpper makes field names
											// case-insensitive, and a field that repeats keeps its
											// last value.
											strTitle = szComment.Substring( szComment.IndexOf("=")+1 );
										}
										else if ( szComment.ToUpper().StartsWith("VERSION=") )
										{
											strVersion = szComment.Substring( szComment.IndexOf("=")+1 );
										}
										else if ( szComment.ToUpper().StartsWith("ALBUM=") )
										{
											strAlbum = szComment.Substring( szComment.IndexOf("=")+1 );
										}
										else if ( szComment.ToUpper().StartsWith("TRACKNUMBER=") )
										{
											string strTrackNumbers = szComment.Substring( szComment.IndexOf("=")+1 );

											// parse track numbers
											iTrackNum = Convert.ToInt32( MyUtils.StringUtils.GetFirstInteger( strTrackNumbers ) );
											// For "3/12" the track number comes from the whole
											// text and the total from "12", the text after '/'.
											// Without a '/', iNumTracks keeps its earlier value.
											if ( strTrackNumbers.IndexOf('/') >=0 )
											{
												iNumTracks = Convert.ToInt32(  MyUtils.StringUtils.GetFirstInteger( strTrackNumbers.Substring( strTrackNumbers.IndexOf('/')+1 ) ) );
											}
										}
										else if ( szComment.ToUpper().StartsWith("ARTIST=") )
										{
											strArtist = szComment.Substring( szComment.IndexOf("=")+1 );
										}
										else if ( szComment.ToUpper().StartsWith("PERFORMER=") )
										{
											strPerformer = szComment.Substring( szComment.IndexOf("=")+1 );
										}
										else if ( szComment.ToUpper().StartsWith("COPYRIGHT=") )
										{
											strCopyright = szComment.Substring( szComment.IndexOf("=")+1 );
										}
										else if ( szComment.ToUpper().StartsWith("LICENSE=") )
										{
											strLicense = szComment.Substring( szComment.IndexOf("=")+1 );
										}
										else if ( szComment.ToUpper().StartsWith("ORGANIZATION=") )
										{
											// The field name is matched with the spelling
											// ORGANIZATION but stored in strOrganisation.
											strOrganisation = szComment.Substring( szComment.IndexOf("=")+1 );
										}
										else if ( szComment.ToUpper().StartsWith("DESCRIPTION=") )
										{
											strDescription = szComment.Substring( szComment.IndexOf("=")+1 );
										}
										else if ( szComment.ToUpper().StartsWith("GENRE=") )
										{
											strGenre = szComment.Substring( szComment.IndexOf("=")+1 );
										}
										else if ( szComment.ToUpper().StartsWith("DATE=") )
										{
											// A full date such as "2004-05-01" gives its year.
											Int32.TryParse( MyUtils.StringUtils.GetFirstInteger( szComment.Substring( szComment.IndexOf("=")+1 ) ), out iYear );
										}
										else if ( szComment.ToUpper().StartsWith("LOCATION=") )
										{
											strLocation = szComment.Substring( szComment.IndexOf("=")+1 );
										}
										else if ( szComment.ToUpper().StartsWith("CONTACT=") )
										{
											strContact = szComment.Substring( szComment.IndexOf("=")+1 );
										}
										else if ( szComment.ToUpper().StartsWith("ISRC=") )
										{
											strISRC = szComment.Substring( szComment.IndexOf("=")+1 );
										}
										else if ( szComment.ToUpper().StartsWith("COMMENT=") )
										{
											strComments = szComment.Substring( szComment.IndexOf("=")+1 );
										}
									}
								}
								break;
							default:
								// unrecognised block, just skip
								fs.Seek( blockLength, SeekOrigin.Current );
								break;
						}
						// Checked after the block is handled, so the last block is still parsed
						// before the walk ends and audio data is never read as a header.
						if ( (blockType & 0x80) != 0 )
							break;
					}
				}
			}
			finally
			{
				br.Close();
				fs.Close();
			}
		}

		/// <summary>
		/// Returns the smaller of the requested length and the bytes left, as an int because
		/// ReadBytes takes one. Asking for 1000 with 200 bytes left gives 200, and a negative
		/// remainder counts as 0.
		/// </summary>
		private static int BoundedLength( Stream s, long length )
		{
			long remaining = Math.Max( 0, s.Length - s.Position );
			return (int)Math.Min( Math.Min( length, remaining ), int.MaxValue );
		}
	}
}
