/*
 * Keeps one shared, static table of sites that LoadSites rebuilds from a UTF-16 tab-separated file
 * and StoreSites writes back in the same layout. LoadSites must run first, because until then the
 * table is null and the other methods return early with null or an empty string. AddSite,
 * ReplaceSiteData and RemoveSiteWithIndex change only the table in memory, and nothing reaches
 * disk until StoreSites runs. GetNearestSite overwrites every row's distance for the queried
 * position and then picks the closest row within the radius.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Text;

namespace Jalvanor.Site
{
	/// <summary>
	/// This class is used to autofill site information based on 
	/// a given position and a list of stored sites
	/// </summary>
	public static class CSiteAutoFill
	{
		/// <summary>
		///  Columns in site table
		/// </summary>
		public const string ColumnIndex			= "Index";
		public const string ColumnLatitude		= "Lat";
		public const string ColumnLongitude		= "Lng";
		public const string ColumnSite			= "Site";
		/// <summary>
		/// Dist is never written to or read from the file; it only holds the result of the latest
		/// GetNearestSite call.
		/// </summary>
		public const string ColumnDistance		= "Dist";

		/// <summary>
		///  Datatable for storing site information for
		/// </summary>
		private static DataTable m_DataTableSites;

		/// <summary>
		/// Used Char as separator between parts/columns of sit informations
		/// </summary>
		private const char m_cSeparator = '\t';

        /// <summary>
        /// The same five-decimal format is used when writing coordinates and when building the
        /// position filter in AddSite, so 48.1234567 becomes 48.12346.
        /// </summary>
        private const string m_strFormat = "0.00000";

		/// <summary>
		/// Create table for storing sites
		/// </summary>
		private static void InitDataTableSites()
		{
			// A new table replaces any earlier one, so every LoadSites call discards edits made in
			// memory. The columns must keep this order because the loading, storing, adding and
			// distance code addresses them by position 0 to 4, not by name.
			m_DataTableSites = new DataTable();

			// Index
			DataColumn aDataColumn = new DataColumn(ColumnIndex);
			aDataColumn.DataType = typeof(Int32);
			aDataColumn.DefaultValue = 0;
			m_DataTableSites.Columns.Add(aDataColumn);

			// Latitude
			aDataColumn = new DataColumn(ColumnLatitude);
			aDataColumn.DataType = typeof(double);
			aDataColumn.DefaultValue = 0.0;
			m_DataTableSites.Columns.Add(aDataColumn);

			// Longitude
			aDataColumn = new DataColumn(ColumnLongitude);
			aDataColumn.DataType = typeof(double);
			aDataColumn.DefaultValue = 0.0;
			m_DataTableSites.Columns.Add(aDataColumn);

			// Site
			aDataColumn = new DataColumn(ColumnSite);
			aDataColumn.DataType = typeof(string);
			aDataColumn.DefaultValue = string.Empty;
			m_DataTableSites.Columns.Add(aDataColumn);

			// Distance in meter, calculated in relation to actual position
			aDataColumn = new DataColumn(ColumnDistance);
			aDataColumn.DataType = typeof(Int32);
			aDataColumn.DefaultValue = Int32.MaxValue;
			m_DataTableSites.Columns.Add(aDataColumn);
		}

		/// <summary>
		/// Load site informations
		/// Each line in site file (SiteData.tab) consists of following parts, delimited by a tab:
		/// <Latitude><\t><Longitude><\t><first Site><\n><second Site><\n>....<\n><nth Site>
		/// ("\n"=new line character and "\\n"=text expression i.e. "new line"=backslash followed by n)
		/// The informations like "first Site" regardless of parts are printable texts so "new line" is expressed
		/// by two printable characters "\\" and "n". This is done to make site file easier readable for humans.
		/// So loading means replacing text expression with according function pendent character.
		/// </summary>
		/// <param name="Path">Path to file where site data will be stored</param>
		public static void LoadSites(string Path)
		{
			// The table is rebuilt before the file check, so a missing file leaves an empty,
			// non-null table instead of the previous contents.
			InitDataTableSites();

			if (!System.IO.File.Exists(Path))
			{
				Trace.WriteLine("0089");
				Trace.Flush();
				return;
			}

			StreamReader aStreamReader = null;

			try
			{
				aStreamReader = new StreamReader(new FileStream(Path, FileMode.Open, FileAccess.Read, FileShare.Read), Encoding.Unicode);
				char[] aCharArraySeparators = new char[1] { m_cSeparator };
				String strLine;
				String[] aSubstring;
				DataRow rowSite;
				// iRow is both the count of rows kept and the Index given to each row. Lines with
				// fewer than three parts are skipped without using up an index, and reading stops
				// after 2000 rows.
				int iRow = 0;

				// Read all lines until null or maximum no of site data rows
				while ((strLine = aStreamReader.ReadLine()) != null && iRow < 2000)
				{
					// Parts after the third are ignored. A real tab inside the site text would
					// split it here, which is why StoreSites writes tabs as backslash followed by
					// t.
					aSubstring = strLine.Split(aCharArraySeparators);

					// We need only three parts at least
					if (aSubstring.Length >= 3)
					{
						rowSite = m_DataTableSites.NewRow();
						rowSite[0] = iRow;
						rowSite[1] = double.Parse(aSubstring[0], NumberFormatInfo.InvariantInfo);
						rowSite[2] = double.Parse(aSubstring[1], NumberFormatInfo.InvariantInfo);
						// Undoes the escaping done by StoreSites, turning the text \n into
						// Environment.NewLine and \t into a real tab.
						rowSite[3] = aSubstring[2].Replace("\\n", Environment.NewLine).Replace("\\t", "\t");
						m_DataTableSites.Rows.Add(rowSite);
						iRow++;
					}
				}
			}
			catch (Exception aException)
			{
				// A bad coordinate or an I/O error ends the load and is only traced with its
				// exception type. The caller gets no error, and the rows read so far stay in the
				// table.
				Trace.WriteLine("0046\t" + aException.GetType().ToString());
				Trace.Flush();
			}
			finally
			{
				if (aStreamReader != null)
					aStreamReader.Close();
			}
		}

		/// <summary>
		///  Store site informations
		/// </summary>
		/// <param name="Path">Path to file where site data will be stored</param>
		public static void StoreSites(string Path)
		{
			if (m_DataTableSites==null)
				return;

			StreamWriter aStreamWriter = null;

			try
			{
				// FileMode.Create truncates an existing file, so a failure partway through leaves
				// only the lines already written.
				aStreamWriter = new StreamWriter(new FileStream(Path, FileMode.Create, FileAccess.Write, FileShare.None), Encoding.Unicode);
				string strLine;

				foreach (DataRow aDataRow in m_DataTableSites.Rows)
				{
					// Coordinates are rounded to five decimals here, so 10.1234567 reloads as
					// 10.12346.
					strLine = ((double)aDataRow[1]).ToString(m_strFormat, NumberFormatInfo.InvariantInfo) + "\t";
					strLine += ((double)aDataRow[2]).ToString(m_strFormat, NumberFormatInfo.InvariantInfo) + "\t";
					// Line breaks and tabs become the text \n and \t, so each site stays on one
					// line with exactly three tab-separated parts.
					strLine += ((string)aDataRow[3]).Replace(Environment.NewLine, "\\n").Replace("\t", "\\t");
					aStreamWriter.WriteLine(strLine);
				}
			}
			catch (Exception aException)
			{
				Trace.WriteLine("103\t" + aException.GetType().ToString());
				Trace.Flush();
			}
			finally
			{
				if (aStreamWriter != null)
					aStreamWriter.Close();
			}
		}

		/// <summary>
		/// Add site
		/// If the latitude and longitude already exists, the old entry will be replaced
		/// </summary>
		/// <param name="Site">Site information, unmodified i.e. with "\n" and "\t" as control characters, not as text</param>
		public static void AddSite(double Latitude, double Longitude, string Site)
		{
			if (m_DataTableSites == null)
				return;

			// The filter compares stored values with the position rounded to five decimals.
			DataRow[] aDataRows;

			// Get entries for position
			aDataRows = m_DataTableSites.Select("Lat=" + Latitude.ToString(m_strFormat, NumberFormatInfo.InvariantInfo) + " AND Lng=" + Longitude.ToString(m_strFormat, NumberFormatInfo.InvariantInfo));

			// Call replace, if the position has already be found before
			if (aDataRows.Length > 0)
			{
				// Only the first matching row is updated, and its Index, Lat and Lng stay
				// unchanged. Site is kept with real line breaks and tabs, which StoreSites escapes
				// later.
				aDataRows[0][3] = Site;
				return;
			}

			// Use max index value found as next free index
			int iIndex = 0;
			if(m_DataTableSites.Rows.Count>0)
			{
				// The new index is one more than the Index of the last row in Rows: rows indexed
				// 0, 1 and 2 give 3, and an empty table starts at 0.
				iIndex = (int)m_DataTableSites.Rows[m_DataTableSites.Rows.Count-1][0];
				iIndex++;
			}

			DataRow aDataRow = m_DataTableSites.NewRow();
			aDataRow[0]=iIndex;
			aDataRow[1]=double.Parse(Latitude.ToString(m_strFormat, NumberFormatInfo.InvariantInfo), NumberFormatInfo.InvariantInfo);
			aDataRow[2]=double.Parse(Longitude.ToString(m_strFormat, NumberFormatInfo.InvariantInfo), NumberFormatInfo.InvariantInfo);
			aDataRow[3]=Site;
			m_DataTableSites.Rows.Add(aDataRow);
		}

		/// <summary>
		/// Replace site
		/// </summary>
		/// <param name="Index">Index of line with site entry. Index must be greater than zero.</param>
		/// <param name="SiteData">Site informations, unmodified i.e. with "\n" and "\t" as control characters, not as text</param>
		public static void ReplaceSiteData(int Index, string SiteData)
		{
			if (m_DataTableSites == null)
				return;

			DataRow[] aDataRow;

			// Select matches the Index column value, not the position in Rows. An unknown index
			// changes nothing.
			aDataRow = m_DataTableSites.Select("Index=" + Index.ToString());

			if (aDataRow.Length > 0)
				aDataRow[0][ColumnSite] = SiteData;
		}

		/// <summary>
		/// Remove site
		/// </summary>
		/// <param name="Index">Index of line with site entry. Index must be greater than zero.</param>
		public static void RemoveSiteWithIndex(int Index)
		{
			if (m_DataTableSites == null)
				return;

			DataRow[] aDataRows;

			aDataRows = m_DataTableSites.Select("Index=" + Index.ToString());

			// The remaining rows keep their Index values, so indexes can have gaps after a
			// removal.
			if (aDataRows.Length > 0)
				m_DataTableSites.Rows.Remove(aDataRows[0]);
		}

		/// <summary>
		/// OnSitesModified event
		/// </summary>
		public static event SitesModifiedDelegate SitesModified;

		/// <summary>
		/// Raise OnSitesModified event
		/// </summary>
		public static void OnSitesModified()
		{
			// Nothing in this class raises the event itself. Callers that change sites must call
			// this to notify subscribers.
			if (SitesModified != null)
				SitesModified(EventArgs.Empty);
		}

		/// <summary>
		/// Calculate distance beween position and site list
		/// </summary>
		private static void FillDistColumn(double Latitude, double Longitude)
		{	
			// Distance in area
			double fDistance;
			int iDistance;

			// Temporary difference between two geographical points
			double diffX, diffY;

			// Loop rows
			foreach (DataRow aRow in m_DataTableSites.Rows)
			{
				// Latitude	/ Northing	which ranges from from low/latitude at the equator to 90 degrees north at the North Pole, and from low/latitude to 90 degrees south at the South Pole. 
				// Longitude / Easting   which ranges over 360 degrees from low/longitude	at the meridian		to 180 degrees east and 180 degrees west.
				diffY = (double)aRow[1] - Latitude;
				diffX = (double)aRow[2] - Longitude;

				// Combines both coordinate differences as a plane distance in degrees: differences
				// of 0.0003 and 0.0004 give 0.0005.
				fDistance = Math.Sqrt(diffX * diffX + diffY * diffY);
				// Scales degrees to the integer Dist value: 0.0005 × 20015086.79602057 / 180 is
				// about 55.6, which is rounded to 56.
				fDistance = 20015086.79602057 * fDistance / 180.0;

				iDistance = (Int32)Math.Round(fDistance, 0, MidpointRounding.AwayFromZero); ;
				// A distance too large for Int32 can make the cast yield a negative value. Such
				// rows get Int32.MaxValue, so they sort last.
				if (iDistance < 0)
					iDistance = Int32.MaxValue;

				aRow[4] = iDistance;
			}
		}

		/// <summary>
		/// Return table with all sits
		/// </summary>
		public static DataTable DataTableSites
		{
			get
			{
				// Returns the live shared table, which is null until LoadSites runs.
				return m_DataTableSites;
			}
		}

		/// <summary>
		/// Get nearest site
		/// </summary>
		/// <param name="Radius">Search radius</param>
		/// <returns>Nearest site</returns>
		public static DataRow GetNearestSite(double Latitude, double Longitude, int Radius)
		{
			// Otherwise every Dist is recomputed, rows with Dist at most Radius are sorted
			// ascending, and the first live row is returned. With Dist values 120, 40 and 300,
			// Radius 100 returns the row with 40, and Radius 30 returns null.
			if (m_DataTableSites == null || m_DataTableSites.Rows.Count == 0)
				return null;

			// Calculate distances to all sit enries
			FillDistColumn(Latitude, Longitude);

			// Get all site entries in search radius
			DataRow[] aDataRows = m_DataTableSites.Select("Dist<=" + Radius.ToString(), "Dist ASC");

			// Return nothing, when no site found
			if (aDataRows.Length == 0)
				return null;

			// Return nearest site
			return aDataRows[0];
		}

		/// <summary>
		/// Get site with index
		/// </summary>
		/// <param name="Index">Index</param>
		/// <returns>Site data</returns>
		public static string GetSiteDataWithIndex(int Index)
		{
			if (m_DataTableSites == null)
				return string.Empty;

			// Returns the site text with real line breaks and tabs, or an empty string when no row
			// has this Index.
			DataRow[] aDataRows = m_DataTableSites.Select("Index=" + Index.ToString());

			// Return data
			if (aDataRows.Length>0)
				return (string)aDataRows[0][ColumnSite];

			return string.Empty;
		}
	}
}
