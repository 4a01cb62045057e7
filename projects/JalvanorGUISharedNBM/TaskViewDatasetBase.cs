/*
 * Base for task views showing one dataset. It shrinks the inherited white panel to the 23-pixel
 * message line and adds a hidden header panel below it with five labels: date and time, meter,
 * probe, frequency correction and location. DatasetToDisplayChanged keeps the dataset and fills
 * the header texts. On load outside the designer, a view assigns its texts and subscribes to date,
 * time, GPS format and GPS height changes, each of which refills the header from the kept dataset.
 * Derived views show the header through DatasetHeaderVisible.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Base of the task views that show one dataset (values, graph, info, general). The container
	/// hands the dataset to show through DatasetToDisplayChanged; the base shows its header
	/// (date, time, meter, probe, frequency, coordinates) above the view's own content.
	/// </summary>
	public class TaskViewDatasetBase : TaskViewBase
	{
		#region Members

		/// <summary>
		/// Read by HandleHeaderFormatChanged to refill the header; while null, format changes do
		/// nothing.
		/// </summary>
		protected CDataset m_DatasetToDisplay;

		private Panel panelDSHeader;
		private Label labelDSHeaderDate;
		private Label labelDSHeaderDevice;
		private Label labelDSHeaderProbe;
		private Label labelDSHeaderFreq;
		private Label labelDSHeaderLocation;
		private Button buttonInvisible;

		#endregion

		#region Construction

		public TaskViewDatasetBase()
		{
			this.panelDSHeader = new Panel();
			this.labelDSHeaderDate = NewHeaderLabel();
			this.labelDSHeaderDevice = NewHeaderLabel();
			this.labelDSHeaderProbe = NewHeaderLabel();
			this.labelDSHeaderFreq = NewHeaderLabel();
			this.labelDSHeaderLocation = NewHeaderLabel();
			this.buttonInvisible = new Button();
			this.SuspendLayout();

			// the view's content lies below the header, so the message line only takes the top
			this.panelWhiteBG.Dock = DockStyle.None;
			// Width here is the 770 pixels set by TaskViewBase; OnLayout keeps it matching the
			// view afterwards.
			this.panelWhiteBG.Bounds = new Rectangle(0, 0, this.Width, 23);

			// Starts under the 23-pixel message line and is 117 high, so the header ends at y =
			// 140.
			this.panelDSHeader.Bounds = new Rectangle(0, 23, this.Width, 117);
			this.panelDSHeader.Visible = false;
			// Left-docked controls are laid out from the last added, so this reversed order puts
			// Date leftmost, then Device, Probe, Freq and Location.
			this.panelDSHeader.Controls.AddRange(new Control[] { labelDSHeaderLocation, labelDSHeaderFreq, labelDSHeaderProbe, labelDSHeaderDevice, labelDSHeaderDate });

			// takes the focus from the text boxes, so that their changes are taken over
			this.buttonInvisible.Bounds = new Rectangle(-10, -10, 1, 1);
			this.buttonInvisible.TabStop = false;

			this.AutoScroll = true;
			this.Controls.Add(this.panelDSHeader);
			this.Controls.Add(this.buttonInvisible);
			this.ResumeLayout(false);
		}

		// message line and header span the width (anchoring doesn't follow while they are hidden)
		protected override void OnLayout(LayoutEventArgs e)
		{
			// ClientSize excludes an AutoScroll scroll bar, so the panels don't extend under it.
			this.panelWhiteBG.Width = this.ClientSize.Width;
			this.panelDSHeader.Width = this.ClientSize.Width;
			base.OnLayout(e);
		}

		private static Label NewHeaderLabel()
		{
			Label label = new Label();
			// Fixed 170-pixel columns; the 20-pixel left padding separates their texts.
			label.Dock = DockStyle.Left;
			label.Width = 170;
			label.Padding = new Padding(20, 0, 0, 0);
			return label;
		}

		#endregion

		#region Methods to override

		/// <summary>must return a control to be displayed in the application's dock window "view options"</summary>
		public virtual UserControl DockWindowViewOptionsContent
		{
			get { return null; }
		}

		/// <summary>is invoked when the dataset to be displayed was changed (null: none)</summary>
		public virtual void DatasetToDisplayChanged(CDataset Dataset)
		{
			// Stored even when null, so later format changes don't refill from an earlier dataset;
			// the labels keep their last texts.
			m_DatasetToDisplay = Dataset;
			if (Dataset != null)
				FillDatasetHeader(Dataset.DatasetHeader);
		}

		protected virtual void AssignMultilingualTexts()
		{
		}

		protected virtual void RegisterToEvents()
		{
			// All four events lead to the same refill, because the header texts hold dates, times,
			// coordinates and altitude in the current formats.
			CSharedObjects.DateFormatChanged += new DateFormatChangedDelegate(HandleHeaderFormatChanged);
			CSharedObjects.TimeFormatChanged += new TimeFormatChangedDelegate(HandleHeaderFormatChanged);
			CSharedObjects.GPSFormatChanged += new GPSFormatChangedDelegate(HandleHeaderFormatChanged);
			CSharedObjects.GPSHeightChanged += new GPSHeightChangedDelegate(HandleHeaderFormatChanged);
		}

		protected override void OnLoad(EventArgs e)
		{
			if (!DesignMode)
			{
				// In the designer the static member objects are not defined
				AssignMultilingualTexts();
				RegisterToEvents();
			}
			base.OnLoad(e);
		}

		#endregion

		#region Dataset header

		public bool DatasetHeaderVisible
		{
			get { return this.panelDSHeader.Visible; }
			set { this.panelDSHeader.Visible = value; }
		}

		protected void UpdateHeaderDateTime(DateTime StoringDateTime)
		{
			// Builds caption and value lines for date, then a blank line, then caption and value
			// for time; the formats are read again at each call.
			this.labelDSHeaderDate.Text = CDictionary.GetDictionaryEntry("labelDSHeaderDate") + "\n" +
				StoringDateTime.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo) + "\n\n" +
				CDictionary.GetDictionaryEntry("labelDSHeaderTime") + "\n" +
				StoringDateTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo);
		}

		private void FillDatasetHeader(CDatasetHeader Header)
		{
			// Model and serial captions end with a space and the due-date caption with a line
			// break, so each value follows directly.
			string strModel = CDictionary.GetDictionaryEntry("labelDSHeaderModel") + " ";
			string strSN = CDictionary.GetDictionaryEntry("labelDSHeaderSN") + " ";
			string strCalDue = CDictionary.GetDictionaryEntry("labelDSHeaderCalDueDate") + "\n";

			UpdateHeaderDateTime(Header.StoringDateTime);
			this.labelDSHeaderDevice.Text = CDictionary.GetDictionaryEntry("labelDSHeaderDevice") + "\n" +
				strModel + Header.DeviceProductName + "\n" + strSN + Header.DeviceSerialNumber + "\n\n" +
				strCalDue + Header.DeviceCalDueDate.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo);
			this.labelDSHeaderProbe.Text = CDictionary.GetDictionaryEntry("labelDSHeaderProbe") + "\n" +
				strModel + Header.ProbeProductName + "\n" + strSN + Header.ProbeSerialNumber + "\n\n" +
				strCalDue + Header.ProbeCalDueDate.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo);

			// Otherwise the label is emptied, so no text of an earlier dataset remains.
			if (Header.IsFrequencyCorrection)
				this.labelDSHeaderFreq.Text = CDictionary.GetDictionaryEntry("labelDSHeaderFreqCorr") + "\n" +
					CDictionary.GetDictionaryEntry("labelDSHeaderFreq") + " " + CSharedObjects.FreqToVariableTriadString(Header.Frequency);
			else
				this.labelDSHeaderFreq.Text = string.Empty;

			if (Header.HasGPS)
			{
				string strLocation = CDictionary.GetDictionaryEntry("labelDSHeaderLocation") + "\n" +
					CDictionary.GetDictionaryEntry("labelDSHeaderLatitude") + " " + CSharedObjects.LatitudeValueToString(Header.GPSLatitude, CApplicationSettings.GPSFormat) + "\n" +
					CDictionary.GetDictionaryEntry("labelDSHeaderLongitude") + " " + CSharedObjects.LongitudeValueToString(Header.GPSLongitude, CApplicationSettings.GPSFormat);
				// Altitude is added only when valid; its caption comes after the value.
				if (Header.HasValidGPSAltitude)
					strLocation += "\n" + CSharedObjects.GPSAltitudeToString(Header.GPSAltitude, CApplicationSettings.GPSAltitudeUnit) + CDictionary.GetDictionaryEntry("labelDSHeaderAltitude");
				this.labelDSHeaderLocation.Text = strLocation;
			}
			else
				this.labelDSHeaderLocation.Text = string.Empty;
		}

		/// <summary>
		/// One handler serves all four delegates, which each pass EventArgs.
		/// </summary>
		private void HandleHeaderFormatChanged(EventArgs e)
		{
			if (m_DatasetToDisplay != null)
				FillDatasetHeader(m_DatasetToDisplay.DatasetHeader);
		}

		#endregion

		protected void GiveFocusToInvisibleButton()
		{
			// The 1x1 button lies outside the visible area at (-10, -10); focusing it makes a text
			// box lose focus so its change is taken over. Call it before reading their values.
			this.buttonInvisible.Focus();
		}
	}
}
