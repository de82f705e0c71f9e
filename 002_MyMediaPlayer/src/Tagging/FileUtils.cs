using System;
using System.IO;
using System.Text;

namespace Tagging
{
	class FileUtils
	{
		/// <summary>
		/// Latin-1: one char a byte, as the tag readers take their four-character ids and 8-bit texts.
		/// </summary>
		public static readonly Encoding Latin1 = Encoding.GetEncoding("iso-8859-1");
		/// <summary>
		/// Reverses byte order. For example, 0x1234 becomes 0x3412.
		/// </summary>
		public static ushort SwapUInt16(ushort uinteger)
		{
			byte[] bytes = { (byte)(uinteger & 0x00ff), (byte)(uinteger >> 8 & 0x00ff) };
			return (ushort)((bytes[0] << 8) + bytes[1]);
		}
		/// <summary>
		/// Reverses the four bytes. For example, 0x11223344 becomes 0x44332211.
		/// </summary>
		public static uint SwapUInt32(uint uinteger)
		{
			byte[] bytes = { (byte)(uinteger & 0x000000ff), (byte)(uinteger >> 8 & 0x000000ff), 
						   (byte)(uinteger >> 16 & 0x000000ff),  (byte)(uinteger >> 24 & 0x000000ff)};
			return (uint)((bytes[0] << 24) + (bytes[1] << 16) + (bytes[2] << 8) + bytes[3]);
		}
		/// <summary>
		/// Reads a syncsafe integer, 7 bits in each byte. For example, 0x00000201 becomes 0x101.
		/// </summary>
		public static uint FromSyncsafe(uint uinteger)
		{
			return ((uinteger >> 3) & 0x0FE00000) | ((uinteger >> 2) & 0x001FC000) | ((uinteger >> 1) & 0x00003F80) | (uinteger & 0x7F);
		}
		/// <summary>
		/// Swap a 64 bit integer
		/// </summary>
		public static long SwapInt64(long i)
		{
			byte[] b = { (byte)(i &     0x00000000000000ff), (byte)(i >> 0x0008 & 0x00000000000000ff),
						 (byte)(i >> 0x0010 & 0x00000000000000ff), (byte)(i >> 0x0018 & 0x00000000000000ff),
						 (byte)(i >> 0x0020 & 0x00000000000000ff), (byte)(i >> 0x0028 & 0x00000000000000ff),
						 (byte)(i >> 0x0030 & 0x00000000000000ff), (byte)(i >> 0x0038 & 0x00000000000000ff) };
			return ((long)b[0] << 0x38) + ((long)b[1] << 0x30) + ((long)b[2] << 0x28) + ((long)b[3] << 0x20) +
						 ((long)b[4] << 0x18) + ((long)b[5] << 0x10) + ((long)b[6] << 0x08) + (long)b[7];
		}
		/// <summary>
		/// Reads a 24 bit unsigned integer from the specified stream
		/// </summary>
		public static uint ReadUInt24(FileStream fs)
		{
			// Reads big-endian: bytes 01 02 03 give 0x010203. At end of stream ReadByte returns
			// -1, which the cast turns into 0xFF.
			byte nByte1 = (byte)fs.ReadByte();
			byte nByte2 = (byte)fs.ReadByte();
			byte nByte3 = (byte)fs.ReadByte();
			return (uint)((nByte1 << 16) + (nByte2 << 8) + nByte3);
		}

		/// <summary>
		/// Reads a NULL terminated string
		/// </summary>
		/// <param name="br">BinaryReader to be read</param>
		/// <returns>String read from the stream</returns>
		public static string ReadTerminatedString(BinaryReader br)
		{
			StringBuilder sb = new StringBuilder();
			// Seeded with a non-zero value so the loop reads at least once.
			char b = '\n';
			while (b != 0)
			{
				// Decoded with the reader's encoding. The zero terminator is consumed but not
				// appended. End of stream throws EndOfStreamException.
				b = br.ReadChar();
				if (b != 0)
					sb.Append(b);
			}
			return sb.ToString();
		}
		/// <summary>
		/// Reads a Unicode String of the specified length
		/// </summary>
		public static string ReadUnicodeString(FileStream fs, int count)
		{
			// count is in bytes, not characters: 8 bytes give 4 UTF-16 little-endian characters.
			// If Read returns fewer bytes, the rest stay zero.
			byte[] c = new byte[count];
			fs.Read(c, 0, count);
			return System.Text.Encoding.Unicode.GetString(c);
		}
	}
}
