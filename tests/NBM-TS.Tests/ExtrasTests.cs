/*
 * These tests drive the Extras features through real dialogs: the firmware update wizard, the
 * setup name box, the settings form, the screenshot wizard, option activation and the language
 * choice. WithDialogs runs a modal call while a WinForms timer, ticking inside the modal loop,
 * gives each new dialog or wizard page to the next answer in order. Answers press buttons through
 * Click, which queues the click so that the tick returns first. Device tests run inside
 * WithDevice, which starts MainFormTests.DeviceStandIn, edits its JSON state, connects
 * CSharedObjects.CommManager and polls its queues. The screenshot test compares the image the
 * program downloads with the one screen.py draws from the same state file. Static settings that a
 * test changes are saved first and put back in a finally block.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using ICSharpCode.SharpZipLib.Zip;
using Xunit;
using Jalvanor.Constants.NBM;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.NBM_TS;

namespace NBM_TS.Tests
{
	/// <summary>
	/// Extras: the firmware update wizard refuses a packet no key verifies, the setup-name box
	/// refuses names the protocol can't carry, and the wizard gets the device type its file check
	/// compares with. Dialogs are answered by a timer as a user would answer them.
	/// </summary>
	public class ExtrasTests
	{
		/// <summary>
		/// The dictionary is static and built only once per process; dialog texts and the
		/// GetDictionaryEntry assertions read it.
		/// </summary>
		public ExtrasTests()
		{
			if (CDictionary.DefaultDictionary == null)
			{
				CDictionary.CreateDefaultDictionary();
				CDictionary.VariableDictionary = new Dictionary<string, string>();
			}
		}

		#region Helpers

		/// <summary>runs Open (which shows a modal dialog) and answers each new dialog or wizard state with the next handler</summary>
		private static void WithDialogs(Action Open, params Action<Form>[] Answers)
		{
			// Answers are used in order, one per new dialog. LastDialog stops a dialog still open
			// on the next tick from being answered twice. A Wizard keeps its form but swaps
			// Controls[0] for each state, so the page object marks a new step.
			Queue<Action<Form>> q = new Queue<Action<Form>>(Answers);
			object LastDialog = null;
			Timer t = new Timer { Interval = 200 };
			Exception Error = null;
			Stopwatch Watch = Stopwatch.StartNew();
			t.Tick += delegate
			{
				// only this thread's dialogs; one left unanswered fails the test instead of hanging it
				Form f = Application.OpenForms.Cast<Form>().LastOrDefault(x => x.Visible && !x.InvokeRequired);
				// After an error, or after 60 s, every tick closes the topmost visible dialog, so
				// the modal calls return one by one; the first error is kept.
				if (f != null && (Error != null || Watch.ElapsedMilliseconds > 60000))
				{
					Error = Error ?? new TimeoutException("dialog not answered: " + f.Text);
					f.Close();
					return;
				}
				object Dialog = f is Wizard && f.Controls.Count > 0 ? (object)f.Controls[0] : f;
				// The tick waits when nothing is shown, when the same dialog is still open, or
				// when no answers are left.
				if (f == null || Dialog == LastDialog || q.Count == 0)
					return;
				LastDialog = Dialog;
				// An answer's exception is stored instead of thrown from the tick; the next tick
				// closes the dialogs, and the error is rethrown after Open returns.
				try { q.Dequeue()(f); }
				catch (Exception e) { Error = e; }
			};
			t.Start();
			// Open blocks in the modal loop, and the timer ticks run inside it on this thread.
			try { Open(); }
			finally { t.Dispose(); }
			if (Error != null)
				throw new Exception("dialog answer failed", Error);
			// Every answer must be used, so a dialog that never appeared fails the test.
			Assert.Empty(q);
		}

		private static T Find<T>(Control Parent, string Name) where T : Control
		{
			return (T)Parent.Controls.Find(Name, true)[0];
		}

		/// <summary>clicks after the timer's tick has returned, so the click may open the next dialog</summary>
		private static void Click(Form Dialog, string Name)
		{
			// The button is found now, so a missing name throws inside the answer and is recorded
			// as its error.
			Button b = Find<Button>(Dialog, Name);
			Dialog.BeginInvoke((Action)delegate { b.PerformClick(); });
		}

		/// <summary>writes a packet as WSFWUpdateSelectFile reads it, with a signature made by no key</summary>
		private static string MakePacket(string DeviceType)
		{
			// A GUID in the name keeps parallel or repeated runs from sharing a file.
			string strPath = Path.Combine(Path.GetTempPath(), "fw-" + Guid.NewGuid().ToString("N") + ".nfw");
			byte[] abSignature = new byte[40];
			// The checksum is random bytes, so no key verifies the packet.
			new Random().NextBytes(abSignature);
			// Only the device type varies; the updater file names and version are empty, and any
			// program version is accepted.
			string strMeta = "<?xml version='1.0' encoding='UTF-8'?><NBM_Update Checksum='" + Convert.ToBase64String(abSignature) +
				"' DeviceType='" + DeviceType + "'><Readme Filename='readme.txt'/><Firmware_Updater Filename1='' Filename2='' Version=''/>" +
				"<Firmware Filename='firmware.bin'/><NBM_TS MinVersion='0.0'/></NBM_Update>";
			using (ZipOutputStream Zip = new ZipOutputStream(File.Create(strPath)))
			{
				// Each entry named in the metadata is written: the metadata, the readme, and 3000
				// zero bytes of firmware.
				foreach (KeyValuePair<string, byte[]> Entry in new Dictionary<string, byte[]> {
					{ "UpdateMeta.xml", Encoding.UTF8.GetBytes(strMeta) }, { "readme.txt", Encoding.UTF8.GetBytes("Readme") }, { "firmware.bin", new byte[3000] } })
				{
					Zip.PutNextEntry(new ZipEntry(Entry.Key));
					Zip.Write(Entry.Value, 0, Entry.Value.Length);
				}
			}
			return strPath;
		}

		/// <summary>
		/// Messages are pumped while waiting, so timer ticks and queued clicks on this thread can
		/// run; the result is Done() after the loop, true if the condition was met within the time.
		/// </summary>
		private static bool PumpUntil(Func<bool> Done, int Milliseconds)
		{
			Stopwatch Watch = Stopwatch.StartNew();
			while (!Done() && Watch.ElapsedMilliseconds < Milliseconds)
			{
				Application.DoEvents();
				System.Threading.Thread.Sleep(10);
			}
			return Done();
		}

		/// <summary>
		/// runs Use with CSharedObjects.CommManager connected to the meter stand-in, its queues polled as the
		/// main window polls them; State edits the stand-in's state file (JSON text) before
		/// </summary>
		private static void WithDevice(Func<string, string> State, Action<string> Use)
		{
			using (MainFormTests.DeviceStandIn Device = new MainFormTests.DeviceStandIn())
			using (Timer Poll = new Timer { Interval = 10 })
			{
				// The state file is rewritten through State before connecting, as shown by the
				// sleep that follows it.
				File.WriteAllText(Device.StatePath, State(File.ReadAllText(Device.StatePath)));
				System.Threading.Thread.Sleep(1000);  // the stand-in reloads it while idle
				// The poll timer ticks only while messages are pumped, by PumpUntil or by a modal
				// loop.
				Poll.Tick += delegate { CSharedObjects.CommManager.PollQueues(); };
				Poll.Start();
				CSharedObjects.CommManager.Connect(Device.PortName);
				try
				{
					// The connection must be up within 10 s, or the test fails before Use runs.
					Assert.True(PumpUntil(() => CSharedObjects.CommManager.IsConnected, 10000));
					Use(Device.StatePath);
				}
				finally
				{
					// Disconnecting runs even when Use throws, and waits up to 5 s for the link to
					// drop.
					CSharedObjects.CommManager.Disconnect();
					PumpUntil(() => !CSharedObjects.CommManager.IsConnected, 5000);
				}
			}
		}

		/// <summary>the screen the stand-in draws from its state file now (stubs/nbm-device/screen.py)</summary>
		private static Bitmap StandInScreen(string StatePath)
		{
			string strRoot = AppDomain.CurrentDomain.BaseDirectory;
			// Same upward walk as in DatasetViewsTests; TrimEnd lets GetDirectoryName move up from
			// a path that ends in a separator.
			while (!File.Exists(Path.Combine(strRoot, "stubs/nbm-device/screen.py")))
				strRoot = Path.GetDirectoryName(strRoot.TrimEnd('/'));
			// The script loads the state JSON, sets started and zero_until to 0, shifts the clock
			// by clock_offset_s, and prints the screenshot as hex text.
			ProcessStartInfo psi = new ProcessStartInfo("python3", "-c \"import sys, json, datetime; sys.path.insert(0, sys.argv[1]); import screen\n" +
				"class D: pass\nd = D(); d.state = json.load(open(sys.argv[2])); d.started = d.zero_until = 0\n" +
				"d.now = lambda: datetime.datetime.now() + datetime.timedelta(seconds=d.state['device']['clock_offset_s'])\n" +
				"print(screen.screenshot(d, ''))\" \"" + Path.Combine(strRoot, "stubs/nbm-device") + "\" \"" + StatePath + "\"");
			psi.UseShellExecute = false;
			psi.RedirectStandardOutput = true;
			Process p = Process.Start(psi);
			string strHex = p.StandardOutput.ReadToEnd().Trim();
			p.WaitForExit();
			// Each pair of hex digits becomes one byte, so a text of length 2n gives n bytes of
			// image file.
			byte[] abBmp = Enumerable.Range(0, strHex.Length / 2).Select(i => Convert.ToByte(strHex.Substring(2 * i, 2), 16)).ToArray();
			// new Bitmap gives an in-memory bitmap built from the image decoded from the stream.
			return new Bitmap(Image.FromStream(new MemoryStream(abBmp)));
		}

		#endregion

		[Fact]
		public void FirmwareWizardRefusesPacketWithoutValidSignature()
		{
			// The packet's type 550 matches the JALVANOR550 passed to the wizard, so only the
			// signature can fail the check.
			string strPacket = MakePacket("550");
			string strMessage = null, strStateAfter = null;
			try
			{
				// The answers, in order: on the file page, enable the text box, enter the path and
				// press Next; on the message box, read its text and press OK; on the page shown
				// afterwards, record its type and cancel.
				WithDialogs(() => Wizard.ShowWizard("FW", new WSFWUpdateSelectFile(), new object[] { true, new Version(1, 0, 0), teNBM.JALVANOR550 }),
					f => { TextBox tbFile = Find<TextBox>(f, "textBoxFile"); tbFile.Enabled = true; tbFile.Text = strPacket; Click(f, "buttonWizardNext"); },
					f => { strMessage = Find<Label>(f, "labelText").Text; Click(f, "buttonOK"); },
					f => { strStateAfter = f.Controls[0].GetType().Name; Click(f, "buttonWizardCancel"); });
			}
			finally { File.Delete(strPacket); }

			Assert.Equal(CDictionary.GetDictionaryEntry("WrongPacketChecksumText"), strMessage.TrimEnd());
			// After the refusal the wizard is still on the file selection state.
			Assert.Equal("WSFWUpdateSelectFile", strStateAfter);
		}

		[Theory]
		[InlineData("Roof \"north\"", "EditValueWrongCharMsg")]
		[InlineData("Roof;north", "EditValueWrongCharMsg")]
		[InlineData("   ", "EditValueNoCharMsg")]
		public void SetupNameBoxRefusesWrongName(string Name, string MessageKey)
		{
			string strLabel = "Roof", strMessage = null;
			DialogResult Result = DialogResult.None;

			// The answers, in order: type the name and press OK, read the error box and close it,
			// then cancel the name box; the ref label must keep "Roof".
			WithDialogs(() => Result = EditSetupNameBox.ShowDialog("Setup 3", ref strLabel),
				f => { Find<TextBox>(f, "textBoxName").Text = Name; Click(f, "buttonOK"); },
				f => { strMessage = Find<Label>(f, "labelText").Text; Click(f, "buttonOK"); },
				f => Click(f, "buttonCancel"));

			Assert.Equal(CDictionary.GetDictionaryEntry(MessageKey), strMessage.TrimEnd());
			Assert.Equal(DialogResult.Cancel, Result);
			Assert.Equal("Roof", strLabel);
		}

		[Theory]
		[InlineData("Jalvanor 550", teNBM.JALVANOR550)]
		[InlineData("Jalvanor 520", teNBM.JALVANOR520)]
		public void FirmwareUpdateStartsWizardWithTheTypeItsFileCheckExpects(string ProductName, teNBM Expected)
		{
			// a firmware without power control: the battery decides, no device is asked
			string strOldName = CSharedObjects.ConnectedDeviceProductName;
			Version OldVersion = CSharedObjects.ConnectedDeviceFWVersion;
			int nOldBattery = CSharedObjects.BatteryCap;
			// Firmware 1.0.6 and 80 % battery are set so that the comment above holds; the old
			// values are put back in the finally block.
			CSharedObjects.ConnectedDeviceProductName = ProductName;
			CSharedObjects.ConnectedDeviceFWVersion = new Version(1, 0, 6);
			CSharedObjects.BatteryCap = 80;
			object DevType = null;
			try
			{
				TaskViewContainerExtras Extras = new TaskViewContainerExtras();
				// The menu handler is private, so it is called through reflection with a null
				// sender.
				MethodInfo Handler = typeof(TaskViewContainerExtras).GetMethod("buttonItemFWUpdate_Click", BindingFlags.NonPublic | BindingFlags.Instance);
				WithDialogs(() => Handler.Invoke(Extras, new object[] { null, EventArgs.Empty }),
					f => { DevType = ((Wizard)f).StartParameters[2]; Click(f, "buttonWizardCancel"); });
			}
			finally
			{
				CSharedObjects.ConnectedDeviceProductName = strOldName;
				CSharedObjects.ConnectedDeviceFWVersion = OldVersion;
				CSharedObjects.BatteryCap = nOldBattery;
			}

			Assert.Equal(Expected, DevType);
		}
		[Fact]
		public void ScreenshotWizardShowsTheScreenTheMeterSent()
		{
			// no probe: the screen shows "----", the battery and the clock (set to hh:mm:30, far from the next minute)
			Func<string, string> State = s => new Regex("\"connected\": true").Replace(s, "\"connected\": false", 1)
				.Replace("\"clock_offset_s\": 0,", "\"clock_offset_s\": " + (30 - DateTime.Now.Second) + ",");
			Bitmap Shown = null, Sent = null;
			string strStateAfter = null;
			WithDevice(State, StatePath =>
			{
				WithDialogs(() => Wizard.ShowWizard("Bmp", new WSBmpDownloadGetBmp(), null),
					f =>
					{
						// The Next button is enabled once the screenshot has arrived; both images
						// are taken only then.
						if (PumpUntil(() => Find<Button>(f, "buttonWizardNext").Enabled, 10000))
						{
							// The shown image is copied into a new Bitmap before the wizard is
							// cancelled.
							Shown = new Bitmap(Find<PictureBox>(f, "pictureBox").Image);
							Sent = StandInScreen(StatePath);  // drawn while the program has the remote control off
						}
						Click(f, "buttonWizardCancel");
					});
				strStateAfter = File.ReadAllText(StatePath);
			});

			// 240 × 320 is the expected screen size; then each pixel's ARGB must match the image
			// screen.py draws.
			Assert.Equal(new Size(240, 320), Shown.Size);
			Assert.Equal(Sent.Size, Shown.Size);
			for (int y = 0; y < Sent.Height; y++)
				for (int x = 0; x < Sent.Width; x++)
					Assert.True(Sent.GetPixel(x, y).ToArgb() == Shown.GetPixel(x, y).ToArgb(), "pixel " + x + "," + y);
			// The state file read after the wizard holds remote ON_FREEZE.
			Assert.Contains("\"remote\": \"ON_FREEZE\"", strStateAfter);
		}

		[Fact]
		public void ChangedPreferenceIsInTheSettingsFileAndBackAfterLoading()
		{
			// Every public static field is saved and written back in the finally block, so later
			// tests see the settings as they were.
			FieldInfo[] aFields = typeof(CApplicationSettings).GetFields(BindingFlags.Public | BindingFlags.Static);
			object[] aOld = aFields.Select(f => f.GetValue(null)).ToArray();
			string strPath = Path.GetTempFileName();
			try
			{
				// as MainForm.LoadSettings prepares them
				CApplicationSettings.DockWindowIndex = new CDockWindowSettings();
				CApplicationSettings.DockWindowViewOptions = new CDockWindowSettings();
				CApplicationSettings.DockWindowMeasParams = new CDockWindowSettings();
				CApplicationSettings.DirectoryDatabase = CApplicationSettings.DirectoryExport = Path.GetTempPath();
				CApplicationSettings.DirectoryDeviceSetups = CApplicationSettings.DirectoryStandards = Path.GetTempPath();

				// The answer selects Tab as column separator, unchecks the report graph node and
				// presses OK.
				WithDialogs(() => ApplicationSettingsForm.ShowDialogStatic(),
					f =>
					{
						Find<RadioButton>(f, "radioButtonColSepTab").PerformClick();
						Find<TreeView>(f, "treeViewReport").Nodes.Cast<TreeNode>().Single(n => n.Text == CDictionary.GetDictionaryEntry("checkBoxReportGraph")).Checked = false;
						Click(f, "buttonOK");
					});
				CApplicationSettings.SaveSettings(strPath);
				string strFile = File.ReadAllText(strPath);
				// The opposite values are set before loading, so the assertions prove that
				// LoadSettings read both values back from the file.
				CApplicationSettings.eExportColumnSep = CApplicationSettings.teExportColumnSeparator.SEMICOLON;
				CApplicationSettings.PrintReportGraphic = true;
				CApplicationSettings.LoadSettings(strPath);

				Assert.Contains("<eExportColumnSep>TAB</eExportColumnSep>", strFile);
				Assert.Contains("<PrintReportGraphic>False</PrintReportGraphic>", strFile);
				// The TAB setting gives a tab character as the export column separator.
				Assert.Equal("\t", CApplicationSettings.ExportColumnSeparator);
				Assert.False(CApplicationSettings.PrintReportGraphic);
			}
			finally
			{
				for (int i = 0; i < aFields.Length; i++)
					aFields[i].SetValue(null, aOld[i]);
				File.Delete(strPath);
			}
		}

		[Fact]
		public void ActivationCodeIsRefusedAndDeactivationIsTaken()
		{
			List<string> lSent = new List<string>();
			// Every command string sent through CommManager is recorded and checked after the
			// dialogs.
			CommandSentDelegate OnSent = (sender, e) => lSent.Add(e.CommandString);
			// The option check boxes' click handler is private and is called through reflection.
			MethodInfo Select = typeof(ActivateOptionsBox).GetMethod("checkBox_Click", BindingFlags.NonPublic | BindingFlags.Instance);
			// Returns the check box in panelOptions with the given text, or null when none has it.
			Func<Form, string, CheckBox> Option = (f, Name) => Find<Control>(f, "panelOptions").Controls.OfType<CheckBox>().FirstOrDefault(c => c.Text == Name);
			bool fRead = false, fReadAgain = false, fSpatialOn = true, fDataloggerOn = true;
			string strStateAfter = null;
			CSharedObjects.CommManager.CommandSent += OnSent;
			try
			{
				WithDevice(s => s, StatePath =>
				{
					WithDialogs(ActivateOptionsBox.ShowDialogStatic,
						f =>
						{
							// Four check boxes mean the options have been read from the device; if
							// they do not appear within 10 s, the box is closed and fRead stays
							// false.
							if (!(fRead = PumpUntil(() => Find<Control>(f, "panelOptions").Controls.Count == 4, 10000)))
							{
								Click(f, "buttonClose");
								return;
							}
							// For Spatial averaging, the four boxes together give the code
							// AB12AB12AB12AB12, and the button is pressed at once, which sends
							// DEV_OPTION 3 with that code. Datalogger is then selected, and its
							// button press is queued so the confirmation is answered by the next
							// handler.
							Select.Invoke(f, new object[] { Option(f, "Spatial averaging"), EventArgs.Empty });
							foreach (string n in new[] { "1", "2", "3", "4" })
								Find<TextBox>(f, "textBoxOC" + n).Text = "AB12";
							Find<Button>(f, "buttonDeActivate").PerformClick();
							Select.Invoke(f, new object[] { Option(f, "Datalogger"), EventArgs.Empty });
							Click(f, "buttonDeActivate");
						},
						f => Click(f, "buttonYes"),
						f =>
						{
							// after the deactivation the box reads the options again
							fReadAgain = PumpUntil(() => Find<Control>(f, "panelOptions").Controls.Count == 4 && !Option(f, "Datalogger").Checked, 10000);
							fSpatialOn = Option(f, "Spatial averaging").Checked;
							fDataloggerOn = Option(f, "Datalogger").Checked;
							Click(f, "buttonClose");
						});
					strStateAfter = File.ReadAllText(StatePath);
				});
			}
			finally
			{
				CSharedObjects.CommManager.CommandSent -= OnSent;
			}

			Assert.True(fRead && fReadAgain);
			// The sent command carries the four code boxes joined into one string.
			Assert.Contains(lSent, c => c.StartsWith("DEV_OPTION 3,\"AB12AB12AB12AB12\""));
			Assert.False(fSpatialOn);
			// The device's state file must show both options switched off.
			Assert.Matches("\"Spatial averaging\",\\s*\"on\": false", strStateAfter);
			Assert.False(fDataloggerOn);
			Assert.Matches("\"Datalogger\",\\s*\"on\": false", strStateAfter);
		}

		[Fact]
		public void ChosenLanguageShowsAfterRestartAndEnglishComesBack()
		{
			// Extras > Language: choose, answer the restart message, exit; returns the message and the languages listed
			Func<MainForm, string, string> Choose = (Form, Language) =>
			{
				string strMessage = null;
				MainFormTests.MenuItem(Form, CDictionary.GetDictionaryEntry("TVCExtrasCaption")).PerformClick();
				ComboBox Combo = (ComboBox)MainFormTests.ToolBarItem(MainFormTests.Container(Form, CDictionary.GetDictionaryEntry("TVCExtrasCaption")), "comboBoxItemLang");
				using (Timer Answer = new Timer { Interval = 100 })
				{
					Answer.Tick += delegate
					{
						// ToArray takes a snapshot before any box closes; setting DialogResult
						// closes each visible modal box.
						foreach (OKBox Box in Application.OpenForms.OfType<OKBox>().Where(b => b.Visible).ToArray())
						{
							strMessage = Box.Controls.Find("labelText", true)[0].Text.Trim();
							Box.DialogResult = DialogResult.OK;
						}
					};
					Answer.Start();
					// Setting SelectedItem starts the change; the wait ends once the setting holds
					// the new language, or after 5 s.
					Combo.SelectedItem = Language;
					PumpUntil(() => CApplicationSettings.Language == Language, 5000);
				}
				((ToolStripMenuItem)Form.MainMenuStrip.Items[0]).DropDownItems["buttonItemFileExit"].PerformClick();
				return string.Join("|", Combo.Items.Cast<string>()) + ": " + strMessage;
			};
			string strFirst = null, strSecond = null;
			string[] astrGerman = null, astrEnglish = null;
			// Three program runs: choose Deutsch; check the German menus and choose English, whose
			// message is still in German; then check the English menus.
			using (new MainFormTests())
			{
				MainFormTests.RunProgram(Form => strFirst = Choose(Form, "Deutsch"));
				MainFormTests.RunProgram(Form =>
				{
					astrGerman = Form.MainMenuStrip.Items.Cast<ToolStripItem>().Select(i => i.Text).ToArray();
					strSecond = Choose(Form, "English");
				});
				MainFormTests.RunProgram(Form => astrEnglish = Form.MainMenuStrip.Items.Cast<ToolStripItem>().Select(i => i.Text).ToArray());
			}

			Assert.Equal("English|Deutsch: Selected language available after program restart.", strFirst);
			Assert.Equal(new[] { "&Datei", "Konfiguration", "Gerätespeicher", "Messung", "Datenbank", "Extras" }, astrGerman);
			Assert.Equal("English|Deutsch: Die gewählte Sprache ist nach einem Neustart des Programms verfügbar.", strSecond);
			Assert.Equal(new[] { "&File", "Configuration", "Device Memory", "Measurement", "Database", "Extras" }, astrEnglish);
		}
	}
}
