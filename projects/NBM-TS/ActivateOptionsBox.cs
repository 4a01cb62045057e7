/*
 * A modal dialog that reads the device's option list one entry at a time through the shared
 * communication manager, and lets the user activate an option with a four-part code or deactivate
 * it. ShowDialogStatic reuses one static instance, resets the 64-slot check-box array and the
 * index, hooks the Disconnected event, and enqueues the first get-option command. Each response
 * stores one option and requests the next index until a NOT_DEFINED state ends the chain; only
 * then are the check-boxes added to the panel. A LightGray background marks the selected option,
 * and the action button reads that mark back to find the option index. After an accepted
 * set-option response, the list is read again from index 0.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Jalvanor.DeviceCommunication;
using Jalvanor.DeviceCommunication.NBM;

namespace Jalvanor.NBM_TS
{
	public class ActivateOptionsBox : Office2007FormCustom
	{
		/// <summary>
		/// Created on the first ShowDialogStatic call and kept for later calls, so the dictionary
		/// texts are assigned only once.
		/// </summary>
		private static ActivateOptionsBox m_OptBox;
		/// <summary>
		/// Index of the next option to request; it grows by one per response and is reset to 0
		/// before each reread.
		/// </summary>
		private int m_nGetOptionIndex;
		/// <summary>
		/// One command object is reused for every get-option request; only its Index changes
		/// between sends.
		/// </summary>
		private CGetDeviceOptionCmd			m_GetDeviceOptionCmd;
		/// <summary>
		/// One slot per option index. HandleGetDeviceOption fills it, and FormClosed sets it to
		/// null.
		/// </summary>
		private CheckBoxWithBorders[]      m_aCheckBoxes;
		private DisconnectedDelegate        disconn;
        /// <summary>
        /// buttonDeActivate_Click compares the button text with m_strButtonActivate to choose the
        /// action, so these two captions must differ.
        /// </summary>
        private string m_strButtonActivate;
        private string m_strButtonDeactivate;
		private System.ComponentModel.IContainer components;
        private PanelWithBorders panelOptions;
        private Label labelWSAOAvailableOptions;
        private DevComponents.DotNetBar.ButtonX buttonDeActivate;
        private System.Windows.Forms.Panel panelBottom;
        private PanelWithBorders panelFill;
        private DevComponents.DotNetBar.ButtonX buttonClose;
        private System.Windows.Forms.TextBox textBoxOC1;
        private System.Windows.Forms.TextBox textBoxOC4;
        private System.Windows.Forms.TextBox textBoxOC3;
        private System.Windows.Forms.TextBox textBoxOC2;
        private Label labelWSAOOptionCode;

		public ActivateOptionsBox()
		{
			InitializeComponent();

			// create disconnected event handler for the comm-manager
			disconn = new DisconnectedDelegate(this.OnDisconnected);

			// get device option command
			m_GetDeviceOptionCmd = new CGetDeviceOptionCmd();
			// Each response goes to HandleGetDeviceOption, which sends the request for the
			// following index.
			m_GetDeviceOptionCmd.ResponseHandler = new ResponseHandlerDelegate(this.HandleGetDeviceOption);
		}

		//  +-----------------------------------------------------------------------------
		//
		//  Method:     ShowDialogStatic
		//
		/// <summary>
		/// 	check if static ActivateOptionsBox object exists; if not create it;
		///     then show ActivateOptionsBox object.
		///
		/// </summary>
		//  ------------------------------------------------------------------------------
		public static void ShowDialogStatic()
		{
			if (m_OptBox == null)
			{
				m_OptBox = new ActivateOptionsBox();
                m_OptBox.Text = CDictionary.GetDictionaryEntry("WizardActivateOptionsCaption");
                m_OptBox.labelWSAOAvailableOptions.Text = CDictionary.GetDictionaryEntry(m_OptBox.labelWSAOAvailableOptions.Name);
                m_OptBox.buttonClose.Text = CDictionary.GetDictionaryEntry(m_OptBox.buttonClose.Name);
                m_OptBox.buttonDeActivate.Text = string.Empty;
                m_OptBox.m_strButtonActivate = CDictionary.GetDictionaryEntry("buttonWSAOActivate");
                m_OptBox.m_strButtonDeactivate = CDictionary.GetDictionaryEntry("buttonWSAODeactivate");
                m_OptBox.labelWSAOOptionCode.Text = CDictionary.GetDictionaryEntry(m_OptBox.labelWSAOOptionCode.Name);
			}

            //Set up check-boxes and working controls
            m_OptBox.m_aCheckBoxes = new CheckBoxWithBorders[64];
            // A new array is needed on every call because FormClosed nulls the previous one.
            // Reading starts again at the first option.
            m_OptBox.m_nGetOptionIndex = 0;

            m_OptBox.buttonDeActivate.Text = m_OptBox.m_strButtonDeactivate;
            // Stays disabled until checkBox_Click selects an option.
            m_OptBox.buttonDeActivate.Enabled = false;

            m_OptBox.textBoxOC1.Enabled = m_OptBox.textBoxOC2.Enabled = m_OptBox.textBoxOC3.Enabled = m_OptBox.textBoxOC4.Enabled = false;

			// register device communication event handler first
			CSharedObjects.CommManager.Disconnected += m_OptBox.disconn;

            // Sends only the first request; the response handler chains the rest, so the list
            // fills in while the dialog is open.
            m_OptBox.GetDeviceOptions();
            
			// Returns when Close sets Cancel or when a disconnect sets Abort.
			m_OptBox.ShowDialog();

			// unregister device communication event handler last
			CSharedObjects.CommManager.Disconnected -= m_OptBox.disconn;
		}

		private void OnDisconnected(CCommunicationManager sender, EventArgs e)
		{
			// Setting DialogResult on a modal form closes it, so a lost connection ends
			// ShowDialog.
			this.DialogResult = DialogResult.Abort;
		}

        private void HandleGetDeviceOption(CResponse Resp)
        {
            CDeviceOptionResp Response;
            Response = (CDeviceOptionResp)Resp;

            // m_aCheckBoxes is null after the form closes, so late responses are ignored. A failed
            // parse ends the chain before the panel is filled.
            if (!Response.SuccessfullyParsed || m_aCheckBoxes == null)
            {
                return;
            }

            if (Response.State == CDeviceOptionResp.teState.NOT_DEFINED)
            {
                //End of the option list reached: populate the panel control with the collected check-boxes
                for (int counter = m_aCheckBoxes.Length - 1; counter >= 0; counter--)
                {
                    // Adding in reverse order with Dock = Top places option 0 at the top of the
                    // panel.
                    if (m_aCheckBoxes[counter] != null)
                    {
                        // Tab order follows option order.
                        m_aCheckBoxes[counter].TabIndex = counter;
                        panelOptions.Controls.Add(m_aCheckBoxes[counter]);
                    }
                }
                // Selects the first option. If the list is empty, slot 0 is null and
                // checkBox_Click returns at once.
                checkBox_Click(m_aCheckBoxes[0], EventArgs.Empty);
                return;
            }

            //Create the visual control for displaying options if there is not any, yet
            if (m_aCheckBoxes[m_nGetOptionIndex] == null)
            {
                // A box is created once per index and reused when the list is reread after a
                // set-option response.
                CheckBoxWithBorders cb = new CheckBoxWithBorders();
                cb.BackColor = System.Drawing.Color.White;
                cb.BorderBottom = true;
                cb.BorderBottomLineColor = System.Drawing.Color.DarkGray;
                cb.FlatStyle = FlatStyle.Flat;
                cb.AutoEllipsis = true;
                // Clicking only selects the row; the check mark reflects only the state reported
                // by the device.
                cb.AutoCheck = false;
                cb.Dock = DockStyle.Top;
                cb.Padding = new Padding(3, 0, 0, 0);
                cb.Location = new Point(0, m_nGetOptionIndex * cb.Height);
                cb.Click += new EventHandler(this.checkBox_Click);

                m_aCheckBoxes[m_nGetOptionIndex] = cb;
            }

            // populate the custom control
            m_aCheckBoxes[m_nGetOptionIndex].Text = Response.Name;
            // Checked means the device reports the option as OPTION_ON.
            m_aCheckBoxes[m_nGetOptionIndex].Checked = (Response.State == CDeviceOptionResp.teState.OPTION_ON);

            // prepare next get option request
            m_nGetOptionIndex++;
            // Requests index+1; the chain ends when the device answers NOT_DEFINED.
            GetDeviceOptions();
        }

        private void HandleSetDeviceOption(CResponse Resp)
        {
            CErrorCodeResp Response;
            Response = (CErrorCodeResp)Resp;

            //Act only on correct execution, silently discard message on error
            if (Response.ErrorCode == 0 ||
                Response.ErrorCode == 416) //no wrong options are submitted, so we continue
            {
                // Error codes 0 and 416 restart the read at index 0 so the list shows the new
                // states; other codes leave it unchanged. Clearing the panel keeps the boxes in
                // the array for reuse.
                m_OptBox.m_nGetOptionIndex = 0;
                m_OptBox.panelOptions.Controls.Clear();
                GetDeviceOptions();
            }
        }

        private void GetDeviceOptions()
        {
            // Index must be set before enqueuing, because the same command object is sent each
            // time.
            m_GetDeviceOptionCmd.Index = m_nGetOptionIndex;
            CSharedObjects.CommManager.EnqueueCmd(0, (CCommand)m_GetDeviceOptionCmd);
        }

        private void checkBox_Click(object sender, EventArgs e)
        {
            CheckBox cb = sender as CheckBox;
            if (cb == null)
                return;

            // Only one row is highlighted at a time; this color is the selection marker that
            // buttonDeActivate_Click searches for.
            foreach (CheckBox checkbox in m_aCheckBoxes)
            {
                if (checkbox != null)
                    checkbox.BackColor = Color.White;
            }

            cb.BackColor = Color.LightGray;
            this.buttonDeActivate.Enabled = true;

            // An option that is on switches the button to deactivate and locks the code boxes with
            // placeholder text. An option that is off clears and unlocks the boxes so a code can
            // be entered.
            if (cb.Checked)
            {
                this.buttonDeActivate.Text = m_strButtonDeactivate;
                textBoxOC1.Enabled = textBoxOC2.Enabled = textBoxOC3.Enabled = textBoxOC4.Enabled = false;
                textBoxOC1.Text = textBoxOC2.Text = textBoxOC3.Text = textBoxOC4.Text = "XXXX";
            }
            else
            {
                this.buttonDeActivate.Text = m_strButtonActivate;
                textBoxOC1.Enabled = textBoxOC2.Enabled = textBoxOC3.Enabled = textBoxOC4.Enabled = true;
                textBoxOC1.Text = textBoxOC2.Text = textBoxOC3.Text = textBoxOC4.Text = string.Empty;
            }
        }

        private void buttonClose_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }

        private void textBoxOC_TextChanged(object sender, EventArgs e)
        {
            TextBox textBox = sender as TextBox;
            if (textBox == null)
                return;
            
            // Moves focus forward once a box holds MaxLength (4) characters. For example, the
            // fourth character in textBoxOC1 moves focus to textBoxOC2 (TabIndex 3 then 4). The
            // last box does not advance.
            if (textBox != this.textBoxOC4 && textBox.Text.Length >= textBox.MaxLength)
            {
                textBox.Parent.SelectNextControl(textBox, true, true, false, true);
            }
        }

        private void buttonDeActivate_Click(object sender, EventArgs e)
        {
            int i = 0;
            string strOptionCode;

            // i ends as the index of the LightGray row, or as the array length (64) if no row is
            // highlighted.
            foreach (CheckBox checkbox in m_aCheckBoxes)
            {
                if (checkbox != null && checkbox.BackColor == Color.LightGray)
                    break;
                i++;
            }

            // Activate joins the four boxes into one code of up to 16 characters. Deactivate asks
            // first, with No as the default button, and sends a fixed 16-character code.
            if (this.buttonDeActivate.Text == m_strButtonActivate)
            {
                strOptionCode = this.textBoxOC1.Text + this.textBoxOC2.Text + this.textBoxOC3.Text + this.textBoxOC4.Text;
            }
            else if (YesNoBox.ShowDialog(this, CDictionary.GetDictionaryEntry("WSAODeactivateQuestion"),
                                              CDictionary.GetDictionaryEntry("MainFormTitle"),
                                              YesNoBox.teDefaultButton.SECOND) == DialogResult.Yes)
            {
                strOptionCode = "YYYYYYYYYYYYYYYY";
            }
            else
            {
                return;
            }

            // A new command is built on each click, and its response goes to
            // HandleSetDeviceOption.
            CSetDeviceOptionCmd SetDeviceOptionCmd = new CSetDeviceOptionCmd();
            SetDeviceOptionCmd.Index = i;
            SetDeviceOptionCmd.OptionCode = strOptionCode;
            SetDeviceOptionCmd.ResponseHandler = new ResponseHandlerDelegate(this.HandleSetDeviceOption);
            CSharedObjects.CommManager.EnqueueCmd(0, (CCommand)SetDeviceOptionCmd);
        }

        private void ActivateOptionsBox_FormClosed(object sender, FormClosedEventArgs e)
        {
            // The boxes are removed from the panel before they are disposed. Nulling the array
            // makes pending responses return early, and the next ShowDialogStatic call allocates a
            // fresh array.
            this.panelOptions.Controls.Clear();
            foreach (CheckBoxWithBorders cb in m_aCheckBoxes)
            {
                if (cb != null)
                    cb.Dispose();
            }
            m_aCheckBoxes = null;
        }

		//  +-----------------------------------------------------------------------------
		//
		//  Method:     Dispose
		//
		/// <summary>
		/// 	Override inherited Dispose() - any class-global ressources which have been
		/// 	used during the ActivateOptionsBox are freed
		/// </summary>
		//  ------------------------------------------------------------------------------
		protected override void Dispose(bool disposing)
		{
			if (disposing) 
			{
				if( components != null )
					components.Dispose();
			}
			base.Dispose(disposing);
		}

		//  +-----------------------------------------------------------------------------
		//
		//  Method:     InitializeComponent
		//
		/// <summary>
		/// 	Initialize the ActivateOptionsBox object, i.e. add controls to the form and initialize them
		///
		/// </summary>
		//  ------------------------------------------------------------------------------
		private void InitializeComponent()
		{
            this.labelWSAOAvailableOptions = new System.Windows.Forms.Label();
            this.panelBottom = new System.Windows.Forms.Panel();
            this.buttonClose = new DevComponents.DotNetBar.ButtonX();
            this.panelOptions = new Jalvanor.NBM_TS.PanelWithBorders();
            this.panelFill = new Jalvanor.NBM_TS.PanelWithBorders();
            this.labelWSAOOptionCode = new System.Windows.Forms.Label();
            this.textBoxOC4 = new System.Windows.Forms.TextBox();
            this.textBoxOC3 = new System.Windows.Forms.TextBox();
            this.textBoxOC2 = new System.Windows.Forms.TextBox();
            this.textBoxOC1 = new System.Windows.Forms.TextBox();
            this.buttonDeActivate = new DevComponents.DotNetBar.ButtonX();
            this.panelBottom.SuspendLayout();
            this.panelFill.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelWSAOAvailableOptions
            // 
            this.labelWSAOAvailableOptions.AutoSize = true;
            this.labelWSAOAvailableOptions.Location = new System.Drawing.Point(12, 9);
            this.labelWSAOAvailableOptions.Name = "labelWSAOAvailableOptions";
            this.labelWSAOAvailableOptions.Size = new System.Drawing.Size(141, 13);
            this.labelWSAOAvailableOptions.TabIndex = 1;
            this.labelWSAOAvailableOptions.Text = "labelWSAOAvailableOptions";
            // 
            // panelBottom
            // 
            this.panelBottom.Controls.Add(this.buttonClose);
            this.panelBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelBottom.Location = new System.Drawing.Point(0, 282);
            this.panelBottom.Name = "panelBottom";
            this.panelBottom.Size = new System.Drawing.Size(328, 40);
            this.panelBottom.TabIndex = 1;
            // 
            // buttonClose
            // 
            this.buttonClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonClose.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonClose.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonClose.Location = new System.Drawing.Point(231, 9);
            this.buttonClose.Name = "buttonClose";
            this.buttonClose.Size = new System.Drawing.Size(85, 23);
            this.buttonClose.TabIndex = 0;
            this.buttonClose.Text = "buttonClose";
            this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
            // 
            // panelOptions
            // 
            this.panelOptions.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelOptions.AutoScroll = true;
            this.panelOptions.BorderBottom = false;
            this.panelOptions.BorderBottomLineColor = System.Drawing.Color.White;
            this.panelOptions.BorderRight = false;
            this.panelOptions.BorderRightLineColor = System.Drawing.Color.White;
            this.panelOptions.BorderRightPadding = 0;
            this.panelOptions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelOptions.Location = new System.Drawing.Point(15, 25);
            this.panelOptions.Name = "panelOptions";
            this.panelOptions.Size = new System.Drawing.Size(301, 172);
            this.panelOptions.TabIndex = 0;
            // 
            // panelFill
            // 
            this.panelFill.BorderBottom = true;
            this.panelFill.BorderBottomLineColor = System.Drawing.Color.Black;
            this.panelFill.BorderRight = false;
            this.panelFill.BorderRightLineColor = System.Drawing.Color.White;
            this.panelFill.BorderRightPadding = 0;
            this.panelFill.Controls.Add(this.labelWSAOOptionCode);
            this.panelFill.Controls.Add(this.textBoxOC4);
            this.panelFill.Controls.Add(this.textBoxOC3);
            this.panelFill.Controls.Add(this.textBoxOC2);
            this.panelFill.Controls.Add(this.textBoxOC1);
            this.panelFill.Controls.Add(this.buttonDeActivate);
            this.panelFill.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelFill.Location = new System.Drawing.Point(0, 0);
            this.panelFill.Name = "panelFill";
            this.panelFill.Size = new System.Drawing.Size(328, 282);
            this.panelFill.TabIndex = 0;
            // 
            // labelWSAOOptionCode
            // 
            this.labelWSAOOptionCode.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.labelWSAOOptionCode.AutoSize = true;
            this.labelWSAOOptionCode.Location = new System.Drawing.Point(12, 218);
            this.labelWSAOOptionCode.Name = "labelWSAOOptionCode";
            this.labelWSAOOptionCode.Size = new System.Drawing.Size(118, 13);
            this.labelWSAOOptionCode.TabIndex = 7;
            this.labelWSAOOptionCode.Text = "labelWSAOOptionCode";
            // 
            // textBoxOC4
            // 
            this.textBoxOC4.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.textBoxOC4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.textBoxOC4.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.textBoxOC4.Location = new System.Drawing.Point(162, 238);
            this.textBoxOC4.MaxLength = 4;
            this.textBoxOC4.Name = "textBoxOC4";
            this.textBoxOC4.Size = new System.Drawing.Size(43, 20);
            this.textBoxOC4.TabIndex = 6;
            this.textBoxOC4.TextChanged += new System.EventHandler(this.textBoxOC_TextChanged);
            // 
            // textBoxOC3
            // 
            this.textBoxOC3.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.textBoxOC3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.textBoxOC3.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.textBoxOC3.Location = new System.Drawing.Point(113, 238);
            this.textBoxOC3.MaxLength = 4;
            this.textBoxOC3.Name = "textBoxOC3";
            this.textBoxOC3.Size = new System.Drawing.Size(43, 20);
            this.textBoxOC3.TabIndex = 5;
            this.textBoxOC3.TextChanged += new System.EventHandler(this.textBoxOC_TextChanged);
            // 
            // textBoxOC2
            // 
            this.textBoxOC2.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.textBoxOC2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.textBoxOC2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.textBoxOC2.Location = new System.Drawing.Point(64, 238);
            this.textBoxOC2.MaxLength = 4;
            this.textBoxOC2.Name = "textBoxOC2";
            this.textBoxOC2.Size = new System.Drawing.Size(43, 20);
            this.textBoxOC2.TabIndex = 4;
            this.textBoxOC2.TextChanged += new System.EventHandler(this.textBoxOC_TextChanged);
            // 
            // textBoxOC1
            // 
            this.textBoxOC1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.textBoxOC1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.textBoxOC1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.textBoxOC1.Location = new System.Drawing.Point(15, 238);
            this.textBoxOC1.MaxLength = 4;
            this.textBoxOC1.Name = "textBoxOC1";
            this.textBoxOC1.Size = new System.Drawing.Size(43, 20);
            this.textBoxOC1.TabIndex = 3;
            this.textBoxOC1.TextChanged += new System.EventHandler(this.textBoxOC_TextChanged);
            // 
            // buttonDeActivate
            // 
            this.buttonDeActivate.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonDeActivate.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonDeActivate.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonDeActivate.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonDeActivate.Location = new System.Drawing.Point(231, 238);
            this.buttonDeActivate.Name = "buttonDeActivate";
            this.buttonDeActivate.Size = new System.Drawing.Size(85, 23);
            this.buttonDeActivate.TabIndex = 2;
            this.buttonDeActivate.Text = "buttonDeActivate";
            this.buttonDeActivate.Click += new System.EventHandler(this.buttonDeActivate_Click);
            // 
            // ActivateOptionsBox
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.ClientSize = new System.Drawing.Size(328, 322);
            this.Controls.Add(this.labelWSAOAvailableOptions);
            this.Controls.Add(this.panelOptions);
            this.Controls.Add(this.panelFill);
            this.Controls.Add(this.panelBottom);
            this.ForeColor = System.Drawing.Color.Black;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ActivateOptionsBox";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "ActivateOptionsBox";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.ActivateOptionsBox_FormClosed);
            this.panelBottom.ResumeLayout(false);
            this.panelFill.ResumeLayout(false);
            this.panelFill.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

		}
	}
}
