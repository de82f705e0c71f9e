/*
 * Maps one row of the SQLite Tracks table to properties for LINQ to SQL, with each Column
 * attribute giving the stored type. Text tags are strings, and numeric tags are nullable ints, so
 * a tag missing from a file is stored as NULL rather than 0.
 */
namespace MyMediaPlayer.Net.Databases
{
	using System.Data.Linq.Mapping;
	
	
	/// <summary>
	/// A row of the library's Tracks table with the columns AddTrackToLibrary sets. TrackID is not
	/// made by the database: TrackDataClassesDataContext.InsertTrack gives it the next number.
	/// </summary>
	[Table(Name="Tracks")]
	public partial class Track
	{
		/// <summary>
		/// The only key column. LINQ to SQL tells rows apart by it, so it must be filled in before
		/// the row is inserted.
		/// </summary>
		[Column(DbType="Int NOT NULL", IsPrimaryKey=true)]
		public int TrackID { get; set; }
		
		[Column(DbType="NVarChar(1000)")]
		public string Artist { get; set; }
		
		[Column(DbType="NVarChar(1000)")]
		public string Album { get; set; }
		
		[Column(DbType="NVarChar(1000)")]
		public string Title { get; set; }
		
		[Column(DbType="NVarChar(1000)")]
		public string AlbumArtist { get; set; }
		
		/// <summary>
		/// NULL here is allowed, and in SQLite NULLs sort first in ascending order, so in the
		/// library's ordering by disc and track number a track with no number comes ahead of
		/// numbered ones on its album.
		/// </summary>
		[Column(DbType="Int")]
		public System.Nullable<int> TrackNum { get; set; }
		
		[Column(DbType="Int")]
		public System.Nullable<int> NumTracks { get; set; }
		
		[Column(DbType="Int")]
		public System.Nullable<int> DiscNum { get; set; }
		
		[Column(DbType="Int")]
		public System.Nullable<int> NumDiscs { get; set; }
		
		[Column(DbType="NVarChar(50)")]
		public string Genre { get; set; }
		
		[Column(DbType="Int")]
		public System.Nullable<int> Year { get; set; }
		
		/// <summary>
		/// Free text with no length limit, unlike the 1000-character tag columns.
		/// </summary>
		[Column(DbType="NVarChar(MAX)")]
		public string Comments { get; set; }
		
		[Column(DbType="NVarChar(1000)")]
		public string Composer { get; set; }
		
		[Column(DbType="NVarChar(1000)")]
		public string Copyright { get; set; }
		
		[Column(DbType="NVarChar(1000)")]
		public string EncodedBy { get; set; }
		
		[Column(DbType="Int")]
		public System.Nullable<int> BPM { get; set; }
		
		[Column(DbType="NVarChar(1000)")]
		public string Publisher { get; set; }
		
		[Column(DbType="NVarChar(MAX)")]
		public string Description { get; set; }
		
		[Column(DbType="NVarChar(MAX)")]
		public string Lyrics { get; set; }
		
		[Column(DbType="Int")]
		public System.Nullable<int> Duration { get; set; }
		
		/// <summary>
		/// The path of the track's file.
		/// </summary>
		[Column(DbType="NVarChar(1000)")]
		public string Filename { get; set; }
	}
}
