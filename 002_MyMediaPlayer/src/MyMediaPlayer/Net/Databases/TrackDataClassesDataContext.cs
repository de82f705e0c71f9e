namespace MyMediaPlayer.Net.Databases
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.Configuration;
	using System.Data.Linq;
	using System.IO;
	using System.Linq;
	using Mono.Data.Sqlite;
	using MyUtils;
	
	
	/// <summary>
	/// The media library: a SQLite file holding the Tracks table, created from the embedded
	/// Tracks.sql when the file is new. The three queries number the tracks in one stable order
	/// (artist, album, disc, track, id) and take 1-based inclusive row ranges.
	/// </summary>
	public partial class TrackDataClassesDataContext : System.Data.Linq.DataContext
	{
		
		private const string strTrackRows = "SELECT *, ROW_NUMBER() OVER (ORDER BY Artist, Album, DiscNum, TrackNum, TrackID) AS RowNumber FROM Tracks";
		
		/// <summary>
		/// The search text, parameter {0}, found in the title, artist or album; empty matches every
		/// track.
		/// </summary>
		private const string strSearchFilter = " WHERE ({0} = '' OR Title LIKE '%' || {0} || '%' OR Artist LIKE '%' || {0} || '%' OR Album LIKE '%' || {0} || '%')";
		
		private static string strDatabaseFile;
		
		/// <summary>
		/// The database file: unless set, the LibraryDatabase setting of the program's config,
		/// taken relative to the user's application-data folder.
		/// </summary>
		public static string DatabaseFile
		{
			get
			{
				if (strDatabaseFile == null)
					strDatabaseFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ConfigurationManager.AppSettings["LibraryDatabase"]);
				return strDatabaseFile;
			}
			set
			{
				strDatabaseFile = value;
			}
		}
		
		public TrackDataClassesDataContext() : 
				base(OpenDatabase(DatabaseFile))
		{
		}
		
		public System.Data.Linq.Table<Track> Tracks
		{
			get
			{
				return this.GetTable<Track>();
			}
		}
		
		public ISingleResult<GetTracksResult> GetTracks(System.Nullable<int> start, System.Nullable<int> end)
		{
			return new QueryResult<GetTracksResult>(this.ExecuteQuery<GetTracksResult>("SELECT * FROM (" + strTrackRows + ") WHERE RowNumber BETWEEN {0} AND {1} ORDER BY RowNumber", start, end));
		}
		
		public ISingleResult<GetTracksFilteredResult> GetTracksFiltered(System.Nullable<int> start, System.Nullable<int> end, string search)
		{
			return new QueryResult<GetTracksFilteredResult>(this.ExecuteQuery<GetTracksFilteredResult>("SELECT * FROM (" + strTrackRows + strSearchFilter + ") WHERE RowNumber BETWEEN {1} AND {2} ORDER BY RowNumber", search, start, end));
		}
		
		public ISingleResult<GetTotalTracksFilteredResult> GetTotalTracksFiltered(string search)
		{
			return new QueryResult<GetTotalTracksFilteredResult>(this.ExecuteQuery<GetTotalTracksFilteredResult>("SELECT COUNT(*) AS TotalTracks FROM Tracks" + strSearchFilter, search));
		}
		
		/// <summary>
		/// LINQ to SQL calls this for each new Track on SubmitChanges. The row gets the next TrackID
		/// here, as SQLite has no SCOPE_IDENTITY to hand back one made by the database.
		/// </summary>
		private void InsertTrack(Track instance)
		{
			instance.TrackID = this.ExecuteQuery<int>("SELECT IFNULL(MAX(TrackID), 0) + 1 FROM Tracks").Single();
			this.ExecuteDynamicInsert(instance);
		}
		
		private static SqliteConnection OpenDatabase(string strFile)
		{
			bool bNew = !File.Exists(strFile);
			SqliteConnection connection = new SqliteConnection(String.Format("Data Source={0}", strFile));
			
			if (bNew)
			{
				Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(strFile)));
				connection.Open();
				using (StreamReader reader = new StreamReader(CommonUtils.GetEmbeddedFile("MyMediaPlayer.Net.Resources.Tracks.sql")))
				using (SqliteCommand command = new SqliteCommand(reader.ReadToEnd(), connection))
					command.ExecuteNonQuery();
				connection.Close();
			}
			return connection;
		}
		
		/// <summary>
		/// The rows of a query, read at once, in the form the callers take from a stored procedure.
		/// </summary>
		private class QueryResult<T> : ISingleResult<T>
		{
			private List<T> lstRows;
			
			public QueryResult(IEnumerable<T> rows)
			{
				this.lstRows = rows.ToList();
			}
			
			public object ReturnValue
			{
				get
				{
					return 0;
				}
			}
			
			public IEnumerator<T> GetEnumerator()
			{
				return this.lstRows.GetEnumerator();
			}
			
			IEnumerator IEnumerable.GetEnumerator()
			{
				return this.lstRows.GetEnumerator();
			}
			
			public void Dispose()
			{
			}
		}
	}
}
