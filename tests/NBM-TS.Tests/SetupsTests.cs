using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Xunit;
using Jalvanor.Constants.NBM;
using Jalvanor.NBM_TS;
using Jalvanor.Setup.NBM;

namespace NBM_TS.Tests
{
	/// <summary>
	/// Configuration > Setups from the program's start with the meter's stand-in: setups read from
	/// the meter, edited, saved, opened and sent arrive in the stand-in's state; a setup of the other
	/// device type is refused. Dialogs (file, name, messages) are answered by a timer as a user would.
	/// </summary>
	[Collection("MainForm")]
	public class SetupsTests : IDisposable
	{
		/// <summary>
		/// Moves the user's settings file aside for the test and restores it in Dispose.
		/// </summary>
		private readonly MainFormTests m_SettingsKeeper = new MainFormTests();
		private readonly string m_strFolder = Path.Combine(Path.GetTempPath(), "nbm-setups-" + Guid.NewGuid().ToString("N"));
		/// <summary>
		/// Read by the dialog timer on its next tick, so these are set before the click that opens
		/// a dialog.
		/// </summary>
		private string m_strFile;
		private string m_strName;
		/// <summary>
		/// Texts of OK boxes in the order they appeared; tests clear it between steps.
		/// </summary>
		private readonly List<string> m_lMessages = new List<string>();

		public SetupsTests()
		{
			Directory.CreateDirectory(m_strFolder);
		}

		public void Dispose()
		{
			m_SettingsKeeper.Dispose();
			Directory.Delete(m_strFolder, true);
		}

		#region Helpers

		/// <summary>connects to the stand-in and shows Configuration > Setups, which reads the setups</summary>
		private static TaskViewSetups ConnectAndShowSetups(MainForm Form, MainFormTests.DeviceStandIn Device)
		{
			TaskViewContainerBase Config = MainFormTests.Container(Form, "Configuration");
			// The handler is attached before Connect and removed afterwards even if the wait
			// fails, since the event is static.
			bool fFinished = false;
			MainFormInitialCmdsFinishedDelegate Finished = delegate { fFinished = true; };
			CSharedObjects.MainFormInitialCmdsFinished += Finished;
			try
			{
				((Button)MainFormTests.ToolBarItem(Config, "buttonItemConnect")).PerformClick();
				Assert.True(MainFormTests.PumpUntil(() => fFinished, 20000), "not connected");
			}
			finally
			{
				CSharedObjects.MainFormInitialCmdsFinished -= Finished;
			}
			// Returns right after selecting the tab; the reading goes on, so callers wait for
			// READ_OUT_SETUP.
			DevComponents.DotNetBar.TabControl Tabs = Config.Controls.OfType<DevComponents.DotNetBar.TabControl>().Single();
			Tabs.SelectedTab = Tabs.Tabs.Cast<DevComponents.DotNetBar.TabItem>().Single(t => t.Text == "Setups");
			return (TaskViewSetups)Config.SelectedTaskView;
		}

		private static void ClickToolBar(MainForm Form, string Name)
		{
			Control Button = MainFormTests.ToolBarItem(MainFormTests.Container(Form, "Configuration"), Name);
			Assert.True(Button.Enabled, Name);
			((Button)Button).PerformClick();
		}

		/// <summary>
		/// Depth-first in control order, nested children included; returns the first match or null.
		/// </summary>
		private static T Find<T>(Control Parent) where T : Control
		{
			foreach (Control c in Parent.Controls)
			{
				if (c is T)
					return (T)c;
				T Found = Find<T>(c);
				if (Found != null)
					return Found;
			}
			return null;
		}

		/// <summary>
		/// answers the dialogs of this thread while the test runs: a file dialog gets m_strFile, the
		/// setup name box m_strName, a message box is noted in m_lMessages and closed
		/// </summary>
		private System.Windows.Forms.Timer AnswerDialogs(TaskViewSetups View)
		{
			// Forms already answered are skipped, so an answer is not posted twice while a form is
			// still closing.
			HashSet<Form> Answered = new HashSet<Form>();
			BindingFlags Private = BindingFlags.Instance | BindingFlags.NonPublic;
			System.Windows.Forms.Timer t = new System.Windows.Forms.Timer { Interval = 100 };
			t.Tick += delegate
			{
				Answered.RemoveWhere(x => !x.Visible);    // the name box is shown again as the same form
				// Only visible forms of this thread (InvokeRequired false) are handled.
				foreach (Form f in Application.OpenForms.Cast<Form>().Where(x => x.Visible && !x.InvokeRequired && !Answered.Contains(x)).ToArray())
				{
					foreach (string strDialog in new[] { "saveFileDialog", "openFileDialog" })
					{
						// A form belongs to the view's save or open dialog when it is that
						// dialog's private form.
						FileDialog Dialog = (FileDialog)typeof(TaskViewSetups).GetField(strDialog, Private).GetValue(View);
						if (typeof(FileDialog).GetField("form", Private).GetValue(Dialog) == f)
						{
							Answered.Add(f);
							((ComboBox)typeof(FileDialog).GetField("fileNameComboBox", Private).GetValue(Dialog)).Text = m_strFile;
							Button Ok = (Button)typeof(FileDialog).GetField("openSaveButton", Private).GetValue(Dialog);
							// The click is posted, so it runs from the dialog's own loop rather
							// than inside this tick.
							f.BeginInvoke((Action)delegate { Ok.PerformClick(); });
						}
					}
					if (f is EditSetupNameBox)
					{
						Answered.Add(f);
						f.Controls.Find("textBoxName", true)[0].Text = m_strName;
						f.BeginInvoke((Action)delegate { ((Button)f.Controls.Find("buttonOK", true)[0]).PerformClick(); });
					}
					if (f is OKBox || f is YesNoBox)
					{
						Answered.Add(f);
						if (f is OKBox)
							m_lMessages.Add(f.Controls.Find("labelText", true)[0].Text.TrimEnd());
						// Setting DialogResult closes the modal box; Yes/No questions are always
						// answered Yes.
						f.DialogResult = f is OKBox ? DialogResult.OK : DialogResult.Yes;
					}
				}
			};
			t.Start();
			return t;
		}

		/// <summary>
		/// Yields every control text depth-first, each parent before its children.
		/// </summary>
		private static IEnumerable<string> Texts(Control Parent)
		{
			foreach (Control c in Parent.Controls)
			{
				yield return c.Text;
				foreach (string strText in Texts(c))
					yield return strText;
			}
		}

		/// <summary>picks an entry of the program's combobox as a user does, in its drop-down list</summary>
		private static void Pick(Control Parent, string Name, int Index)
		{
			// The named control is searched for its first ComboBox, whose index is set.
			Find<ComboBox>(Parent.Controls.Find(Name, true)[0]).SelectedIndex = Index;
		}

		private void OpenAsStartArgument(MainForm Form, string Path)
		{
			BindingFlags Private = BindingFlags.Instance | BindingFlags.NonPublic;
			// Stores the path as a command-line argument would be stored and runs the private
			// handler the program uses for start arguments.
			typeof(MainForm).GetField("m_astrStartArgs", Private).SetValue(Form, new[] { Path });
			typeof(MainForm).GetMethod("ProcessStartArgs", Private).Invoke(Form, null);
		}

		private string SetupsOfMeter(MainFormTests.DeviceStandIn Device)
		{
			string strState = File.ReadAllText(Device.StatePath);
			// Only the part of the state text from the "setups" property on, so checks do not
			// match other properties.
			return strState.Substring(strState.IndexOf("\"setups\""));
		}

		#endregion

		/// <summary>V2.3.0 reads and writes a block per setup, V2.1.0 recalls each setup and reads and sets its values one by one</summary>
		[Theory]
		[InlineData("V2.3.0")]
		[InlineData("V2.1.0")]
		public void Setups550ReadRenamedSavedOpenedAndSentArriveInTheMeter(string Firmware)
		{
			using (MainFormTests.DeviceStandIn Device = new MainFormTests.DeviceStandIn())
			{
				string strState = File.ReadAllText(Device.StatePath).Replace("\"V2.3.0\"", "\"" + Firmware + "\"");
				// the last slot is assigned too
				string strSlot2 = Regex.Match(strState, "\\{[^{}]*\"WLAN 2\\.4 GHz\"[^{}]*\\}").Value;
				File.WriteAllText(Device.StatePath, strState.Replace("null\n ]", strSlot2.Replace("WLAN 2.4 GHz", "Mast") + "\n ]"));
				CApplicationSettings.SelectedCOMPort = CSharedObjects.AutoScanString;
				CApplicationSettings.LastSuccessfulCOMPort = Device.PortName;
				MainFormTests.RunProgram(delegate(MainForm Form)
				{
					TaskViewSetups View = ConnectAndShowSetups(Form, Device);
					using (AnswerDialogs(View))
					{
						Setups550Control Control = Find<Setups550Control>(View);
						// Counts sequence ends that arrive once the state is already
						// READ_OUT_SETUP; one more second of pumping gives late ones time to show.
						int nEndedAfterRead = 0;
						CommSequenceEndedDelegate Ended = delegate
						{
							if (Control.SetupsDisplayState == TaskViewSetups.teSetupsDisplayState.READ_OUT_SETUP)
								nEndedAfterRead++;
						};
						CSharedObjects.CommSequenceEnded += Ended;
						bool fRead = MainFormTests.PumpUntil(() => Control.SetupsDisplayState == TaskViewSetups.teSetupsDisplayState.READ_OUT_SETUP, 20000);
						MainFormTests.PumpUntil(() => false, 1000);
						CSharedObjects.CommSequenceEnded -= Ended;
						Assert.True(fRead, "not read");
						// the read ends once, after the last slot arrived
						Assert.Equal(0, nEndedAfterRead);
						Assert.Contains("Outdoor 1 min", Texts(Control));
						Assert.Contains("Mast", Texts(Control));

						// The dialog timer types this into the name box that buttonSetupName1
						// opens; the rename changes only the view, not the meter.
						m_strName = "Roof";
						((DevComponents.DotNetBar.ButtonX)Control.Controls.Find("buttonSetupName1", true)[0]).PerformClick();
						// a file that cannot be written is reported
						Directory.CreateDirectory(Path.Combine(m_strFolder, "550_locked.nbc"));
						m_strFile = Path.Combine(m_strFolder, "locked.nbc");
						ClickToolBar(Form, "buttonItemSave");
						// Exactly one message is expected, and it names the prefixed file.
						Assert.Contains("550_locked.nbc", Assert.Single(m_lMessages));
						m_lMessages.Clear();
						m_strFile = Path.Combine(m_strFolder, "site.nbc");
						ClickToolBar(Form, "buttonItemSave");
						Version FWVersion;
						string strType;
						// Read back from disk: the first three labels must include the rename, and
						// slot 3 must be unassigned.
						CSetup550[] aSaved = (CSetup550[])CSetupSet.LoadSetups(Path.Combine(m_strFolder, "550_site.nbc"), out FWVersion, out strType);
						Assert.Equal("NBM-550", strType);
						Assert.Equal(new[] { "Default", "Roof", "WLAN 2.4 GHz" }, aSaved.Take(3).Select(s => s.SuLabel));
						Assert.Equal(2.45e9, aSaved[2].Freq);
						Assert.Equal(teNBM.OFF, aSaved[3].SetupAssignment);
						// Saving writes only the file; the meter still has no Roof.
						Assert.DoesNotContain("Roof", SetupsOfMeter(Device));

						// renamed again, then the file is opened: the file's name comes back and is sent
						m_strName = "Cellar";
						((DevComponents.DotNetBar.ButtonX)Control.Controls.Find("buttonSetupName1", true)[0]).PerformClick();
						// Opening the file saved before the second rename must bring Roof back in
						// the view.
						m_strFile = Path.Combine(m_strFolder, "550_site.nbc");
						ClickToolBar(Form, "buttonItemOpen");
						Assert.Contains("Roof", Texts(Control));
						Assert.DoesNotContain("Cellar", Texts(Control));
						ClickToolBar(Form, "buttonItemSendToDevice");
						// Sending ends with an OK box, which the timer records.
						Assert.True(MainFormTests.PumpUntil(() => m_lMessages.Count > 0, 20000), "no answer to sending");
						Assert.Equal(new[] { CDictionary.GetDictionaryEntry("SetupsSentText") }, m_lMessages);
						Assert.Contains("\"sSetupLabel\": \"Roof\"", SetupsOfMeter(Device));
						// The saved frequency of 2.45e9 appears in the state as the digit string
						// 2450000000.
						Assert.Contains("\"f64Freq\": \"2450000000\"", SetupsOfMeter(Device));
					}
				});
			}
		}

		[Fact]
		public void Setup520ReadEditedSavedOpenedAsStartArgumentAndSentArrivesInTheMeter()
		{
			using (MainFormTests.DeviceStandIn Device = new MainFormTests.DeviceStandIn("520"))
			{
				CApplicationSettings.SelectedCOMPort = CSharedObjects.AutoScanString;
				CApplicationSettings.LastSuccessfulCOMPort = Device.PortName;
				MainFormTests.RunProgram(delegate(MainForm Form)
				{
					TaskViewSetups View = ConnectAndShowSetups(Form, Device);
					using (AnswerDialogs(View))
					{
						Setups520Control Control = Find<Setups520Control>(View);
						Assert.True(MainFormTests.PumpUntil(() => Control.SetupsDisplayState == TaskViewSetups.teSetupsDisplayState.READ_OUT_SETUP, 20000), "not read");
						// The unit is filled from the meter during read-out.
						Combobox Unit = (Combobox)Control.Controls.Find("comboboxUnit", true)[0];
						Assert.Equal(teNBM.VpM, Unit.SelectedValue);

						// Indices in the drop-down lists: per the saved file below, index 2 gives
						// mW/cm² and index 3 an auto power off of 60.
						Pick(Control, "comboboxUnit", 2);
						Pick(Control, "comboboxAutoPower", 3);
						m_strFile = Path.Combine(m_strFolder, "site.nbc");
						ClickToolBar(Form, "buttonItemSave");
						string strSaved = Path.Combine(m_strFolder, "520_site.nbc");
						Version FWVersion;
						string strType;
						// A 520 file holds a single setup.
						CSetup520 Saved = ((CSetup520[])CSetupSet.LoadSetups(strSaved, out FWVersion, out strType)).Single();
						Assert.Equal("NBM-520", strType);
						Assert.Equal(teNBM.mWpCCm, Saved.Unit);
						Assert.Equal(60, Saved.AutoPowerOff);

						// The unit is set back, so the opened file must bring mW/cm² again.
						Pick(Control, "comboboxUnit", 0);
						OpenAsStartArgument(Form, strSaved);
						Assert.Equal(teNBM.mWpCCm, Unit.SelectedValue);
						ClickToolBar(Form, "buttonItemSendToDevice");
						Assert.True(MainFormTests.PumpUntil(() => m_lMessages.Count > 0, 20000), "no answer to sending");
						Assert.Equal(new[] { CDictionary.GetDictionaryEntry("SetupsSentText") }, m_lMessages);
						string strState = File.ReadAllText(Device.StatePath);
						Assert.Contains("\"eUnit\": \"mW/cm^2\"", strState);
						Assert.Contains("\"eAutoPwOff\": \"60\"", strState);
					}
				});
			}
		}

		[Theory]
		[InlineData("550", "520_FactorySetup.nbc")]
		[InlineData("520", "550_other.nbc")]
		public void SetupOfAnotherDeviceTypeIsNotSent(string DeviceType, string FileName)
		{
			// A file beside the test binaries is used when present; otherwise one is written with
			// a single 550 setup.
			string strFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, FileName);
			if (!File.Exists(strFile))
			{
				strFile = Path.Combine(m_strFolder, FileName);
				CSetupSet.SaveSetups(strFile, new[] { new CSetup550 { SuLabel = "Other" } }, false, new Version(1, 4, 2));
			}
			using (MainFormTests.DeviceStandIn Device = new MainFormTests.DeviceStandIn(DeviceType))
			{
				CApplicationSettings.SelectedCOMPort = CSharedObjects.AutoScanString;
				CApplicationSettings.LastSuccessfulCOMPort = Device.PortName;
				MainFormTests.RunProgram(delegate(MainForm Form)
				{
					TaskViewSetups View = ConnectAndShowSetups(Form, Device);
					using (AnswerDialogs(View))
					{
						TaskViewSetups.teSetupsDisplayState ReadOut = TaskViewSetups.teSetupsDisplayState.READ_OUT_SETUP;
						Assert.True(MainFormTests.PumpUntil(() => Find<Setups550Control>(View).SetupsDisplayState == ReadOut || Find<Setups520Control>(View).SetupsDisplayState == ReadOut, 20000), "not read");
						// Snapshot after read-out; refusing the foreign setup must leave the state
						// unchanged.
						string strState = File.ReadAllText(Device.StatePath);
						TaskViewContainerBase Config = MainFormTests.Container(Form, "Configuration");
						// Another view is selected first, so opening the file must switch back to
						// Setups.
						Config.SelectedTaskView = Config.TaskViews[0];
						OpenAsStartArgument(Form, strFile);
						Assert.Same(View, Config.SelectedTaskView);
						ClickToolBar(Form, "buttonItemSendToDevice");
						Assert.True(MainFormTests.PumpUntil(() => m_lMessages.Count > 0, 5000), "no message");
						// The refusal is the only message.
						Assert.Equal(new[] { CDictionary.GetDictionaryEntry("SetupNotForDeviceText") }, m_lMessages);
						// One more second of pumping gives any late traffic time to show before
						// the state is compared.
						MainFormTests.PumpUntil(() => false, 1000);
						Assert.Equal(strState, File.ReadAllText(Device.StatePath));
					}
				});
			}
		}
	}
}
