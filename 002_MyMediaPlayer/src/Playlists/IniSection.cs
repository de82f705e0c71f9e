namespace Playlists
{
	/// <summary>
	/// Section in an INI file
	/// </summary>
	public class IniSection
	{
		/// <summary>
		/// Section name; null until it is set.
		/// </summary>
		protected string strSectionName = null;
		public string Name
		{
			get { return strSectionName; }
			set { strSectionName = value; }
		}

		/// <summary>
		/// Add an item to the section
		/// </summary>
		public void Add(string Name, string Value)
		{
			// A name already in the section takes the later value.
			lstValues[Name] = Value;
		}

		/// <summary>
		/// Number of items in section
		/// </summary>
		public int Count
		{
			get
			{
				return lstValues.Count;
			}
		}

		/// <summary>
		/// Get access to all the values in the section
		/// </summary>
		public System.Collections.Generic.Dictionary<string, string> Values
		{
			get
			{
				// Returns the live dictionary, so changes made through it show up in Count.
				return lstValues;
			}
		}

		protected System.Collections.Generic.Dictionary<string, string> lstValues = new System.Collections.Generic.Dictionary<string, string>();
	}
}
