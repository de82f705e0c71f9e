using System.Collections.Generic;

namespace MyMediaPlayer.Net
{
	/// <summary>
	/// Carries an album to the handler, which fills DataItems with that album's files.
	/// </summary>
	public class GetCoverArtViewDataItemsEventArgs
	{
		protected List<string> lstFiles = null;
		protected string strAlbum = "";

		public GetCoverArtViewDataItemsEventArgs(string Album)
		{
			strAlbum = Album;
		}

		public List<string> DataItems
		{
			get
			{
				// Null until a handler sets it.
				return lstFiles;
			}
			set
			{
				lstFiles = value;
			}
		}

		public string Album
		{
			get
			{
				return strAlbum;
			}
		}
	}
}
