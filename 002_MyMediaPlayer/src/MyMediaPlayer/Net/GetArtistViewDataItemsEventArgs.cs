/*
 * Holds an artist name fixed at construction and a file list that a caller assigns later through
 * DataItems.
 */
using System.Collections.Generic;
using System.Windows.Forms;

namespace MyMediaPlayer.Net
{
	public class GetArtistViewDataItemsEventArgs
	{
		/// <summary>
		/// Null until DataItems is set.
		/// </summary>
		protected List<string> lstFiles = null;
		protected string strArtist = "";

		public GetArtistViewDataItemsEventArgs(string Artist)
		{
			strArtist = Artist;
		}

		public List<string> DataItems
		{
			get
			{
				return lstFiles;
			}
			set
			{
				lstFiles = value;
			}
		}

		public string Artist
		{
			get
			{
				return strArtist;
			}
		}
	}

}
