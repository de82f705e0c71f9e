using System;
using System.IO;
using Playlists;

namespace MyUtils
{
	/// <summary>
	/// Utilities for the playlists
	/// </summary>
	abstract class PlaylistUtils
	{
		/// <summary>
		/// Load the playlist from the known format
		/// </summary>
		/// <param name="strFilename">File to read from.</param>
		/// <returns>the loaded playlist, or null if the format is unknown</returns>
		public static Playlist LoadPlaylist(string strFilename)
		{
			Playlist ply = null;
			// The extension is lowercased, so ".M3U" and ".m3u" pick the same reader. A name with
			// no extension, or any extension not listed, leaves ply null.
			switch (Path.GetExtension(strFilename).ToLower())
			{
				case ".m3u":
				case ".m4u":
				case ".m3u8":
					ply = new Winamp();
					break;
				case ".pls":
					ply = new PlaylistFormat();
					break;
				case ".txt":
					ply = new PlainText();
					break;
				case ".b4s":
					ply = new Winamp3();
					break;
				case ".xspf":
					ply = new XMLShareablePlaylistFormat();
					break;
				case ".ram":
					ply = new RealMedia();
					break;
				case ".smi":
				case ".smil":
					ply = new SimpleMediaInformationList();
					break;
				case ".mpcpl":
					ply = new MediaPlayerClassicPlaylist();
					break;
				case ".wpl":
					ply = new WindowsMediaPlayer();
					break;
				case ".asx":
				case ".wax":
				case ".wvx":
				case ".wmx":
					ply = new WindowsMediaRedirector();
					break;
			}
			// Load runs only when a reader matched the extension, so unknown formats return null
			// without touching the file.
			if (ply != null)
				ply.Load(strFilename);

			return ply;
		}

		/// <summary>
		/// Check whether the playlist can be saved in the format of the file
		/// </summary>
		/// <param name="ply">Playlsit to save</param>
		/// <param name="strFilename">File to save to.</param>
		/// <returns>whether the format is supported for saving or not</returns>
		public static bool SavePlaylist(Playlist ply, string strFilename)
		{
			bool bSupported = false;
			// A null playlist returns false without looking at the file name.
			if (ply != null)
			{
				// Extensions are matched case-insensitively, as in LoadPlaylist.
				switch (Path.GetExtension(strFilename).ToLower())
				{
					case ".m3u":
					case ".m4u":
					case ".m3u8":
						ply = new Winamp();
						bSupported = true;
						break;
					case ".pls":
						ply = new PlaylistFormat();
						bSupported = true;
						break;
					case ".txt":
						ply = new PlainText();
						bSupported = true;
						break;
					case ".b4s":
						ply = new Winamp3();
						bSupported = true;
						break;
					case ".xspf":
						ply = new XMLShareablePlaylistFormat();
						bSupported = true;
						break;
					case ".ram":
						ply = new RealMedia();
						bSupported = true;
						break;
					case ".smi":
					case ".smil":
						ply = new SimpleMediaInformationList();
						bSupported = true;
						break;
					case ".mpcpl":
						ply = new MediaPlayerClassicPlaylist();
						bSupported = true;
						break;
					case ".wpl":
						ply = new WindowsMediaPlayer();
						bSupported = true;
						break;
					case ".asx":
					case ".wax":
					case ".wvx":
					case ".wmx":
						ply = new WindowsMediaRedirector();
						bSupported = true;
						break;
				}
			}
			// False when the playlist is null or the extension is not in the list.
			return bSupported;
		}

		/// <summary>
		/// check whether file is a playlist or not
		/// </summary>
		/// <param name="strFilename">File to check</param>
		/// <returns>true if playlist else false</returns>
		public static bool IsPlaylistFormat(string strFilename)
		{
			bool blnIs = false;
			// Checks the extension only, not the file contents. Matching ignores case, and a name
			// with no extension gives false.
			switch (Path.GetExtension(strFilename).ToLower())
			{
				case ".m3u":
					blnIs = true;
					break;
				case ".pls":
					blnIs = true;
					break;
				case ".asx":
					blnIs = true;
					break;
				case ".wpl":
					blnIs = true;
					break;
				case ".m3u8":
					blnIs = true;
					break;
				case ".m4u":
					blnIs = true;
					break;
				case ".b4s":
					blnIs = true;
					break;
				case ".xspf":
					blnIs = true;
					break;
				case ".ram":
					blnIs = true;
					break;
				case ".txt":
					blnIs = true;
					break;
				case ".smi":
				case ".smil":
					blnIs = true;
					break;
				case ".mpcpl":
					blnIs = true;
					break;
				case ".wvx":
					blnIs = true;
					break;
				case ".wax":
					blnIs = true;
					break;
				case ".wmx":
					blnIs = true;
					break;
			}
			return blnIs;
		}
	}
}
