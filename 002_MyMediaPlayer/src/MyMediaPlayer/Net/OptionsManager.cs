/*
 * Stores the player's Options in the current user's registry, under one main key and three subkeys
 * for Last.fm, Flickr and Picasa. SaveToRegistry writes every field of a given Options. It
 * encrypts the three passwords for the current Windows user and stores them as text.
 * LoadFromRegistry reads the same value names back into a new Options held in opts, which the
 * Options property exposes. Both methods must agree on key paths and value names, and a load needs
 * all four keys to be present.
 */
using System;
using System.Security.Cryptography;
using System.Text;
using Microsoft.Win32;

namespace MyMediaPlayer.Net
{
	public class OptionsManager
	{
		/// <summary>
		/// Relative to HKEY_CURRENT_USER. The trailing backslash lets subkey names be appended
		/// directly, giving Software\MyMediaPlayer.Net\Last.fm.
		/// </summary>
		private const string kOptionsPath = @"Software\MyMediaPlayer.Net\";

		/// <summary>
		/// Null until a load finds the main key. Each such load replaces it with a new Options
		/// before reading any value.
		/// </summary>
		protected Options opts;

		public Options Options
		{
			get { return opts; }
		}
		
		/// <summary>
		/// Returns false when the main key is missing, and opts is then left as it was. It also
		/// returns false when any later step throws, such as a missing subkey, a missing MediaView
		/// value or a password that cannot be decrypted. In that case opts keeps the values read so
		/// far.
		/// </summary>
		public bool LoadFromRegistry()
		{
			bool bSuccess = false;

			RegistryKey rk = Registry.CurrentUser.OpenSubKey( kOptionsPath );
			if ( rk != null )
			{
				try
				{
					opts = new Options();

					// general options
					opts.RememberPositioningAndViews = Convert.ToBoolean( rk.GetValue( "RememberPositioningAndViews" ) );
					// Convert maps an absent value (null) to false for the booleans and to 0 for
					// the integers, so missing general values do not fail the load.
					opts.RememberNowPlayingList = Convert.ToBoolean( rk.GetValue( "RememberNowPlayingList" ) );
					opts.WindowX = Convert.ToInt32( rk.GetValue( "WindowX" ) );
					opts.WindowY = Convert.ToInt32( rk.GetValue( "WindowY" ) );
					opts.WindowWidth = Convert.ToInt32( rk.GetValue( "WindowWidth" ) );
					opts.WindowHeight = Convert.ToInt32( rk.GetValue( "WindowHeight" ) );
					opts.IsWindowMaximised = Convert.ToBoolean( rk.GetValue( "IsWindowMaximised" ) );
					// The view is stored by its enum name. A name not listed here leaves MediaView
					// as a new Options sets it, while a missing value makes ToString throw and the
					// load return false.
					switch ( rk.GetValue( "MediaView" ).ToString() )
					{
						case "Details":
							opts.MediaView = frmMain.View.Details;
							break;
						case "Album":
							opts.MediaView = frmMain.View.Album;
							break;
						case "CoverArt":
							opts.MediaView = frmMain.View.CoverArt;
							break;
						case "Artist":
							opts.MediaView = frmMain.View.Artist;
							break;
						case "VideoDetails":
							opts.MediaView = frmMain.View.VideoDetails;
							break;
						case "ImageDetails":
							opts.MediaView = frmMain.View.ImageDetails;
							break;
						case "Filmstrip":
							opts.MediaView = frmMain.View.Filmstrip;
							break;
						case "Thumbnail":
							opts.MediaView = frmMain.View.Thumbnail;
							break;
					}
					
					// The main key is closed before rk is reused for each subkey. The finally
					// block closes whichever key rk refers to when an exception stops the
					// sequence.
					rk.Close();

					// Last.fm options
					rk = Registry.CurrentUser.OpenSubKey( kOptionsPath + @"Last.fm" );
					// OpenSubKey gives null for a missing subkey, so this first GetValue then
					// throws and the load fails.
					opts.LastFMAutoLogin = Convert.ToBoolean( rk.GetValue( "LastFMAutoLogin" ) );
					opts.LastFMAskForLogin = Convert.ToBoolean( rk.GetValue( "LastFMAskForLogin" ) );
					opts.LastFMUseDefaultLogin = Convert.ToBoolean( rk.GetValue( "LastFMUseDefaultLogin" ) );
					opts.LastFMUsername = rk.GetValue( "LastFMUsername" ).ToString();
					// Data protected for one Windows user cannot be decrypted by another, so
					// Unprotect throws and the load reports failure.
					opts.LastFMPassword = Unprotect( rk.GetValue( "LastFMPassword" ).ToString() );

					rk.Close();

					// Flickr options
					rk = Registry.CurrentUser.OpenSubKey( kOptionsPath + @"Flickr" );
					opts.FlickrAskForLogin = Convert.ToBoolean( rk.GetValue( "FlickrAskForLogin" ) );
					opts.FlickrUseDefaultLogin = Convert.ToBoolean( rk.GetValue( "FlickrUseDefaultLogin" ) );
					opts.FlickrUsername = rk.GetValue( "FlickrUsername" ).ToString();
					opts.FlickrPassword = Unprotect( rk.GetValue( "FlickrPassword" ).ToString() );

					rk.Close();

					// picasa options
					rk = Registry.CurrentUser.OpenSubKey( kOptionsPath + @"Picasa" );
					opts.PicasaAskForLogin = Convert.ToBoolean( rk.GetValue( "PicasaAskForLogin" ) );
					opts.PicasaUseDefaultLogin = Convert.ToBoolean( rk.GetValue( "PicasaUseDefaultLogin" ) );
					opts.PicasaUsername = rk.GetValue( "PicasaUsername" ).ToString();
					opts.PicasaPassword = Unprotect( rk.GetValue( "PicasaPassword" ).ToString() );

					rk.Close();

					bSuccess = true;

				}
				catch
				{
					bSuccess = false;
				}
				finally
				{
					if ( rk != null )
						rk.Close();
				}
			}

			return ( bSuccess );
		}

		/// <summary>
		/// CreateSubKey opens each key or creates it if absent, so the first save builds the whole
		/// layout that LoadFromRegistry expects.
		/// </summary>
		public static void SaveToRegistry( Options options )
		{
			// A null Options writes nothing.
			if ( options == null )
				return;

			// general options
			RegistryKey rk = Registry.CurrentUser.CreateSubKey( kOptionsPath );
			if ( rk != null )
			{
				// SetValue stores a bool as the text "True" or "False" and an int as a DWORD. The
				// loader's Convert calls turn both back.
				rk.SetValue( "RememberPositioningAndViews", options.RememberPositioningAndViews );
				rk.SetValue( "RememberNowPlayingList", options.RememberNowPlayingList );
				rk.SetValue( "WindowX", options.WindowX );
				rk.SetValue( "WindowY", options.WindowY );
				rk.SetValue( "WindowWidth", options.WindowWidth );
				rk.SetValue( "WindowHeight", options.WindowHeight );
				rk.SetValue( "IsWindowMaximised", options.IsWindowMaximised );
				// Written as the enum name, which is the text the loader's switch matches.
				rk.SetValue( "MediaView", options.MediaView.ToString() );
				rk.Close();
			}

			// Last.fm options
			rk = Registry.CurrentUser.CreateSubKey( @"Software\MyMediaPlayer.Net\Last.fm" );
			// These literal paths must stay equal to kOptionsPath plus the subkey names that
			// LoadFromRegistry opens.
			if ( rk != null )
			{
				rk.SetValue( "LastFMAutoLogin", options.LastFMAutoLogin );
				rk.SetValue( "LastFMAskForLogin", options.LastFMAskForLogin );
				rk.SetValue( "LastFMUseDefaultLogin", options.LastFMUseDefaultLogin );
				rk.SetValue( "LastFMUsername", options.LastFMUsername );
				// A null password makes the UTF-8 conversion in Protect throw. That stops the save
				// after the keys already written.
				rk.SetValue( "LastFMPassword", Protect( options.LastFMPassword ) );
				rk.Close();
			}

			// Flickr options
			rk = Registry.CurrentUser.CreateSubKey( @"Software\MyMediaPlayer.Net\Flickr" );
			if ( rk != null )
			{
				rk.SetValue( "FlickrAskForLogin", options.FlickrAskForLogin );
				rk.SetValue( "FlickrUseDefaultLogin", options.FlickrUseDefaultLogin );
				rk.SetValue( "FlickrUsername", options.FlickrUsername );
				rk.SetValue( "FlickrPassword", Protect( options.FlickrPassword ) );
				rk.Close();
			}

			// Picasa options
			rk = Registry.CurrentUser.CreateSubKey( @"Software\MyMediaPlayer.Net\Picasa" );
			if ( rk != null )
			{
				rk.SetValue( "PicasaAskForLogin", options.PicasaAskForLogin );
				rk.SetValue( "PicasaUseDefaultLogin", options.PicasaUseDefaultLogin );
				rk.SetValue( "PicasaUsername", options.PicasaUsername );
				rk.SetValue( "PicasaPassword", Protect( options.PicasaPassword ) );
				rk.Close();
			}
		}

		/// <summary>
		/// Passwords are kept encrypted for the current user (base64 of the protected bytes).
		/// </summary>
		private static string Protect( string strPassword )
		{
			// The UTF-8 bytes are encrypted with no extra entropy, so Unprotect must also pass
			// null. Base64 turns the binary result into text that a string registry value can
			// hold.
			return Convert.ToBase64String( ProtectedData.Protect( Encoding.UTF8.GetBytes( strPassword ), null, DataProtectionScope.CurrentUser ) );
		}

		private static string Unprotect( string strProtected )
		{
			// Reverses Protect step by step: base64 decode, decrypt for the current user, then
			// UTF-8 decode. Text that is not valid base64 throws FormatException.
			return Encoding.UTF8.GetString( ProtectedData.Unprotect( Convert.FromBase64String( strProtected ), null, DataProtectionScope.CurrentUser ) );
		}
	}
}
