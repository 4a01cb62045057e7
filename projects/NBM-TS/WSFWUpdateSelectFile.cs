/*
 * Lets the user pick an update package, opens it as a zip archive and checks it before the wizard
 * goes on. OnNextClicked runs the checks in order: read UpdateMeta.xml, compare this program's
 * version with the required minimum, match the package's device type to the connected instrument,
 * copy the readme, both bootloader images and the firmware into memory streams, and verify the
 * signed checksum over them. Any failure shows a dialog or writes a trace, and the wizard stays on
 * this page. On success the path, the streams and the bootloader version go into the wizard's
 * TempValues under the public keys, where the updater and firmware states read them, and the
 * wizard moves to WSFWUpdateReadme.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using System.Diagnostics;

using ICSharpCode.SharpZipLib.Zip;

using Jalvanor.Constants;
using Jalvanor.Constants.NBM;

namespace Jalvanor.NBM_TS 
{
	public class WSFWUpdateSelectFile : WizardStateBase
	{
		#region Constants

		/// <summary>
		/// Keys into WizardOwner.TempValues. The private key only lets this page restore its own
		/// path; of the public ones, 23 to 25 are read by WSFWUpdateUpdater and 21 by
		/// WSFWUpdateFirmware.
		/// </summary>
		private const int m_FileNameKey			= 20;
		public const int FWStreamKey			= 21;
		public const int ReadmeStreamKey		= 22;
		public const int FWUpdaterStream1Key	= 23;
		public const int FWUpdaterStream2Key	= 24;
		public const int FWUpdaterVersionKey	= 25;

		/// <summary>
		/// Entry name looked up in the archive; a package without it is rejected as invalid.
		/// </summary>
		private const string m_strMetaDataFileName = "UpdateMeta.xml";

		#endregion

		#region Member vars

		/// <summary>
		/// Open only while OnNextClicked runs; the finally block there closes it and sets it back
		/// to null.
		/// </summary>
		private ZipFile m_ZipFile = null;

		// from meta file
		private string m_strDeviceType;
		/// <summary>
		/// Filenames read from the metadata. An empty Readme, Filename1 or Firmware filename means
		/// the package has no such part, and its extraction is skipped.
		/// </summary>
		private string m_strFWUpdaterFilename1;
		private string m_strFWUpdaterFilename2;
		private Version m_FWUpdaterVersion;
		private string m_strFirmwareFilename;
		private string m_strReadmeFilename;
		/// <summary>
		/// Minimum version of this program that the package requires, taken from the MinVersion
		/// attribute of NBM_TS.
		/// </summary>
		private Version m_MinVersion;
		private string m_strChecksum;

		/// <summary>
		/// In-memory copies made by the Extract methods, each rewound to position 0. They are not
		/// filled for parts the package lacks, and a null stream is what the updater and firmware
		/// states test for to skip their step.
		/// </summary>
		private MemoryStream m_msFirmware;
		private MemoryStream m_msReadme;
		private MemoryStream m_msFWUpdater1;
		private MemoryStream m_msFWUpdater2;

		#endregion

		#region ctor
		public WSFWUpdateSelectFile()
		{
			InitializeComponent();
		}
		#endregion

		#region Overrides
		/// <summary>
		/// The label's dictionary key is its own control name; the other keys are fixed strings.
		/// </summary>
		protected override void AssignMultilingualTexts()
		{
			base.AssignMultilingualTexts();

			this.HeaderText1 = CDictionary.GetDictionaryEntry("WSFWUpdateSelectFileHeader1");
			this.HeaderText2 = CDictionary.GetDictionaryEntry("WSFWUpdateSelectFileHeader2");

			this.labelWSFWUpdateFile.Text = CDictionary.GetDictionaryEntry(this.labelWSFWUpdateFile.Name);

			this.openFileDialog.Filter = CDictionary.GetDictionaryEntry("WSFWUpdateFilter");

			this.buttonSelectFile.Text = CDictionary.GetDictionaryEntry("buttonBrowse");
		}
		#endregion

		// ---------------------------------------------------------------------------------------------
		#region Private Methods

		private void EnDisableButtonNext()
		{
			// Next is enabled only while the path names an existing file. This runs on every text
			// change and on activation.
			this.ButtonNextEnabled = File.Exists(this.textBoxFile.Text);
		}

		#endregion

		// ---------------------------------------------------------------------------------------------
		#region Public Methods

		public override void BecomeActive()
		{
			// Restores the path saved by OnBackClicked or by a successful OnNextClicked when the
			// user returns to this page.
			if (this.WizardOwner.TempValues.ContainsKey(m_FileNameKey))
			{
				this.textBoxFile.Text = (string)this.WizardOwner.TempValues[m_FileNameKey];
			}

			// The box stays disabled while it is empty, so at first the only way to enter a path
			// is the browse button, which enables it.
			this.textBoxFile.Enabled = (this.textBoxFile.Text != string.Empty);

			this.EnDisableButtonNext();

			this.buttonSelectFile.Focus();
		}
		#endregion

		// ---------------------------------------------------------------------------------------------
		#region State stuff
		protected override void OnCancelClicked()
		{
			this.WizardOwner.ChangeState(null);
		}
		protected override void OnBackClicked()
		{
			// Saves the current path so BecomeActive can restore it after a return from
			// WSFWUpdateInitialWords. The old entry is removed first so that Add never meets an
			// existing key.
			if (this.WizardOwner.TempValues.ContainsKey(m_FileNameKey))
			{
				this.WizardOwner.TempValues.Remove(m_FileNameKey);
			}
			this.WizardOwner.TempValues.Add(m_FileNameKey, this.textBoxFile.Text);

			this.WizardOwner.ChangeState(new WSFWUpdateInitialWords());
		}
		protected override void OnNextClicked()
		{
			// This program's version, compared below with the package's MinVersion.
			Version oldVersion = CSharedObjects.AppVersion;
			// The finally block closes the archive on every exit, including each early return, so
			// the checks below can simply return.
			try
			{
				try
				{
					// A missing file or an archive that ZipFile cannot open only writes a trace;
					// no dialog is shown, and the page stays as it is.
					if (File.Exists(this.textBoxFile.Text) == true)
						m_ZipFile = new ZipFile(this.textBoxFile.Text);
					else
					{
						Trace.WriteLine("0109");
						Trace.Flush();
						return;
					}
				}
				catch (Exception ex)
				{
					Trace.WriteLine("0096"+"\t"+ex.GetType().ToString());
					Trace.Flush();
					return;
				}

				if (ExtractMetaData() == false)
					return;

				if (oldVersion < m_MinVersion)
				{
					OKBox.ShowDialog(this.WizardOwner, CDictionary.GetDictionaryEntry("WrongTSVersionText"),
									CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.ExMark);
					this.textBoxFile.Focus();
					return;
				}

				// Element 2 of StartParameters holds the connected instrument's model. Only the
				// DeviceType values 550 and 520 are matched against it; any other value passes
				// this check.
				teNBM nbmType = (teNBM)((object[])this.WizardOwner.StartParameters)[2];
				if (((m_strDeviceType == "550") && (nbmType != teNBM.JALVANOR550)) ||
					((m_strDeviceType == "520") && (nbmType != teNBM.JALVANOR520)))
				{
					OKBox.ShowDialog(this.WizardOwner, CDictionary.GetDictionaryEntry("WrongPacketDeviceType"),
									CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.ExMark);
					this.textBoxFile.Focus();
					return;
				}

				m_msReadme = null;
				m_msFWUpdater1 = null;
				m_msFWUpdater2 = null;
				m_msFirmware = null;

				// A part with an empty filename is skipped, and its stream is not filled.
				if ((m_strReadmeFilename != string.Empty) && (ExtractReadme() == false))
					return;

				if ((m_strFWUpdaterFilename1 != string.Empty) && (ExtractFWUpdater() == false))
					return;

				if ((m_strFirmwareFilename != string.Empty) && (ExtractFirmware() == false))
					return;

				// The check gets the package's file name without its directory, all four streams
				// (absent ones included) and the Checksum attribute. It must come after extraction
				// because it works on the extracted data.
				if (CUpdatePacketChecksum.VerifySignedChecksum(Path.GetFileName(this.textBoxFile.Text),
															   m_msFWUpdater1,
															   m_msFWUpdater2,
															   m_msFirmware,
															   m_msReadme,
															   m_strChecksum)
					== false)
				{
					OKBox.ShowDialog(this.WizardOwner, CDictionary.GetDictionaryEntry("WrongPacketChecksumText"),
									CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.ExMark);
					this.textBoxFile.Focus();
					return;
				}
			}
			finally
			{
				// Only the archive handle is released; the memory streams already hold the data
				// and outlive it.
				if (m_ZipFile != null)
				{
					m_ZipFile.Close();
					m_ZipFile = null;
				}
			}

			// Element 1 of StartParameters is the bootloader version on the device; the trace
			// records it next to the package's bootloader version.
			Version bootloaderVersion = (Version)((object[])this.WizardOwner.StartParameters)[1];
			Trace.WriteLine("Bootloader: V" + bootloaderVersion.ToString(3) + " -> V" +
							((m_FWUpdaterVersion.Build >= 0) ? m_FWUpdaterVersion.ToString(3) : m_FWUpdaterVersion.ToString()));
			Trace.Flush();


			// Hands the results to the later states. Each key is removed before Add, so going back
			// and pressing Next again replaces the earlier values. Null streams are stored too,
			// and they tell the later states to skip that part.
			if (this.WizardOwner.TempValues.ContainsKey(m_FileNameKey))
				this.WizardOwner.TempValues.Remove(m_FileNameKey);
			this.WizardOwner.TempValues.Add(m_FileNameKey, this.textBoxFile.Text);

			if (this.WizardOwner.TempValues.ContainsKey(FWStreamKey))
				this.WizardOwner.TempValues.Remove(FWStreamKey);
			this.WizardOwner.TempValues.Add(FWStreamKey, m_msFirmware);

			if (this.WizardOwner.TempValues.ContainsKey(ReadmeStreamKey))
				this.WizardOwner.TempValues.Remove(ReadmeStreamKey);
			this.WizardOwner.TempValues.Add(ReadmeStreamKey, m_msReadme);

			if (this.WizardOwner.TempValues.ContainsKey(FWUpdaterStream1Key))
				this.WizardOwner.TempValues.Remove(FWUpdaterStream1Key);

			this.WizardOwner.TempValues.Add(FWUpdaterStream1Key, m_msFWUpdater1);

			if (this.WizardOwner.TempValues.ContainsKey(FWUpdaterStream2Key))
				this.WizardOwner.TempValues.Remove(FWUpdaterStream2Key);

			this.WizardOwner.TempValues.Add(FWUpdaterStream2Key, m_msFWUpdater2);

			if (this.WizardOwner.TempValues.ContainsKey(FWUpdaterVersionKey))
				this.WizardOwner.TempValues.Remove(FWUpdaterVersionKey);

			this.WizardOwner.TempValues.Add(FWUpdaterVersionKey, m_FWUpdaterVersion);

			this.WizardOwner.ChangeState(new WSFWUpdateReadme());

		}
		#endregion

		#region Internal implementation zip 

		private bool ExtractMetaData() 
		{ 
			// The metadata entry must exist and be at most 5242880 bytes (5 MiB) uncompressed
			// before it is parsed.
			ZipEntry ze = m_ZipFile.GetEntry(m_strMetaDataFileName); 
			if (ze == null)
			{
				ShowError01();
				return false;
			}
			if (ze.Size > 5242880)
			{
				ShowError01();
				return false;
			}

			Stream stream;
			try
			{
				stream = m_ZipFile.GetInputStream(ze);
			}
			catch
			{
				Trace.WriteLine("0098");
				Trace.Flush();
				ShowError01();
				return false;
			}
			XmlDataDocument doc = new XmlDataDocument();
			// With XmlResolver set to null, Load resolves no external resources that the document
			// references.
			doc.XmlResolver = null;

			// Every attribute and element read here is required. A missing one makes GetNamedItem
			// or SelectSingleNode return null, the following access throws, and the catch turns
			// that into the invalid-file dialog. The expected shape is a root with Checksum and
			// DeviceType attributes and the child elements Readme, Firmware_Updater, Firmware and
			// NBM_TS.
			try
			{
				doc.Load(stream);
				XmlNode xmlnode = doc.DocumentElement.Attributes.GetNamedItem("Checksum");
				m_strChecksum = xmlnode.Value.Trim();
				xmlnode = doc.DocumentElement.Attributes.GetNamedItem("DeviceType");
				m_strDeviceType = xmlnode.Value.Trim();

				xmlnode = doc.DocumentElement.SelectSingleNode("./Readme");
				XmlNode filename = xmlnode.Attributes.GetNamedItem("Filename");
				m_strReadmeFilename = filename.Value.Trim();

				xmlnode = doc.DocumentElement.SelectSingleNode("./Firmware_Updater");
				filename = xmlnode.Attributes.GetNamedItem("Filename1");
				m_strFWUpdaterFilename1 = filename.Value.Trim();
				filename = xmlnode.Attributes.GetNamedItem("Filename2");
				m_strFWUpdaterFilename2 = filename.Value.Trim();
				filename = xmlnode.Attributes.GetNamedItem("Version");
				string version = filename.Value.Trim();
				// An empty Version becomes 0.0.0.0. A non-empty one must parse as a Version such
				// as "1.4.2", or the catch rejects the package.
				if (version != string.Empty)
				{
					m_FWUpdaterVersion = new Version(version);
				}
				else
				{
					m_FWUpdaterVersion = new Version(0,0,0,0);
				}

				xmlnode = doc.DocumentElement.SelectSingleNode("./Firmware");
				filename = xmlnode.Attributes.GetNamedItem("Filename");
				m_strFirmwareFilename = filename.Value.Trim();

				// Requirements
				xmlnode = doc.DocumentElement.SelectSingleNode("./NBM_TS");
				XmlNode node = xmlnode.Attributes.GetNamedItem("MinVersion");
				// MinVersion has no empty fallback: it must parse, or the package is rejected.
				m_MinVersion = new Version(node.Value.Trim());
			}
			catch (Exception ex)
			{
				Trace.WriteLine("0097"+"\t"+ex.GetType().ToString());
				Trace.Flush();
				ShowError01();
				return false;
			}

			return true; 
		} 

		/// <summary>
		/// The common response to every invalid-package case: one invalid-file dialog, then focus
		/// back on the path box.
		/// </summary>
		private void ShowError01()
		{
			OKBox.ShowDialog(this.WizardOwner, CDictionary.GetDictionaryEntry("FileNotValidText"),
							CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.ExMark);
			this.textBoxFile.Focus();
		}

		private bool ExtractReadme()
		{ 
			ZipEntry ze = m_ZipFile.GetEntry(m_strReadmeFilename);
			if (ze == null)
			{
				ShowError01();
				return false;
			}
			// The limit for readme and firmware entries is 5 MiB, and the same size presets the
			// memory stream's capacity.
			int nSize = (Int32)ze.Size;
			if (nSize > 5242880)
			{
				ShowError01();
				return false;
			}
			try
			{
				Stream stream = m_ZipFile.GetInputStream(ze);
				m_msReadme = new MemoryStream(nSize);

				byte[] buffer = new byte[4096];
				int k;
				// Copies in 4096-byte chunks until Read returns 0; the final pass writes zero
				// bytes, which changes nothing.
				do
				{
					// Read a chunk.
					k = stream.Read(buffer, 0, buffer.Length);
					// Write a chunk.
					m_msReadme.Write(buffer, 0, k);
				}
				while (k > 0);

				// Rewound so that the checksum and later readers start at the first byte.
				m_msReadme.Seek(0, System.IO.SeekOrigin.Begin);
			}
			catch
			{
				Trace.WriteLine("0100");
				Trace.Flush();
				ShowError01();
				return false;
			}

			return true; 
		} 

		private bool ExtractFWUpdater()
		{ 
			// Once Filename1 is set, both bootloader images must be present, each at most 1048576
			// bytes (1 MiB).
			ZipEntry ze1 = m_ZipFile.GetEntry(m_strFWUpdaterFilename1);
			ZipEntry ze2 = m_ZipFile.GetEntry(m_strFWUpdaterFilename2);
			if ((ze1 == null) || (ze2 == null))
			{
				ShowError01();
				return false;
			}
			int nSize1 = (Int32)ze1.Size;
			int nSize2 = (Int32)ze2.Size;
			if ((nSize1 > 1048576) || (nSize2 > 1048576))
			{
				ShowError01();
				return false;
			}
			try
			{
				Stream stream = m_ZipFile.GetInputStream(ze1);
				m_msFWUpdater1 = new MemoryStream(nSize1);

				byte[] buffer = new byte[4096];
				int k;
				do
				{
					// Read a chunk.
					k = stream.Read(buffer, 0, buffer.Length);
					// Write a chunk.
					m_msFWUpdater1.Write(buffer, 0, k);
				}
				while (k > 0);

				m_msFWUpdater1.Seek(0, System.IO.SeekOrigin.Begin);

				// The second image reuses the same buffer and the same copy loop.
				stream = m_ZipFile.GetInputStream(ze2);
				m_msFWUpdater2 = new MemoryStream(nSize2);

				do
				{
					// Read a chunk.
					k = stream.Read(buffer, 0, buffer.Length);
					// Write a chunk.
					m_msFWUpdater2.Write(buffer, 0, k);
				}
				while (k > 0);

				m_msFWUpdater2.Seek(0, System.IO.SeekOrigin.Begin);
			}
			catch
			{
				Trace.WriteLine("0101");
				Trace.Flush();
				ShowError01();
				return false;
			}

			return true; 
		} 


		/// <summary>
		/// Same pattern as ExtractReadme, applied to the firmware image, with its own trace code on
		/// failure.
		/// </summary>
		private bool ExtractFirmware()
		{ 
			ZipEntry ze = m_ZipFile.GetEntry(m_strFirmwareFilename);
			if (ze == null)
			{
				ShowError01();
				return false;
			}
			int nSize = (Int32)ze.Size;
			if (nSize > 5242880)
			{
				ShowError01();
				return false;
			}
			try
			{
				Stream stream = m_ZipFile.GetInputStream(ze);
				m_msFirmware = new MemoryStream(nSize);

				byte[] buffer = new byte[4096];
				int k;
				do
				{
					// Read a chunk.
					k = stream.Read(buffer, 0, buffer.Length);
					// Write a chunk.
					m_msFirmware.Write(buffer, 0, k);
				}
				while (k > 0);

				m_msFirmware.Seek(0, System.IO.SeekOrigin.Begin);
			}
			catch
			{
				Trace.WriteLine("0099");
				Trace.Flush();
				ShowError01();
				return false;
			}

			return true; 
		} 

		#endregion

		// ---------------------------------------------------------------------------------------------
		#region Event handler

		private void buttonSelectFile_Click(object sender, EventArgs e)
		{
			// Only a confirmed dialog changes the path. Setting Text raises TextChanged, which
			// updates Next.
			if (this.openFileDialog.ShowDialog() == DialogResult.OK)
			{
				this.textBoxFile.Text = this.openFileDialog.FileName;
				this.textBoxFile.Enabled = true;
			}
		}

		private void textBoxFile_TextChanged(object sender, EventArgs e)
		{
			this.EnDisableButtonNext();
		}
		#endregion

		// ---------------------------------------------------------------------------------------------
		#region Component Designer generated code

		private System.ComponentModel.IContainer components = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Designer layout: the label, a path box limited to 1000 characters and the browse button,
		/// all placed on the base class's panelMain.
		/// </summary>
		private void InitializeComponent()
		{
			this.labelWSFWUpdateFile = new System.Windows.Forms.Label();
			this.textBoxFile = new System.Windows.Forms.TextBox();
			this.buttonSelectFile = new DevComponents.DotNetBar.ButtonX();
			this.openFileDialog = new System.Windows.Forms.OpenFileDialog();
			this.panelMain.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelMain
			// 
			this.panelMain.Controls.Add(this.buttonSelectFile);
			this.panelMain.Controls.Add(this.textBoxFile);
			this.panelMain.Controls.Add(this.labelWSFWUpdateFile);
			// 
			// labelWSFWUpdateFile
			// 
			this.labelWSFWUpdateFile.AutoSize = true;
			this.labelWSFWUpdateFile.Location = new System.Drawing.Point(18, 15);
			this.labelWSFWUpdateFile.Name = "labelWSFWUpdateFile";
			this.labelWSFWUpdateFile.Size = new System.Drawing.Size(115, 13);
			this.labelWSFWUpdateFile.TabIndex = 0;
			this.labelWSFWUpdateFile.Text = "labelWSFWUpdateFile";
			// 
			// textBoxFile
			// 
			this.textBoxFile.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxFile.Location = new System.Drawing.Point(21, 31);
			this.textBoxFile.MaxLength = 1000;
			this.textBoxFile.Name = "textBoxFile";
			this.textBoxFile.Size = new System.Drawing.Size(412, 20);
			this.textBoxFile.TabIndex = 1;
			this.textBoxFile.TextChanged += new System.EventHandler(this.textBoxFile_TextChanged);
			// 
			// buttonSelectFile
			// 
			this.buttonSelectFile.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonSelectFile.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.buttonSelectFile.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonSelectFile.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
			this.buttonSelectFile.Location = new System.Drawing.Point(439, 28);
			this.buttonSelectFile.Name = "buttonSelectFile";
			this.buttonSelectFile.Size = new System.Drawing.Size(90, 23);
			this.buttonSelectFile.TabIndex = 2;
			this.buttonSelectFile.Text = "...";
			this.buttonSelectFile.Click += new System.EventHandler(this.buttonSelectFile_Click);
			// 
			// WSFWUpdateSelectFile
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.Name = "WSFWUpdateSelectFile";
			this.panelMain.ResumeLayout(false);
			this.panelMain.PerformLayout();
			this.ResumeLayout(false);
		}

		private System.Windows.Forms.Label labelWSFWUpdateFile;
		private DevComponents.DotNetBar.ButtonX buttonSelectFile;
		private System.Windows.Forms.TextBox textBoxFile;
		private System.Windows.Forms.OpenFileDialog openFileDialog;

		#endregion

	}

}
