/*
 * Fetches a screenshot from the connected device, shows it at a chosen zoom and lets the user save
 * it as a file. On activation the page locks the command queue under its group id, subscribes to
 * the disconnect event and sends a remote-off command. When that command succeeds, the first
 * screenshot request goes out. Each screenshot response replaces the picture, and in cyclic mode
 * it re-arms a timer that sends the next request. Cancel sends a remote-on command, and only its
 * success unlocks the queue and leaves the page. Three failed remote commands in a row disconnect
 * the device instead.
 */
#region Using

using System;
using System.Drawing;
using System.Windows.Forms;
using DevComponents.DotNetBar;

using Jalvanor.DeviceCommunication;
using Jalvanor.DeviceCommunication.NBM;

using Jalvanor.Constants.NBM;

#endregion

namespace Jalvanor.NBM_TS
{
	public class WSBmpDownloadGetBmp : WizardStateBase
	{
		System.ComponentModel.IContainer components;
		private PictureBox pictureBox;
		private ButtonX buttonWSBmpDownloadGet;
		private SaveFileDialog saveFileDialog;
		CGetScreenshotCmd m_ScreenCmd;
		/// <summary>
		/// Set when a screenshot command is enqueued and cleared when its response arrives, so
		/// unticking the cyclic box lets a pending request finish before the controls are restored.
		/// </summary>
		bool m_fScreenCmdSent = false;

        /// <summary>
        /// Placeholders shown when no bitmap comes back; they are compared by reference to tell
        /// them apart from real screenshots, and they are never disposed.
        /// </summary>
        Image m_EmptyImage550 = Jalvanor.Properties.Resources.EmptyDownloadImage;   
		Image m_EmptyImage520 = Jalvanor.Properties.Resources.EmptyDownloadImage520;   


		/// <summary>
		/// Command group id
		/// </summary>
		int m_nCmdGroupID = 84631;
		/// <summary>
		/// Counts failed responses in the current remote-off or remote-on sequence and is reset to
		/// 0 before each sequence starts.
		/// </summary>
		int m_nRemoteRetries = 0;
		#region Constructor
		public WSBmpDownloadGetBmp()
		{
			InitializeComponent();
		
			// Button handling
			ButtonBackEnabled = false;
			ButtonBackVisible = false;

			// Built once so that the same handler is added in BecomeActive and removed in _Close.
			disconn = new DisconnectedDelegate(OnDisconnected);

			m_ScreenCmd = new CGetScreenshotCmd();
			// One command object is reused for every screenshot request, by button, checkbox and
			// timer alike.
			m_ScreenCmd.ResponseHandler = HandleGetScreenShot;

			saveFileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);

			// Each value is a float factor that the zoom handler multiplies with m_PictBoxOrgSize.
			comboboxZoom.DataSource = new CValueDisplayPair[] {
					new CValueDisplayPair(1.0f, "100 %"),
					new CValueDisplayPair(1.25f, "125 %"),
					new CValueDisplayPair(1.5f, "150 %"),
					new CValueDisplayPair(1.75f, "175 %"),
					new CValueDisplayPair(2.0f, "200 %"),
					new CValueDisplayPair(2.25f, "225 %"),
					new CValueDisplayPair(2.5f, "250 %"),
					new CValueDisplayPair(2.75f, "275 %"),
					new CValueDisplayPair(3.0f, "300 %")};
		}

		#endregion

		#region Overrides

		/// <summary>	
		/// Assign all multilingual texts.
		/// </summary>
		protected override void AssignMultilingualTexts()
		{
			base.AssignMultilingualTexts();
			HeaderText1 = CDictionary.GetDictionaryEntry("WSBmpDownloadGetBmpHeader1");
			HeaderText2 = CDictionary.GetDictionaryEntry("WSBmpDownloadGetBmpHeader2");
			ButtonNextText = CDictionary.GetDictionaryEntry("buttonWSBmpDownloadSave");

			buttonWSBmpDownloadGet.Text = CDictionary.GetDictionaryEntry(buttonWSBmpDownloadGet.Name);

            ButtonCancelText = CDictionary.GetDictionaryEntry("buttonWSBmpDownloadClose");

			checkBoxWSBmpDownloadCyclic.Text = CDictionary.GetDictionaryEntry(checkBoxWSBmpDownloadCyclic.Name);
		}

		private void SetRemoteOFF()
		{
			CSetRemoteCmd cmd = new CSetRemoteCmd();

			cmd.RemoteState = teNBM.OFF;
			cmd.ResponseHandler = HandleSetRemoteOFF;

			// Enqueued under the command group that BecomeActive locked.
			CSharedObjects.CommManager.EnqueueCmd(m_nCmdGroupID, cmd);
		}
		private void SetRemoteON()
		{
			CSetRemoteCmd cmd = new CSetRemoteCmd();

			// ON_FREEZE is the state restored when the page is left through Cancel.
			cmd.RemoteState = teNBM.ON_FREEZE; 
			cmd.ResponseHandler = HandleSetRemoteON;

			CSharedObjects.CommManager.EnqueueCmd(m_nCmdGroupID, cmd);
		}

		/// <summary>
		/// Also true for a 510 device and picks which placeholder is shown.
		/// </summary>
		bool m_fConnectedDeviceIs520;

		/// <summary>
		/// Sizes captured on each activation; ModifyWizardSize grows the wizard relative to these
		/// originals.
		/// </summary>
		Size m_WizardOrgSize;
		Size m_PanelMainOrgSize;
		Size m_PictBoxOrgSize;
		/// <summary>
		/// Things to do when this state gets the active one.
		/// </summary>
		public override void BecomeActive()
		{
			comboboxZoom.SelectedValue = 1.0f;

			// Every control stays disabled until the remote-off command and the first screenshot
			// have completed.
			buttonWSBmpDownloadGet.Enabled = false;

			ButtonNextEnabled = false;
			ButtonCancelEnabled = false;
			checkBoxWSBmpDownloadCyclic.Enabled = false;

			Application.DoEvents();

			m_WizardOrgSize = base.WizardOwner.Size;
			m_PanelMainOrgSize = panelMain.Size;

			if (!(CSharedObjects.CommManager.IsConnected))
			{
				WizardOwner.ChangeState(null);
				return;
			}

			// AutoSize lets the box take the placeholder's natural size, which is stored as the
			// 100 % size; StretchImage then scales later images and zoom steps to the box.
			pictureBox.SizeMode = PictureBoxSizeMode.AutoSize;
			if (CSharedObjects.ConnectedDeviceIs520 || CSharedObjects.ConnectedDeviceIs510)
			{
				m_fConnectedDeviceIs520 = true;
				pictureBox.BorderStyle = BorderStyle.FixedSingle;
				pictureBox.Image = m_EmptyImage520;
			}
			else
			{
				m_fConnectedDeviceIs520 = false;
				pictureBox.BorderStyle = BorderStyle.None;
				pictureBox.Image = m_EmptyImage550;
			}
			ModifyWizardSize();
			m_PictBoxOrgSize = pictureBox.Size;
			pictureBox.SizeMode = PictureBoxSizeMode.StretchImage;
			pictureBox.Size = m_PictBoxOrgSize;
			// If the group cannot be locked, the page leaves before subscribing or sending
			// anything.
			if (!(CSharedObjects.CommManager.LockCmdQueue(m_nCmdGroupID)))
			{
				WizardOwner.ChangeState(null);
				return; // Sollte nie vorkommen
			}
			CSharedObjects.CommManager.Disconnected += new DisconnectedDelegate(this.disconn);

			m_nRemoteRetries = 0;
			SetRemoteOFF();
		}

		void ModifyWizardSize()
		{
			// Grows the wizard by however far the picture's right or bottom edge, plus a 10 px
			// margin, passes the original panel size. Otherwise the original size is restored. For
			// example, Y=29 and height 300 give 339; a 250 px panel then adds 89 to the original
			// wizard height.
			int delta = pictureBox.Height + pictureBox.Location.Y + 10;
			delta -= m_PanelMainOrgSize.Height;
			if (delta > 0)
			{
				base.WizardOwner.Height = m_WizardOrgSize.Height + delta;
			}
			else
			{
				base.WizardOwner.Height = m_WizardOrgSize.Height;
			}

			delta = pictureBox.Width + pictureBox.Location.X + 10;
			delta -= m_PanelMainOrgSize.Width;
			if (delta > 0)
			{
				base.WizardOwner.Width = m_WizardOrgSize.Width + delta;
			}
			else
			{
				base.WizardOwner.Width = m_WizardOrgSize.Width;
			}
		}
		/// <summary>
		/// Will be called if the close button is pressed.
		/// </summary>
		public override bool OnWizardClosing()
		{
			// Closing the window while Cancel is enabled runs the cancel path; the close is
			// allowed in every case.
			if (ButtonCancelEnabled)
			{
				ButtonCancelPerformClick();
			}
         
			return true;
		}
    
		protected override void OnCancelClicked()
		{
         // Disabled so that a later close or click cannot start a second remote-on sequence.
         ButtonCancelEnabled = false;
			m_nRemoteRetries = 0;
			SetRemoteON();
		}

		protected override void OnNextClicked()
		{		
			if (pictureBox.Image !=null)
			{
				try
				{
					// Any exception from the dialog or the save is traced and shown to the user
					// instead of propagating.
					if (saveFileDialog.ShowDialog() == DialogResult.OK)
						pictureBox.Image.Save(saveFileDialog.FileName);
				}
				catch (System.Exception execption)
				{
					System.Diagnostics.Trace.WriteLine("0134\t" + execption.GetType().ToString()); //UAC

					System.Diagnostics.Trace.Flush(); 
					OKBox.ShowDialog(this.WizardOwner, execption.Message, CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Blocked);
				}
			}
		}
		private void _Close()
		{
			// Unsubscribes before leaving so a later disconnect does not call back into this page.
			CSharedObjects.CommManager.Disconnected -= new DisconnectedDelegate(this.disconn);
			WizardOwner.ChangeState(null);
		}	
	
		DisconnectedDelegate disconn;
		private void OnDisconnected(CCommunicationManager sender, EventArgs e)
		{
			_Close();
		}
		#endregion Overrides

		#region Handling
		private void HandleSetRemoteON(CResponse Resp)
		{
         // Error code 0 counts as success; only then is the queue unlocked and the page left.
         if (((CErrorCodeResp)Resp).ErrorCode == 0)
         {
				CSharedObjects.CommManager.UnlockCmdQueue(m_nCmdGroupID);

				_Close();
         }
         else
         {
				// The first attempt plus two retries makes three failures at most before
				// disconnecting.
				m_nRemoteRetries++;
				if (m_nRemoteRetries < 3)
				{
					SetRemoteON();
					return;
				}
				System.Diagnostics.Trace.WriteLine("0136");
				System.Diagnostics.Trace.Flush(); 
				CSharedObjects.CommManager.Disconnect();
			}
		}
		private void HandleSetRemoteOFF(CResponse Resp)
		{
			if (((CErrorCodeResp)Resp).ErrorCode == 0)
			{
				System.Threading.Thread.Sleep(200); // wird benötigt wenn analyzer 800A programmiert werden soll (Anz. -2, GV-RU 2, GV-RA 2, GV-TU 2, GV-TA 5); Zeit sollte so klein wie möglich gehalten werden, da sonst das Cmd. GetScreenshot nicht genügend Zeit hat um ein Bild zurück zu liefern
				// Issues the first screenshot request through the Get button's click path.
				buttonWSBmpDownloadGet.PerformClick();
			}
         else
         {
				m_nRemoteRetries++;
				if (m_nRemoteRetries < 3)
				{
					SetRemoteOFF();
					return;
				}
				System.Diagnostics.Trace.WriteLine("0135");
				System.Diagnostics.Trace.Flush(); 
				CSharedObjects.CommManager.Disconnect();
			}
		}

		void HandleGetScreenShot(CResponse Resp)
		{
			m_fScreenCmdSent = false;
			CScreenshotResp StatusResp = (CScreenshotResp)Resp;
			// The previous image is kept so it can be disposed after being replaced.
			Image oldImage = pictureBox.Image;
			if (StatusResp.BitmapStream != null)
			{
				pictureBox.Image = Image.FromStream(StatusResp.BitmapStream);
				// Save stays disabled in cyclic mode because the picture keeps changing.
				ButtonNextEnabled = !(checkBoxWSBmpDownloadCyclic.Checked);
			}
			else
			{
				if (m_fConnectedDeviceIs520)
				{
					pictureBox.Image = m_EmptyImage520;
				}
				else
				{
					pictureBox.Image = m_EmptyImage550;
				}
			}
			// Only real screenshots are disposed; the placeholders are shared and reused.
			if (oldImage != null && oldImage != m_EmptyImage520 && oldImage != m_EmptyImage550)
				oldImage.Dispose();
			// In cyclic mode the controls stay disabled and the timer schedules the next request.
			if (checkBoxWSBmpDownloadCyclic.Checked)
			{
				timerCyclic.Enabled = true;
				return;
			}
			checkBoxWSBmpDownloadCyclic.Enabled = true;
			buttonWSBmpDownloadGet.Enabled = true;
			ButtonCancelEnabled = true;
		}
		#endregion Handling

		#region Events
		private void buttonWSBmpDownloadGet_Click(object sender, EventArgs e)
		{
			// Controls stay disabled while the request is in flight; HandleGetScreenShot
			// re-enables them.
			buttonWSBmpDownloadGet.Enabled = false;
			ButtonNextEnabled = false;
			ButtonCancelEnabled = false;
			checkBoxWSBmpDownloadCyclic.Enabled = false;
			if (CSharedObjects.CommManager.IsConnected)
			{
				m_fScreenCmdSent = true;
				CSharedObjects.CommManager.EnqueueCmd(m_nCmdGroupID, m_ScreenCmd);
			}
			else 
			{
				_Close();
			}
		}
		private void checkBoxWSBmpDownloadCyclic_CheckedChanged(object sender, EventArgs e)
		{
			// Ticking the box sends a request at once; the response handler then keeps the cycle
			// going.
			if (checkBoxWSBmpDownloadCyclic.Checked)
			{
				buttonWSBmpDownloadGet.Enabled = false;
				ButtonNextEnabled = false;
				ButtonCancelEnabled = false;
				if (CSharedObjects.CommManager.IsConnected)
				{
					m_fScreenCmdSent = true;
					CSharedObjects.CommManager.EnqueueCmd(m_nCmdGroupID, m_ScreenCmd);
				}
				else 
				{
					_Close();
				}
			}
			else
			{
				// If a request is still pending, its response handler restores the controls when
				// it sees the box unticked.
				if (!m_fScreenCmdSent) // letztes Kommando abgeben bevor zyklischer Versand deaktiviert wird
				{
					timerCyclic.Enabled = false;
					buttonWSBmpDownloadGet.Enabled = true;
					ButtonCancelEnabled = true;
					ButtonNextEnabled = ((pictureBox.Image != m_EmptyImage550) && (pictureBox.Image != m_EmptyImage520));
				}
			}
		}
		private void timerCyclic_Tick(object sender, EventArgs e)
		{
			// The timer fires once per cycle and is re-armed only by a response, so requests never
			// overlap.
			timerCyclic.Enabled = false;
			if (CSharedObjects.CommManager.IsConnected)
			{
				m_fScreenCmdSent = true;
				CSharedObjects.CommManager.EnqueueCmd(m_nCmdGroupID, m_ScreenCmd);
			}
			else 
			{
				// In case of connection error close the wizard dialog.
				_Close();
			}
		}	

		private void comboboxZoom_SelectedComboboxItemChanged(object sender, EventArgs e)
		{
			// For example, an original size of 200x100 at 1.25 becomes 250x125; the cast to int
			// truncates fractions.
			float zoomFactor = (float)comboboxZoom.SelectedValue;
			pictureBox.Size = new Size((int)(zoomFactor * m_PictBoxOrgSize.Width),
				(int)(zoomFactor * m_PictBoxOrgSize.Height));
			ModifyWizardSize();
		}
		#endregion Events

		#region Component
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}
        private CheckBox checkBoxWSBmpDownloadCyclic;
        private System.Windows.Forms.Timer timerCyclic;
        private Combobox comboboxZoom;

		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            this.pictureBox = new System.Windows.Forms.PictureBox();
            this.buttonWSBmpDownloadGet = new DevComponents.DotNetBar.ButtonX();
            this.saveFileDialog = new System.Windows.Forms.SaveFileDialog();
            this.checkBoxWSBmpDownloadCyclic = new System.Windows.Forms.CheckBox();
            this.timerCyclic = new System.Windows.Forms.Timer(this.components);
            this.comboboxZoom = new Jalvanor.NBM_TS.Combobox();
            this.panelMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
            this.SuspendLayout();
            // 
            // panelMain
            // 
            this.panelMain.Controls.Add(this.comboboxZoom);
            this.panelMain.Controls.Add(this.pictureBox);
            this.panelMain.Controls.Add(this.checkBoxWSBmpDownloadCyclic);
            this.panelMain.Controls.Add(this.buttonWSBmpDownloadGet);
            // 
            // pictureBox
            // 
            this.pictureBox.Location = new System.Drawing.Point(190, 29);
            this.pictureBox.Name = "pictureBox";
            this.pictureBox.Size = new System.Drawing.Size(127, 80);
            this.pictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pictureBox.TabIndex = 0;
            this.pictureBox.TabStop = false;
            // 
            // buttonWSBmpDownloadGet
            // 
            this.buttonWSBmpDownloadGet.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonWSBmpDownloadGet.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonWSBmpDownloadGet.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.buttonWSBmpDownloadGet.Location = new System.Drawing.Point(18, 15);
            this.buttonWSBmpDownloadGet.Name = "buttonWSBmpDownloadGet";
            this.buttonWSBmpDownloadGet.Size = new System.Drawing.Size(93, 23);
            this.buttonWSBmpDownloadGet.TabIndex = 1;
            this.buttonWSBmpDownloadGet.Text = "buttonGet";
            this.buttonWSBmpDownloadGet.Click += new System.EventHandler(this.buttonWSBmpDownloadGet_Click);
            // 
            // saveFileDialog
            // 
            this.saveFileDialog.Filter = "*.bmp|*.bmp";
            // 
            // checkBoxWSBmpDownloadCyclic
            // 
            this.checkBoxWSBmpDownloadCyclic.AutoSize = true;
            this.checkBoxWSBmpDownloadCyclic.Location = new System.Drawing.Point(18, 44);
            this.checkBoxWSBmpDownloadCyclic.Name = "checkBoxWSBmpDownloadCyclic";
            this.checkBoxWSBmpDownloadCyclic.Size = new System.Drawing.Size(189, 17);
            this.checkBoxWSBmpDownloadCyclic.TabIndex = 2;
            this.checkBoxWSBmpDownloadCyclic.Text = "checkBoxWSBmpDownloadCyclic";
            this.checkBoxWSBmpDownloadCyclic.UseVisualStyleBackColor = true;
            this.checkBoxWSBmpDownloadCyclic.CheckedChanged += new System.EventHandler(this.checkBoxWSBmpDownloadCyclic_CheckedChanged);
            // 
            // timerCyclic
            // 
            this.timerCyclic.Interval = 2200;
            this.timerCyclic.Tick += new System.EventHandler(this.timerCyclic_Tick);
            // 
            // comboboxZoom
            // 
            this.comboboxZoom.BorderBottom = false;
            this.comboboxZoom.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxZoom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.comboboxZoom.Location = new System.Drawing.Point(18, 86);
            this.comboboxZoom.Name = "comboboxZoom";
            this.comboboxZoom.SelectedValue = null;
            this.comboboxZoom.Size = new System.Drawing.Size(93, 16);
            this.comboboxZoom.TabIndex = 3;
            this.comboboxZoom.SelectedComboboxItemChanged += new Jalvanor.NBM_TS.SelectedComboboxItemChangedDelegate(this.comboboxZoom_SelectedComboboxItemChanged);
            // 
            // WSBmpDownloadGetBmp
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Name = "WSBmpDownloadGetBmp";
            this.panelMain.ResumeLayout(false);
            this.panelMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion Component


	}
}
