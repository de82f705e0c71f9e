using System;
using System.IO;
using System.Collections.Generic;

namespace Playlists
{
	class IniFile
	{
		protected List<IniSection> lstSections;

		public List<IniSection> Sections
		{
			get
			{
				return( lstSections );
			}
		}

		/// <summary>
		/// Each call discards earlier sections; lines before the first "[...]" go into a section
		/// named "".
		/// </summary>
		public void Load( string Filename )
		{
			// instantiate items
			lstSections = new List<IniSection>();

			string strLine;
			using ( StreamReader sr = File.OpenText( Filename ) )
			{
				IniSection currentIniSection;
				int iIndex=-1;

				while ( (strLine=sr.ReadLine())!=null )
				{
					strLine = strLine.Trim();

					// if it's a section
					if ( strLine.Length>0 && strLine[0]=='[' )
					{
						currentIniSection = new IniSection();
						currentIniSection.Name = GetSectionName( strLine );
						lstSections.Add( currentIniSection );
						// iIndex always points at the last added section, which receives the
						// following pairs.
						iIndex++;
					}
					else if ( strLine.Length >0 && strLine[0]==';' )
					{
						// comment - just ignore
					}
					else
					{
						// parse name value pair
						String strName="", strValue="";
						GetNameValuePair( strLine, ref strName, ref strValue );

						if ( iIndex<0 )
						{
							// must create a default section
							currentIniSection = new IniSection();
							currentIniSection.Name = "";
							lstSections.Add( currentIniSection );
							iIndex++;
						}
						
						// Lines without '=' and pairs with an empty name or value are dropped;
						// of a repeated name the last value is kept.
						if ( strName.Length>0 && strValue.Length>0 )
							lstSections[iIndex].Add( strName, strValue );
					}

				}
			}
		}

		public void Save( string Filename )
		{
			throw new Exception("The method or operation is not implemented.");
		}

		protected string GetSectionName( string strLine )
		{
			int openPos = strLine.IndexOf('[');
			int closePos = strLine.IndexOf(']');
			
			// Expects ']' after '['; with no ']' the length is negative and Substring throws.
			return( strLine.Substring( openPos+1, closePos-openPos-1 ) );
		}

		protected void GetNameValuePair( string strLine, ref string strName, ref string strValue )
		{
			strLine = strLine.Trim();

			// find '='
			for ( int n=0; n<strLine.Length; n++ )
			{
				if ( strLine[n]=='=' )
				{
					// name
					strName = strLine.Substring( 0, n ).Trim();
					strValue = strLine.Substring( n+1, strLine.Length-n-1 ).Trim();
					break;
				}
			}
		}
	}
}
