/*
 * Holds the single nullable count column of a LINQ to SQL query result, so a SQL NULL count reads
 * back as null rather than zero.
 */
namespace MyMediaPlayer.Net.Databases
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	
	
	public partial class GetTotalTracksFilteredResult
	{
		
		private System.Nullable<int> _TotalTracks;
		
		public GetTotalTracksFilteredResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TotalTracks", DbType="Int")]
		public System.Nullable<int> TotalTracks
		{
			get
			{
				return this._TotalTracks;
			}
			set
			{
				if ((this._TotalTracks != value))
				{
					this._TotalTracks = value;
				}
			}
		}
	}
}
