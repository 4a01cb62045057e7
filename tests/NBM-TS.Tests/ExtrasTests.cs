using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using ICSharpCode.SharpZipLib.Zip;
using Xunit;
using Jalvanor.Constants.NBM;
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
			Queue<Action<Form>> q = new Queue<Action<Form>>(Answers);
			object LastDialog = null;
			Timer t = new Timer { Interval = 200 };
			t.Tick += delegate
			{
				Form f = Application.OpenForms.Cast<Form>().LastOrDefault(x => x.Visible);
				object Dialog = f is Wizard && f.Controls.Count > 0 ? (object)f.Controls[0] : f;
				if (f == null || Dialog == LastDialog || q.Count == 0)
					return;
				LastDialog = Dialog;
				q.Dequeue()(f);
			};
			t.Start();
			try { Open(); }
			finally { t.Dispose(); }
			Assert.Empty(q);
		}

		private static T Find<T>(Control Parent, string Name) where T : Control
		{
			return (T)Parent.Controls.Find(Name, true)[0];
		}

		/// <summary>clicks after the timer's tick has returned, so the click may open the next dialog</summary>
		private static void Click(Form Dialog, string Name)
		{
			Button b = Find<Button>(Dialog, Name);
			Dialog.BeginInvoke((Action)delegate { b.PerformClick(); });
		}

		/// <summary>writes a packet as WSFWUpdateSelectFile reads it, with a signature made by no key</summary>
		private static string MakePacket(string DeviceType)
		{
			string strPath = Path.Combine(Path.GetTempPath(), "fw-" + Guid.NewGuid().ToString("N") + ".nfw");
			byte[] abSignature = new byte[40];
			new Random().NextBytes(abSignature);
			string strMeta = "<?xml version='1.0' encoding='UTF-8'?><NBM_Update Checksum='" + Convert.ToBase64String(abSignature) +
				"' DeviceType='" + DeviceType + "'><Readme Filename='readme.txt'/><Firmware_Updater Filename1='' Filename2='' Version=''/>" +
				"<Firmware Filename='firmware.bin'/><NBM_TS MinVersion='0.0'/></NBM_Update>";
			using (ZipOutputStream Zip = new ZipOutputStream(File.Create(strPath)))
			{
				foreach (KeyValuePair<string, byte[]> Entry in new Dictionary<string, byte[]> {
					{ "UpdateMeta.xml", Encoding.UTF8.GetBytes(strMeta) }, { "readme.txt", Encoding.UTF8.GetBytes("Readme") }, { "firmware.bin", new byte[3000] } })
				{
					Zip.PutNextEntry(new ZipEntry(Entry.Key));
					Zip.Write(Entry.Value, 0, Entry.Value.Length);
				}
			}
			return strPath;
		}

		#endregion

		[Fact]
		public void FirmwareWizardRefusesPacketWithoutValidSignature()
		{
			string strPacket = MakePacket("550");
			string strMessage = null, strStateAfter = null;
			try
			{
				WithDialogs(() => Wizard.ShowWizard("FW", new WSFWUpdateSelectFile(), new object[] { true, new Version(1, 0, 0), teNBM.JALVANOR550 }),
					f => { TextBox tbFile = Find<TextBox>(f, "textBoxFile"); tbFile.Enabled = true; tbFile.Text = strPacket; Click(f, "buttonWizardNext"); },
					f => { strMessage = Find<Label>(f, "labelText").Text; Click(f, "buttonOK"); },
					f => { strStateAfter = f.Controls[0].GetType().Name; Click(f, "buttonWizardCancel"); });
			}
			finally { File.Delete(strPacket); }

			Assert.Equal(CDictionary.GetDictionaryEntry("WrongPacketChecksumText"), strMessage.TrimEnd());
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
			CSharedObjects.ConnectedDeviceProductName = ProductName;
			CSharedObjects.ConnectedDeviceFWVersion = new Version(1, 0, 6);
			CSharedObjects.BatteryCap = 80;
			object DevType = null;
			try
			{
				TaskViewContainerExtras Extras = new TaskViewContainerExtras();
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
	}
}
