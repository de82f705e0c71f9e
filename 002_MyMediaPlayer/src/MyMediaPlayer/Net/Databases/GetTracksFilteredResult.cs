/*
 * Holds one row of track data, with one property per column mapped through LINQ to SQL
 * ColumnAttribute. The mapping fills the private field named in each Storage setting directly, so
 * the property setters run only when application code assigns a value. The class carries no change
 * tracking, and each setter just skips the assignment when the new value equals the stored one.
 */
namespace MyMediaPlayer.Net.Databases
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	
	
	public partial class GetTracksFilteredResult
	{
		
		/// <summary>
		/// TrackID is the only column declared NOT NULL, so it alone is a plain int; a row always
		/// supplies it, and a freshly constructed instance starts at 0.
		/// </summary>
		private int _TrackID;
		
		private string _Artist;
		
		private string _Album;
		
		private string _Title;
		
		private string _AlbumArtist;
		
		/// <summary>
		/// Integer columns without NOT NULL map to Nullable&lt;int&gt;, so a SQL NULL stays
		/// distinguishable from a stored 0 here and in the other count fields below.
		/// </summary>
		private System.Nullable<int> _TrackNum;
		
		private System.Nullable<int> _NumTracks;
		
		private System.Nullable<int> _DiscNum;
		
		private System.Nullable<int> _NumDiscs;
		
		private string _Genre;
		
		private System.Nullable<int> _Year;
		
		private string _Comments;
		
		private string _Composer;
		
		private string _OriginalArtist;
		
		private string _Copyright;
		
		private string _URL;
		
		private string _EncodedBy;
		
		private System.Nullable<int> _BPM;
		
		private string _Publisher;
		
		private string _Description;
		
		private string _CoverArtPath;
		
		private string _ArtistArtPath;
		
		private string _TrackArtPath;
		
		private string _Lyrics;
		
		private System.Nullable<int> _NumPlayed;
		
		private System.Nullable<int> _Duration;
		
		private System.Nullable<int> _Rating;
		
		/// <summary>
		/// A row with no date gives null here, not DateTime.MinValue.
		/// </summary>
		private System.Nullable<System.DateTime> _DateAdded;
		
		private string _Filename;
		
		/// <summary>
		/// The BigInt column maps to Nullable&lt;long&gt;, so values past int.MaxValue still fit.
		/// </summary>
		private System.Nullable<long> _RowNumber;
		
		/// <summary>
		/// The empty public constructor lets the mapping create an instance before it fills the
		/// fields; until then every field is null, or 0 for TrackID.
		/// </summary>
		public GetTracksFilteredResult()
		{
		}
		
		/// <summary>
		/// Storage points LINQ to SQL at _TrackID, so building an object from a row writes the
		/// field directly and never runs this setter.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TrackID", DbType="Int NOT NULL")]
		public int TrackID
		{
			get
			{
				return this._TrackID;
			}
			set
			{
				// The comparison only avoids a redundant write; nothing is raised or recorded, so
				// assigning a different value has no other effect.
				if ((this._TrackID != value))
				{
					this._TrackID = value;
				}
			}
		}
		
		/// <summary>
		/// NVarChar(1000) describes the column to the mapping only; the property does not check
		/// length, so a longer string assigned in code is kept as-is in memory.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Artist", DbType="NVarChar(1000)")]
		public string Artist
		{
			get
			{
				return this._Artist;
			}
			set
			{
				// String != compares contents, so assigning an equal but separate string object
				// leaves the existing instance stored.
				if ((this._Artist != value))
				{
					this._Artist = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Album", DbType="NVarChar(1000)")]
		public string Album
		{
			get
			{
				return this._Album;
			}
			set
			{
				if ((this._Album != value))
				{
					this._Album = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Title", DbType="NVarChar(1000)")]
		public string Title
		{
			get
			{
				return this._Title;
			}
			set
			{
				if ((this._Title != value))
				{
					this._Title = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlbumArtist", DbType="NVarChar(1000)")]
		public string AlbumArtist
		{
			get
			{
				return this._AlbumArtist;
			}
			set
			{
				if ((this._AlbumArtist != value))
				{
					this._AlbumArtist = value;
				}
			}
		}
		
		/// <summary>
		/// A NULL track number reads back as null, so callers need HasValue before treating it as a
		/// number.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TrackNum", DbType="Int")]
		public System.Nullable<int> TrackNum
		{
			get
			{
				return this._TrackNum;
			}
			set
			{
				// Nullable != is lifted: null against null counts as equal and skips the write,
				// while null against 3 counts as different and stores 3.
				if ((this._TrackNum != value))
				{
					this._TrackNum = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumTracks", DbType="Int")]
		public System.Nullable<int> NumTracks
		{
			get
			{
				return this._NumTracks;
			}
			set
			{
				if ((this._NumTracks != value))
				{
					this._NumTracks = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DiscNum", DbType="Int")]
		public System.Nullable<int> DiscNum
		{
			get
			{
				return this._DiscNum;
			}
			set
			{
				if ((this._DiscNum != value))
				{
					this._DiscNum = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumDiscs", DbType="Int")]
		public System.Nullable<int> NumDiscs
		{
			get
			{
				return this._NumDiscs;
			}
			set
			{
				if ((this._NumDiscs != value))
				{
					this._NumDiscs = value;
				}
			}
		}
		
		/// <summary>
		/// Genre is the one text column capped at 50 characters; every other bounded text column in
		/// this row allows 1000.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Genre", DbType="NVarChar(50)")]
		public string Genre
		{
			get
			{
				return this._Genre;
			}
			set
			{
				if ((this._Genre != value))
				{
					this._Genre = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Year", DbType="Int")]
		public System.Nullable<int> Year
		{
			get
			{
				return this._Year;
			}
			set
			{
				if ((this._Year != value))
				{
					this._Year = value;
				}
			}
		}
		
		/// <summary>
		/// Comments, Description and Lyrics are the three NVarChar(MAX) columns, the only text
		/// fields here without a length bound.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Comments", DbType="NVarChar(MAX)")]
		public string Comments
		{
			get
			{
				return this._Comments;
			}
			set
			{
				if ((this._Comments != value))
				{
					this._Comments = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Composer", DbType="NVarChar(1000)")]
		public string Composer
		{
			get
			{
				return this._Composer;
			}
			set
			{
				if ((this._Composer != value))
				{
					this._Composer = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_OriginalArtist", DbType="NVarChar(1000)")]
		public string OriginalArtist
		{
			get
			{
				return this._OriginalArtist;
			}
			set
			{
				if ((this._OriginalArtist != value))
				{
					this._OriginalArtist = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Copyright", DbType="NVarChar(1000)")]
		public string Copyright
		{
			get
			{
				return this._Copyright;
			}
			set
			{
				if ((this._Copyright != value))
				{
					this._Copyright = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_URL", DbType="NVarChar(1000)")]
		public string URL
		{
			get
			{
				return this._URL;
			}
			set
			{
				if ((this._URL != value))
				{
					this._URL = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EncodedBy", DbType="NVarChar(1000)")]
		public string EncodedBy
		{
			get
			{
				return this._EncodedBy;
			}
			set
			{
				if ((this._EncodedBy != value))
				{
					this._EncodedBy = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BPM", DbType="Int")]
		public System.Nullable<int> BPM
		{
			get
			{
				return this._BPM;
			}
			set
			{
				if ((this._BPM != value))
				{
					this._BPM = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Publisher", DbType="NVarChar(1000)")]
		public string Publisher
		{
			get
			{
				return this._Publisher;
			}
			set
			{
				if ((this._Publisher != value))
				{
					this._Publisher = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(MAX)")]
		public string Description
		{
			get
			{
				return this._Description;
			}
			set
			{
				if ((this._Description != value))
				{
					this._Description = value;
				}
			}
		}
		
		/// <summary>
		/// CoverArtPath, ArtistArtPath and TrackArtPath are plain strings; nothing in this class
		/// opens or checks the files they name.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CoverArtPath", DbType="NVarChar(1000)")]
		public string CoverArtPath
		{
			get
			{
				return this._CoverArtPath;
			}
			set
			{
				if ((this._CoverArtPath != value))
				{
					this._CoverArtPath = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ArtistArtPath", DbType="NVarChar(1000)")]
		public string ArtistArtPath
		{
			get
			{
				return this._ArtistArtPath;
			}
			set
			{
				if ((this._ArtistArtPath != value))
				{
					this._ArtistArtPath = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TrackArtPath", DbType="NVarChar(1000)")]
		public string TrackArtPath
		{
			get
			{
				return this._TrackArtPath;
			}
			set
			{
				if ((this._TrackArtPath != value))
				{
					this._TrackArtPath = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Lyrics", DbType="NVarChar(MAX)")]
		public string Lyrics
		{
			get
			{
				return this._Lyrics;
			}
			set
			{
				if ((this._Lyrics != value))
				{
					this._Lyrics = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumPlayed", DbType="Int")]
		public System.Nullable<int> NumPlayed
		{
			get
			{
				return this._NumPlayed;
			}
			set
			{
				if ((this._NumPlayed != value))
				{
					this._NumPlayed = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Duration", DbType="Int")]
		public System.Nullable<int> Duration
		{
			get
			{
				return this._Duration;
			}
			set
			{
				if ((this._Duration != value))
				{
					this._Duration = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Rating", DbType="Int")]
		public System.Nullable<int> Rating
		{
			get
			{
				return this._Rating;
			}
			set
			{
				if ((this._Rating != value))
				{
					this._Rating = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DateAdded", DbType="DateTime")]
		public System.Nullable<System.DateTime> DateAdded
		{
			get
			{
				return this._DateAdded;
			}
			set
			{
				// The comparison covers both the null state and the date value, so two nulls or
				// two equal dates skip the write.
				if ((this._DateAdded != value))
				{
					this._DateAdded = value;
				}
			}
		}
		
		/// <summary>
		/// Filename is only stored text; nothing here checks that it names an existing file.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Filename", DbType="NVarChar(1000)")]
		public string Filename
		{
			get
			{
				return this._Filename;
			}
			set
			{
				if ((this._Filename != value))
				{
					this._Filename = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RowNumber", DbType="BigInt")]
		public System.Nullable<long> RowNumber
		{
			get
			{
				return this._RowNumber;
			}
			set
			{
				// Nullable<long> compares like the int columns: null and a number differ, two
				// nulls match.
				if ((this._RowNumber != value))
				{
					this._RowNumber = value;
				}
			}
		}
	}
}
