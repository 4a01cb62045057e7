/*
 * Exercises the add-on loader on a fresh temporary folder for each test. The folder is filled with
 * DLLs copied from the test output directory. An Add-Ons container is then shown in a form to see
 * which views it offers. The dictionary is created only while it is still null, and Dispose
 * deletes the folder with everything in it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Xunit;
using Jalvanor.NBM_TS;

namespace NBM_TS.Tests
{
	/// <summary>
	/// Add-ons: LoadAddOns takes views only from DLLs that reference JalvanorGUISharedNBM, and the
	/// Add-Ons container shows them as tabs. LoadAddOns keeps its views in a static array, so each
	/// test asks it again on its own folder.
	/// </summary>
	public class AddOnsTests : IDisposable
	{
		/// <summary>
		/// A new GUID per instance keeps each test's folder apart, since xUnit creates a new
		/// instance for every test.
		/// </summary>
		private readonly string m_strFolder = Path.Combine(Path.GetTempPath(), "addons-" + Guid.NewGuid().ToString("N"));

		public AddOnsTests()
		{
			if (CDictionary.DefaultDictionary == null)
			{
				CDictionary.CreateDefaultDictionary();
				CDictionary.VariableDictionary = new Dictionary<string, string>();
			}
			Directory.CreateDirectory(m_strFolder);
		}

		public void Dispose()
		{
			Directory.Delete(m_strFolder, true);
		}

		[Fact]
		public void LoadAddOns_TakesOnlyTheViewOfTheDllReferencingTheSharedLibrary()
		{
			foreach (string strDll in new string[] { "AddOnExample.dll", "DevComponents.DotNetBar.dll" })
				File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, strDll), Path.Combine(m_strFolder, strDll));

			// DevComponents.DotNetBar.dll is an assembly as well, but only AddOnExample yields a
			// view, so Assert.Single also shows the other DLL was passed over.
			Assert.True(TaskViewContainerAddOns.LoadAddOns(m_strFolder));
			using (Form f = new Form())
			{
				TaskViewContainerAddOns Container = new TaskViewContainerAddOns();
				f.Controls.Add(Container);
				// The container's views are read only after the form is shown.
				f.Show();
				TaskViewBase View = Assert.Single(Container.TaskViews);
				Assert.Equal("Jalvanor.NBM_TS.AddOnExample.TaskViewAddOnExample", View.GetType().FullName);
			}
		}

		[Fact]
		public void LoadAddOns_FileThatIsNoAssemblyBesideTheAddOn_StillLoadsTheAddOn()
		{
			File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DevComponents.DotNetBar.dll"), Path.Combine(m_strFolder, "DevComponents.DotNetBar.dll"));
			Assert.False(TaskViewContainerAddOns.LoadAddOns(m_strFolder));		// no add-on: clears the views an earlier load kept
			File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AddOnExample.dll"), Path.Combine(m_strFolder, "AddOnExample.dll"));
			// A text file with a .dll name must be skipped without stopping the other files from
			// loading.
			File.WriteAllText(Path.Combine(m_strFolder, "Broken.dll"), "not an assembly");

			Assert.True(TaskViewContainerAddOns.LoadAddOns(m_strFolder));
			using (Form f = new Form())
			{
				TaskViewContainerAddOns Container = new TaskViewContainerAddOns();
				f.Controls.Add(Container);
				f.Show();
				Assert.Equal("Jalvanor.NBM_TS.AddOnExample.TaskViewAddOnExample", Assert.Single(Container.TaskViews).GetType().FullName);
			}
		}

		[Fact]
		public void LoadAddOns_EmptyOrMissingFolder_LoadsNone()
		{
			// False means no add-on view was found, both for an empty folder and for one that does
			// not exist.
			Assert.False(TaskViewContainerAddOns.LoadAddOns(m_strFolder));
			Assert.False(TaskViewContainerAddOns.LoadAddOns(Path.Combine(m_strFolder, "missing")));
		}
	}
}
