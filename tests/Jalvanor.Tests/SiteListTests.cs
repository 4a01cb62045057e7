/*
 * Tests the static site list of CSiteAutoFill: after loading from a fresh path with no file,
 * adding a site twice at the same coordinates leaves one row holding the later name.
 */
using System;
using System.IO;
using Xunit;
using Jalvanor.Site;

namespace Jalvanor.Tests
{
	public class SiteListTests : IDisposable
	{
		private readonly string m_strPath = Path.Combine(Path.GetTempPath(), "sites-" + Guid.NewGuid().ToString("N") + ".tab");

		public void Dispose()
		{
			File.Delete(m_strPath);
		}

		[Fact]
		public void SiteAddedAgainAtThePositionReplacesTheFirst()
		{
			CSiteAutoFill.LoadSites(m_strPath);
			CSiteAutoFill.AddSite(48.1234567, 9.7654321, "Roof");
			CSiteAutoFill.AddSite(48.1234567, 9.7654321, "Roof, north side");

			Assert.Equal(1, CSiteAutoFill.DataTableSites.Rows.Count);
			Assert.Equal("Roof, north side", CSiteAutoFill.DataTableSites.Rows[0][CSiteAutoFill.ColumnSite]);
		}
	}
}
