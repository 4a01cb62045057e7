/*
 * Starts the real program on an STA thread of its own and drives its main window from inside that
 * thread's message loop. The tests cover the containers, saved settings, a view refusing to be
 * left and the connection's initial commands. RunProgram is the hub the other test classes reuse:
 * two WinForms timers on the GUI thread answer the start's prompts, turn any error box into a
 * failure, and run the test's check once the main window is alone on screen. PumpUntil lets a
 * check wait for device traffic without leaving that thread. DeviceStandIn launches the stub meter
 * on a pty.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using Xunit;
using Jalvanor.NBM_TS;

namespace NBM_TS.Tests
{
	/// <summary>one main window at a time: these tests don't run beside the others</summary>
	[CollectionDefinition("MainForm", DisableParallelization = true)]
	public class MainFormCollection
	{
	}

	/// <summary>
	/// The program's start path (CApplicationStarter: splash, main window, its message loop) with
	/// the main window's containers, settings, File menu and connection sequence. The user's
	/// settings file is kept aside while a test runs.
	/// </summary>
	[Collection("MainForm")]
	public class MainFormTests : IDisposable
	{
		/// <summary>
		/// The settings path the program reads at start; it is moved aside so each test starts from
		/// the program's defaults.
		/// </summary>
		private readonly string m_strSettingsPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "/JalvanorSafety/NBM-TS/Settings.xml";
		/// <summary>
		/// Null when there was no settings file; Dispose then deletes whatever the program wrote.
		/// </summary>
		private readonly byte[] m_abUserSettings;

		public MainFormTests()
		{
			if (File.Exists(m_strSettingsPath))
			{
				m_abUserSettings = File.ReadAllBytes(m_strSettingsPath);
				File.Delete(m_strSettingsPath);
			}
			// Static setting reset for every test. Tests that change it rely on this value leaving
			// Configuration selected at start, as the start test asserts.
			CApplicationSettings.StartWithTVC = 10;
		}

		public void Dispose()
		{
			if (m_abUserSettings != null)
				File.WriteAllBytes(m_strSettingsPath, m_abUserSettings);
			else if (File.Exists(m_strSettingsPath))
				File.Delete(m_strSettingsPath);
			// Clears the static main window reference of the three box types, which still points
			// to this test's window.
			OKBox.MainForm = ThreeButtonBox.MainForm = YesNoBox.MainForm = null;
		}

		#region Helpers

		/// <summary>the database that the start's prompt (no database open) creates with Yes; null: No, and Open cancelled</summary>
		internal static string DatabaseAtStart;

		/// <summary>
		/// starts the program as ProgramStart does (on a GUI thread of its own) and runs Check on the
		/// shown main window; the window is closed afterwards (if Check hasn't). An error box of the
		/// program, or a program that doesn't end, fails the test.
		/// </summary>
		internal static void RunProgram(Action<MainForm> Check)
		{
			// Captured on the GUI thread and rethrown on the test thread with its original stack;
			// the ?? assignments keep the first failure.
			ExceptionDispatchInfo Failure = null;
			string strSplash = null;
			// Set when the check starts; after that the watchdog only closes error boxes and no
			// longer answers the start's dialogs.
			bool fStarted = false;
			BindingFlags Private = BindingFlags.Instance | BindingFlags.NonPublic;
			// The main window's two database dialogs are fetched by reflection. FormOf reads the
			// private form a FileDialog shows, and its Visible tells whether the dialog is open.
			Func<MainForm, FileDialog[]> Dialogs = m => new[] { "saveFileDialogDatabase", "openFileDialogDatabase" }.Select(n => (FileDialog)typeof(MainForm).GetField(n, Private).GetValue(m)).ToArray();
			Func<FileDialog, Form> FormOf = d => (Form)typeof(FileDialog).GetField("form", Private).GetValue(d);
			Thread Gui = new Thread(delegate()
			{
				System.Windows.Forms.Timer Watchdog = new System.Windows.Forms.Timer { Interval = 100 };
				Watchdog.Tick += delegate
				{
					// Each MessageBoxForm counts as an error box of the program: its caption
					// becomes the failure, and the box is closed so the program can still end.
					foreach (Form Box in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm").ToArray())
					{
						Failure = Failure ?? ExceptionDispatchInfo.Capture(new Exception("error box: " + Box.Text));
						Box.Close();
					}
					MainForm Main = Application.OpenForms.OfType<MainForm>().FirstOrDefault();
					if (fStarted || Main == null)
						return;
					// the start's prompt and file dialog are answered by a message of their loop, which then ends (Mono runs
					// all due timers at once: Start must not see the main window between an answer and the end of its loop)
					foreach (YesNoBox Box in Application.OpenForms.OfType<YesNoBox>().Where(b => b.Visible).ToArray())
						Main.BeginInvoke((Action)delegate { Box.DialogResult = DatabaseAtStart != null ? DialogResult.Yes : DialogResult.No; });
					foreach (FileDialog Dialog in Dialogs(Main).Where(d => FormOf(d).Visible))
						Main.BeginInvoke((Action)delegate
						{
							// Several ticks may post for the same dialog before it closes, so
							// visibility is checked again when the posted call runs.
							if (!FormOf(Dialog).Visible)
								return;
							// With no database wanted, the dialog is cancelled; otherwise the path
							// is typed into the name box and the open/save button is clicked.
							if (DatabaseAtStart == null)
								FormOf(Dialog).DialogResult = DialogResult.Cancel;
							else
							{
								((ComboBox)typeof(FileDialog).GetField("fileNameComboBox", Private).GetValue(Dialog)).Text = DatabaseAtStart;
								((Button)typeof(FileDialog).GetField("openSaveButton", Private).GetValue(Dialog)).PerformClick();
							}
						});
				};
				// On each tick it waits until the main window is shown, no failure is recorded,
				// and no other form or database dialog is visible. Only then does it run the
				// check, once.
				System.Windows.Forms.Timer Start = new System.Windows.Forms.Timer { Interval = 100 };
				Start.Tick += delegate
				{
					MainForm Form = Application.OpenForms.OfType<MainForm>().FirstOrDefault();
					if (Form == null || !Form.Visible || Failure != null || Application.OpenForms.Cast<Form>().Any(f => f != Form && f.Visible) || Dialogs(Form).Any(d => FormOf(d).Visible))
						return;
					// Stopped before Check, because Check pumps messages and this timer would
					// otherwise fire again inside it.
					Start.Stop();
					fStarted = true;
					try { Check(Form); }
					catch (Exception e) { Failure = Failure ?? ExceptionDispatchInfo.Capture(e); }
					// A check may already have closed the window, for example through File > Exit.
					// Closing it here otherwise ends StartMainForm's loop and with it the thread.
					if (!Form.IsDisposed)
						Form.Close();
				};
				Watchdog.Start();
				Start.Start();
				// StartSplashScreen shows the splash, whose control texts are taken right away;
				// StartMainForm then stays in the main window's loop until the window closes.
				CApplicationStarter Starter = new CApplicationStarter();
				Starter.StartSplashScreen();
				strSplash = string.Join("|", Application.OpenForms.OfType<SplashScreen>().Single().Controls.Cast<Control>().Select(c => c.Text));
				Starter.StartMainForm(new string[0]);
				// Disposed on the thread that created them, once the loop has ended.
				Watchdog.Dispose();
				Start.Dispose();
			});
			// Background so that a hung program does not keep the test process alive; STA for
			// WinForms and its dialogs.
			Gui.IsBackground = true;
			Gui.SetApartmentState(ApartmentState.STA);
			Gui.Start();
			// One minute for the whole run. The static DatabaseAtStart is cleared whatever
			// happened, so it never carries over into another test.
			bool fEnded = Gui.Join(60000);
			DatabaseAtStart = null;
			// A captured failure is thrown before the end and splash checks.
			if (Failure != null)
				Failure.Throw();
			Assert.True(fEnded, "the program did not end");
			// The splash texts were joined with |, so the version label is searched as a
			// substring.
			Assert.Contains("NBM-TS Version ", strSplash);
		}

		/// <summary>
		/// Waits without blocking the GUI thread: messages are pumped every 10 ms until Done holds
		/// or the time is up. Done is checked once more, so a late success still counts. Callers
		/// pass () =&gt; false to pump for a fixed time.
		/// </summary>
		internal static bool PumpUntil(Func<bool> Done, int Milliseconds)
		{
			Stopwatch Watch = Stopwatch.StartNew();
			while (!Done() && Watch.ElapsedMilliseconds < Milliseconds)
			{
				Application.DoEvents();
				Thread.Sleep(10);
			}
			return Done();
		}

		internal static ToolStripMenuItem MenuItem(MainForm Form, string Text)
		{
			// Single: fails when no top menu item, or more than one, has this text.
			return Form.MainMenuStrip.Items.OfType<ToolStripMenuItem>().Single(i => i.Text == Text);
		}

		private static ToolStripItem FileItem(MainForm Form, string Name)
		{
			// The File menu is the first top item. Its drop-down items are looked up by name, and
			// a missing name gives null.
			return ((ToolStripMenuItem)Form.MainMenuStrip.Items[0]).DropDownItems[Name];
		}

		internal static TaskViewContainerBase Container(MainForm Form, string Caption)
		{
			// Each top menu item carries its container in Tag.
			return (TaskViewContainerBase)MenuItem(Form, Caption).Tag;
		}

		/// <summary>the control of a tool bar item, found in the container's tool bar groups</summary>
		internal static Control ToolBarItem(TaskViewContainerBase Container, string Name)
		{
			// Depth-first search through the container's tool bar groups, pushing the sub items of
			// every ItemContainer; null when no item has the name.
			Stack<DevComponents.DotNetBar.BaseItem> Items = new Stack<DevComponents.DotNetBar.BaseItem>(Container.ToolBarGroups);
			while (Items.Count > 0)
			{
				DevComponents.DotNetBar.BaseItem Item = Items.Pop();
				if (Item.Name == Name)
					return Item.Control;
				if (Item is DevComponents.DotNetBar.ItemContainer)
					foreach (DevComponents.DotNetBar.BaseItem Sub in ((DevComponents.DotNetBar.ItemContainer)Item).SubItems)
						Items.Push(Sub);
			}
			return null;
		}

		#endregion

		[Fact]
		public void StartShowsContainersAndToolBarsAndExitCloses()
		{
			RunProgram(delegate(MainForm Form)
			{
				Assert.Empty(Application.OpenForms.OfType<SplashScreen>());
				Assert.Equal(new[] { "&File", "Configuration", "Device Memory", "Measurement", "Database", "Extras" },
					Form.MainMenuStrip.Items.Cast<ToolStripItem>().Select(i => i.Text));
				Assert.True(MenuItem(Form, "Configuration").Checked);
				// Configuration comes last, so the window ends on the start container. Each switch
				// must show the container, check its menu item, put its tool bars in a visible
				// bar, and show the index dock window only when the container has index content.
				foreach (string Caption in new[] { "Device Memory", "Measurement", "Database", "Extras", "Configuration" })
				{
					MenuItem(Form, Caption).PerformClick();
					TaskViewContainerBase Tvc = Container(Form, Caption);
					Assert.True(Tvc.Visible && MenuItem(Form, Caption).Checked, Caption);
					Assert.All(Tvc.ToolBarGroups, g => Assert.True(g.Control.Parent is DevComponents.DotNetBar.Bar && g.Control.Parent.Visible));
					Assert.Equal(Tvc.DockWindowIndexContent != null, Form.Controls.Find("dockwindowIndex", false)[0].Visible);
				}

				// The window is asserted disposed as soon as the click returns.
				FileItem(Form, "buttonItemFileExit").PerformClick();
				Assert.True(Form.IsDisposed);
			});
			// the version the splash shows is read from this file, which the build puts beside the program
			Assert.Equal(new byte[] { 1, 0, 0, 0, 0 }, File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NBM-TS.ver")));
		}

		[Fact]
		public void SettingsSavedOnCloseAreReadAtNextStart()
		{
			RunProgram(delegate(MainForm Form)
			{
				CApplicationSettings.StartWithTVC = 30;
				Form.Controls.Find("dockwindowIndex", false)[0].Width = 333;
			});
			// Reset in memory before the second start, so that seeing Measurement and 333 there
			// shows they came from the file written on close.
			CApplicationSettings.StartWithTVC = 10;
			CApplicationSettings.DockWindowIndex.DockWidth = 100;

			RunProgram(delegate(MainForm Form)
			{
				Assert.True(MenuItem(Form, "Measurement").Checked);
				Assert.Equal(333, Form.Controls.Find("dockwindowIndex", false)[0].Width);
				// Restore brings the index window back to the default width the test expects, 260.
				FileItem(Form, "buttonItemRestore").PerformClick();
				Assert.Equal(260, Form.Controls.Find("dockwindowIndex", false)[0].Width);
			});
			// Back to the start value for later tests.
			CApplicationSettings.StartWithTVC = 10;
		}

		[Fact]
		public void ContainerRefusingToBecomeInactiveKeepsSelectionAndWindow()
		{
			RunProgram(delegate(MainForm Form)
			{
				// user standards edited and not saved: the view asks before it is left, the user says No
				TaskViewContainerBase Config = Container(Form, "Configuration");
				DevComponents.DotNetBar.TabControl Tabs = Config.Controls.OfType<DevComponents.DotNetBar.TabControl>().Single();
				Tabs.SelectedTab = Tabs.Tabs.Cast<DevComponents.DotNetBar.TabItem>().Single(t => t.Text == "User Standards");
				// Marks the user standards as modified, so leaving the view asks first. It is
				// reset in finally so the final close is not refused.
				FieldInfo Modified = typeof(TaskViewStandardsBase).GetField("m_fStndsModified", BindingFlags.Instance | BindingFlags.NonPublic);
				Modified.SetValue(Config.SelectedTaskView, true);
				int nAsked = 0;
				// Answers every visible Yes/No box with No from inside the message loop and counts
				// the questions.
				using (System.Windows.Forms.Timer Answer = new System.Windows.Forms.Timer { Interval = 100 })
				{
					Answer.Tick += delegate
					{
						foreach (YesNoBox Box in Application.OpenForms.OfType<YesNoBox>().Where(b => b.Visible).ToArray())
						{
							nAsked++;
							Box.DialogResult = DialogResult.No;
						}
					};
					Answer.Start();
					try
					{
						// The switch is refused: Configuration stays visible and checked, and
						// Database stays hidden.
						MenuItem(Form, "Database").PerformClick();
						Assert.True(Config.Visible && MenuItem(Form, "Configuration").Checked);
						Assert.False(Container(Form, "Database").Visible);

						// Exit asks the same question and is refused too; this is the second of
						// the two counted questions.
						FileItem(Form, "buttonItemFileExit").PerformClick();
						Assert.False(Form.IsDisposed);
					}
					finally
					{
						Modified.SetValue(Config.SelectedTaskView, false);
					}
				}
				Assert.Equal(2, nAsked);
			});
		}

		[Fact]
		public void ConnectRunsInitialCommandsIntoSharedObjects()
		{
			using (DeviceStandIn Device = new DeviceStandIn())
			{
				// the meter's clock is an hour ahead: the program asks and sets it to the PC clock
				File.WriteAllText(Device.StatePath, File.ReadAllText(Device.StatePath).Replace("\"clock_offset_s\": 0,", "\"clock_offset_s\": 3600,"));
				CApplicationSettings.SelectedCOMPort = CSharedObjects.AutoScanString;
				CApplicationSettings.LastSuccessfulCOMPort = Device.PortName;
				int nFinished = 0;
				MainFormInitialCmdsFinishedDelegate Finished = delegate { nFinished++; };
				CSharedObjects.MainFormInitialCmdsFinished += Finished;
				try
				{
					RunProgram(delegate(MainForm Form)
					{
						TaskViewContainerBase Config = Container(Form, "Configuration");
						string strQuestion = null;
						using (System.Windows.Forms.Timer Answer = new System.Windows.Forms.Timer { Interval = 100 })
						{
							// The clock question is answered Yes, and its text is kept for the
							// check below.
							Answer.Tick += delegate
							{
								foreach (YesNoBox Box in Application.OpenForms.OfType<YesNoBox>().Where(b => b.Visible).ToArray())
								{
									strQuestion = string.Join(" ", Box.Controls.Find("labelQuestion", true).Select(c => c.Text));
									Box.DialogResult = DialogResult.Yes;
								}
							};
							Answer.Start();
							((Button)ToolBarItem(Config, "buttonItemConnect")).PerformClick();
							Assert.True(PumpUntil(() => nFinished > 0, 20000));
						}
						Assert.Contains("Do you want to update the device clock?", strQuestion);
						Assert.True(PumpUntil(() => Math.Abs(int.Parse(Regex.Match(File.ReadAllText(Device.StatePath), "\"clock_offset_s\": (-?\\d+)").Groups[1].Value)) <= 2, 5000));
						Assert.Equal("B-00142", CSharedObjects.ConnectedDeviceSerialNumber);
						Assert.True(CSharedObjects.ConnectedDeviceIs550);
						Assert.Equal(new Version(2, 3, 0, 0), CSharedObjects.ConnectedDeviceFWVersion);
						Assert.Equal("P-0815", CSharedObjects.ConnectedProbeSerialNumber);
						Assert.Equal(new DateTime(2027, 10, 1), CSharedObjects.ConnectedProbeCalDueDate);
						Assert.Equal(78, CSharedObjects.BatteryCap);
						Assert.True(ToolBarItem(Config, "buttonItemClock").Enabled);
					});
					// Closing the main window leaves the connection closed.
					Assert.False(CSharedObjects.CommManager.IsConnected);
					// The initial commands ran exactly once for one Connect.
					Assert.Equal(1, nFinished);
				}
				finally
				{
					CSharedObjects.MainFormInitialCmdsFinished -= Finished;
				}
			}
		}

		/// <summary>the meter's stand-in (stubs/nbm-device, type 550 or Type defaults) on a pty linked into a temp folder</summary>
		internal class DeviceStandIn : IDisposable
		{
			/// <summary>
			/// Holds the pty link and the state file; Dispose deletes it with its contents.
			/// </summary>
			public readonly string Folder = Path.Combine(Path.GetTempPath(), "nbm-mainform-" + Guid.NewGuid().ToString("N"));
			private Process m_Process;

			public DeviceStandIn(string Type = "550")
			{
				// Walks up the parent folders from the test output folder until the stub's start
				// script is found.
				string strRoot = AppDomain.CurrentDomain.BaseDirectory;
				while (!File.Exists(Path.Combine(strRoot, "stubs/nbm-device/start-device.sh")))
					strRoot = Path.GetDirectoryName(strRoot.TrimEnd('/'));
				Directory.CreateDirectory(Folder);
				ProcessStartInfo psi = new ProcessStartInfo("bash", string.Format("\"{0}/stubs/nbm-device/start-device.sh\" --type {3} --link \"{1}\" --state \"{2}\"",
					strRoot, PortName, StatePath, Type));
				psi.UseShellExecute = false;
				m_Process = Process.Start(psi);
				// Waits up to 200 × 50 ms = 10 s for the script to create both the pty link and
				// the state file; it returns either way.
				for (int i = 0; i < 200 && !(File.Exists(PortName) && File.Exists(StatePath)); i++)
					Thread.Sleep(50);
			}

			public string PortName
			{
				get { return Path.Combine(Folder, "ttyNBM"); }
			}

			public string StatePath
			{
				get { return Path.Combine(Folder, "state.json"); }
			}

			public void Dispose()
			{
				// Kill, then wait for the exit, before the folder holding the pty link is deleted.
				m_Process.Kill();
				m_Process.WaitForExit();
				Directory.Delete(Folder, true);
			}
		}
	}
}
