/*
 * Maps a file name to a readable audio format label, chosen only by its extension after lowering
 * its case. Unknown extensions, or names with no extension, give "Unknown".
 */
using System;
using System.IO;
using Tagging;
using System.Security.Cryptography;

namespace MyUtils
{
	class AudioUtils
	{
		public static string GetTypeFormat(string Filename)
		{
			// Default kept when no case matches, for example "track.xyz" or a name with no
			// extension.
			string FormatStr = "Unknown";

			// Lowering lets "SONG.MP3" match ".mp3", and the extension includes its dot. A null
			// file name makes GetExtension return null, so ToLower throws.
			switch (Path.GetExtension(Filename).ToLower())
			{
				case ".mpa":
					FormatStr = "MPEG 1 Audio";
					break;
				case ".mp2":
					FormatStr = "MPEG 1 Layer 2";
					break;
				case ".mp3":
					FormatStr = "MPEG 1 Layer 3";
					break;
				case ".aac":
					FormatStr = "Advanced Audio Coding";
					break;
				// Stacked labels share one result, so .m4a, .m4b and .m4p all give "MP4 Audio".
				case ".m4a":
				case ".m4b":
				case ".m4p":
					FormatStr = "MP4 Audio";
					break;
				case ".wav":
					FormatStr = "WAVE Format";
					break;
				case ".aif":
				case ".aiff":
				case ".aifc":
					FormatStr = "Audio Interchange File Format";
					break;
				case ".caf":
					FormatStr = "Core Audio File Format";
					break;
				case ".flac":
					FormatStr = "FLAC Format";
					break;
				case ".wma":
					FormatStr = "Windows Media Audio";
					break;
				case ".ra":
					FormatStr = "RealAudio";
					break;
				case ".ogg":
					FormatStr = "OGG Audio Bitstream";
					break;
				case ".at3":
				case ".atrac":
					FormatStr = "Sony ATRAC3";
					break;
				case ".ac3":
					FormatStr = "AC3 Audio";
					break;
				case ".au":
					FormatStr = "Sun AU";
					break;
				case ".snd":
					FormatStr = "DOS Sound";
					break;
				case ".voc":
					FormatStr = "Creative Voice";
					break;
				case ".mka":
					FormatStr = "Matroska Audio";
					break;
				case ".mid":
				case ".midi":
					FormatStr = "Musical Instrument Digital Interface";
					break;
				case ".cda":
					FormatStr = "CD-Audio";
					break;
				case ".amr":
					FormatStr = "Adaptive Multi-Rate Compressed Audio";
					break;
			}
			return FormatStr;
		}
	}
}
