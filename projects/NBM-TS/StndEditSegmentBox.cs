/*
 * Runs a modal dialog that edits the frequency, value and steepness of one standard segment.
 * ShowDialog reuses one static form, binds it to the caller's segment and fills the boxes. In EDIT
 * mode the boxes come from the segment through SetFreqText and SetValueText, which pick a unit
 * prefix; in NEW mode they are set to zeros. On accept, each box is parsed, rounded to three
 * decimals, scaled by its combobox factor and range-checked. The segment is written only when all
 * three fields pass; otherwise an error box appears and the failing box gets focus.
 */
using System;
using System.Windows.Forms;
using Jalvanor.Constants.NBM;
using Jalvanor.Standard.NBM;
using System.Diagnostics;

namespace Jalvanor.NBM_TS
{
    public class StndEditSegmentBox : Office2007FormCustom
    {
        public enum teMode { NEW, EDIT };

        /// <summary>
        /// Created on the first ShowDialog call and reused afterwards, so control state such as
        /// combobox selections carries over between calls.
        /// </summary>
        static StndEditSegmentBox m_EditBox;

        /// <summary>
        /// Set by ShowDialog before each display and written only by buttonAccept_Click after every
        /// check passes.
        /// </summary>
        private CStandardSegment m_StndSegment;

        private System.ComponentModel.IContainer components;
        private DevComponents.DotNetBar.ButtonX buttonAccept;
        private DevComponents.DotNetBar.ButtonX buttonCancel;
        private NumericTextBox textBoxFreq;
        private NumericTextBox textBoxValue;
        private NumericTextBox textBoxSteep;
        private Combobox comboboxFreq;
        private Combobox comboboxValue;
        private System.Windows.Forms.Label labelEditSegBoxFreq;
        private System.Windows.Forms.Label labelEditSegBoxValue;
        private System.Windows.Forms.Label labelEditSegBoxSteep;
        private System.Windows.Forms.Panel panel1;

        /// <summary>
        /// Private, so instances come only from ShowDialog. Each combobox entry pairs a scale
        /// factor with its display text, and the selected factor multiplies the typed number.
        /// </summary>
        private StndEditSegmentBox()
        {
            InitializeComponent();

            // These factors are boxed doubles, and buttonAccept_Click unboxes them as double; a
            // float literal here would make that cast throw.
            comboboxFreq.DataSource = new CValueDisplayPair[] {
                new CValueDisplayPair (1.0, "Hz"),
			    new CValueDisplayPair (1.0E+3, "kHz"),
			    new CValueDisplayPair (1.0E+6, "MHz"),
                new CValueDisplayPair (1.0E+9, "GHz"),
			};
            comboboxFreq.SelectedValue = 1.0E+3;

            String unitName = CSharedObjects.GetUnitString(teNBM.eNBM_fieldstrength);
            // These factors are boxed floats, matching the float cast in buttonAccept_Click, so
            // the f suffixes must stay.
            comboboxValue.DataSource = new CValueDisplayPair[] {
                new CValueDisplayPair (1.0E-9f, "n" + unitName),
			    new CValueDisplayPair (1.0E-6f, "µ" + unitName),
			    new CValueDisplayPair (1.0E-3f, "m" + unitName),
                new CValueDisplayPair (1.0E+0f, unitName),
                new CValueDisplayPair (1.0E+3f, "k" + unitName),
			    new CValueDisplayPair (1.0E+6f, "M" + unitName),
			    new CValueDisplayPair (1.0E+9f, "G" + unitName),
			};
            comboboxValue.SelectedValue = 1.0E+0f;

            // buttonAccept is not set here because ShowDialog chooses its text for each mode.
            buttonCancel.Text = CDictionary.GetDictionaryEntry(buttonCancel.Name);
            labelEditSegBoxFreq.Text = CDictionary.GetDictionaryEntry(labelEditSegBoxFreq.Name);
            labelEditSegBoxValue.Text = CDictionary.GetDictionaryEntry(labelEditSegBoxValue.Name);
            labelEditSegBoxSteep.Text = CDictionary.GetDictionaryEntry(labelEditSegBoxSteep.Name);
        }

        /// <summary>
        /// Picks the largest prefix not above Value and shows Value divided by it. For example,
        /// 2.5e6 gives "2.5" with MHz, and 999 gives "999" with Hz. A negative input shows "0" with
        /// kHz.
        /// </summary>
        private void SetFreqText(double Value)
        {
            double freq;
            if (Value < 0.0)
            {
                comboboxFreq.SelectedValue = 1.0E+3;
                textBoxFreq.Text = "0";
                return;
            }
            if (Value >= 1.0E+9)
            {
                freq = Value / 1.0E+9;
                comboboxFreq.SelectedValue = 1.0E+9;
            }
            else if (Value >= 1.0E+6)
            {
                freq = Value / 1.0E+6;
                comboboxFreq.SelectedValue = 1.0E+6;
            }
            else if (Value >= 1.0E+3)
            {
                freq = Value / 1.0E+3;
                comboboxFreq.SelectedValue = 1.0E+3;
            }
            else
            {
                freq = Value;
                comboboxFreq.SelectedValue = 1.0E+0;
            }
            textBoxFreq.Text = freq.ToString(CSharedObjects.NumberFormatInfo);
        }
        /// <summary>
        /// Same scheme as SetFreqText, reaching down to nano. For example, 0.0042 is at least 1e-3,
        /// so it shows "4.2" with the milli unit. Zero falls to the last branch and shows 0 with
        /// nano.
        /// </summary>
        private void SetValueText(float Value)
        {
            float val;
            if (Value < 0.0f)
            {
                comboboxValue.SelectedValue = 1.0E+0f;
                textBoxValue.Text = "0";
            }
            if (Value >= 1.0E+9f)
            {
                val = Value / 1.0E+9f;
                comboboxValue.SelectedValue = 1.0E+9f;
            }
            else if (Value >= 1.0E+6f)
            {
                val = Value / 1.0E+6f;
                comboboxValue.SelectedValue = 1.0E+6f;
            }
            else if (Value >= 1.0E+3f)
            {
                val = Value / 1.0E+3f;
                comboboxValue.SelectedValue = 1.0E+3f;
            }
            else if (Value >= 1.0E+0f)
            {
                val = Value;
                comboboxValue.SelectedValue = 1.0E+0f;
            }
            else if (Value >= 1.0E-3f)
            {
                val = Value / 1.0E-3f;
                comboboxValue.SelectedValue = 1.0E-3f;
            }
            else if (Value >= 1.0E-6f)
            {
                val = Value / 1.0E-6f;
                comboboxValue.SelectedValue = 1.0E-6f;
            }
            else
            {
                val = Value / 1.0E-9f;
                comboboxValue.SelectedValue = 1.0E-9f;
            }
            textBoxValue.Text = val.ToString(CSharedObjects.NumberFormatInfo);
        }

        /// <summary>
        /// A null segment writes a trace code and returns Cancel without showing the form.
        /// </summary>
        public static DialogResult ShowDialog(teMode Mode, ref CStandardSegment StndSegment)
        {
            if (StndSegment == null)
            {
                Trace.WriteLine("0081");
                Trace.Flush();
                return DialogResult.Cancel;
            }

            if (m_EditBox == null)
            {
                m_EditBox = new StndEditSegmentBox();
            }

            // Rebinding on every call makes the shared form edit the segment passed this time, not
            // a previous one.
            m_EditBox.m_StndSegment = StndSegment;

            if (Mode == teMode.EDIT)
            {
                m_EditBox.Text = CDictionary.GetDictionaryEntry("StndEditBoxEditCaption");
                m_EditBox.buttonAccept.Text = CDictionary.GetDictionaryEntry("StndEditBoxEditButton");

                m_EditBox.SetFreqText(StndSegment.Frequency);
                m_EditBox.SetValueText(StndSegment.Value);

                m_EditBox.textBoxSteep.Text = StndSegment.Steepness.ToString(CSharedObjects.NumberFormatInfo);
            }
            else
            {
                m_EditBox.Text = CDictionary.GetDictionaryEntry("StndEditBoxNewCaption");
                m_EditBox.buttonAccept.Text = CDictionary.GetDictionaryEntry("StndEditBoxNewButton");

                // Only the texts are reset here; the comboboxes keep whatever units were last
                // selected.
                m_EditBox.textBoxFreq.Text = "0";
                m_EditBox.textBoxValue.Text = "0";
                m_EditBox.textBoxSteep.Text = "0";
            }

            // Returns OK only when buttonAccept_Click has set DialogResult; the cancel button
            // returns Cancel.
            return m_EditBox.ShowDialog();
        }

        /// <summary>
        /// Validates the fields in order: frequency, value, then steepness. It stops at the first
        /// failure.
        /// </summary>
        private void buttonAccept_Click(object sender, System.EventArgs e)
        {
            double freq = 0.0;
            float val = 0.0f;
            float steepness = 0.0f;
            String errMsg;
            bool bOk = false;

            try
            {
                freq = double.Parse(textBoxFreq.Text, CSharedObjects.NumberFormatInfo);
                // Rounding happens before scaling, so it keeps three decimals in the displayed
                // unit. For example, 1.23456 kHz becomes 1.235 and then 1235 Hz.
                freq = Math.Round(freq, 3, MidpointRounding.AwayFromZero);
                freq *= (double)comboboxFreq.SelectedValue;
                // The accepted range is 1e-3 Hz to 1e12 Hz, so a frequency of zero, as a NEW
                // dialog starts, is rejected.
                if ((freq >= 1.0e-3) && (freq <= 1.0e+12))
                {
                    bOk = true;
                }
            }
            catch
            {
            }

            // A parse error, a failed unbox of SelectedValue, or an out-of-range result all leave
            // bOk false and reach this branch.
            if (!bOk)
            {
                errMsg = CDictionary.GetDictionaryEntry("StndEditWrongFreqMsg");
                OKBox.ShowDialog(this, errMsg, CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Error);
                textBoxFreq.Focus();
                return;
            }

            bOk = false;

            try
            {
                val = float.Parse(textBoxValue.Text, CSharedObjects.NumberFormatInfo);
                val = (float)Math.Round(val, 3, MidpointRounding.AwayFromZero);
                val *= (float)comboboxValue.SelectedValue;
                // The scaled value must be non-negative and at most 9.99E+17.
                if ((val >= 0.0f) && (val <= 9.99E+17))
                {
                    bOk = true;
                }
            }
            catch
            {
            }

            if (!bOk)
            {
                errMsg = CDictionary.GetDictionaryEntry("StndEditWrongValueMsg");
                OKBox.ShowDialog(this, errMsg, CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Error);
                textBoxValue.Focus();
                return;
            }

            bOk = false;

            try
            {
                steepness = float.Parse(textBoxSteep.Text, CSharedObjects.NumberFormatInfo);
                steepness = (float)Math.Round(steepness, 3, MidpointRounding.AwayFromZero);
                // Steepness has no unit factor; after rounding it must lie within ±999.
                if ((steepness >= -999f) && (steepness <= 999f))
                {
                    bOk = true;
                }
            }
            catch
            {
            }

            if (!bOk)
            {
                errMsg = CDictionary.GetDictionaryEntry("StndEditWrongSteepMsg");
                OKBox.ShowDialog(this, errMsg, CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Error);
                textBoxSteep.Focus();
                return;
            }

            // All three fields are assigned together only here, so a rejected accept leaves the
            // segment unchanged.
            m_StndSegment.Frequency = freq;
            m_StndSegment.Value = val;
            m_StndSegment.Steepness = steepness;

            // Setting DialogResult on a modal form closes it and makes ShowDialog return OK.
            DialogResult = DialogResult.OK;
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components holds designer-created resources and is disposed only on an explicit
            // dispose.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.buttonAccept = new DevComponents.DotNetBar.ButtonX();
            this.buttonCancel = new DevComponents.DotNetBar.ButtonX();
            this.comboboxValue = new Combobox();
            this.comboboxFreq = new Combobox();
            this.textBoxSteep = new NumericTextBox();
            this.textBoxValue = new NumericTextBox();
            this.textBoxFreq = new NumericTextBox();
            this.labelEditSegBoxFreq = new System.Windows.Forms.Label();
            this.labelEditSegBoxValue = new System.Windows.Forms.Label();
            this.labelEditSegBoxSteep = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // buttonAccept
            // 
            this.buttonAccept.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonAccept.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonAccept.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonAccept.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground;
            this.buttonAccept.Location = new System.Drawing.Point(196, 178);
            this.buttonAccept.Name = "buttonAccept";
            this.buttonAccept.Size = new System.Drawing.Size(75, 23);
            this.buttonAccept.TabIndex = 7;
            this.buttonAccept.Text = "buttonAccept";
            this.buttonAccept.Click += new System.EventHandler(this.buttonAccept_Click);
            // 
            // buttonCancel
            // 
            this.buttonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonCancel.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground;
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Location = new System.Drawing.Point(277, 178);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(75, 23);
            this.buttonCancel.TabIndex = 8;
            this.buttonCancel.Text = "buttonCancel";
            // 
            // comboboxValue
            // 
            this.comboboxValue.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.comboboxValue.BackColor = System.Drawing.Color.Gainsboro;
            this.comboboxValue.BorderBottom = false;
            this.comboboxValue.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxValue.Location = new System.Drawing.Point(300, 40);
            this.comboboxValue.Name = "comboboxValue";
            this.comboboxValue.SelectedValue = null;
            this.comboboxValue.Size = new System.Drawing.Size(52, 20);
            this.comboboxValue.TabIndex = 5;
            // 
            // comboboxFreq
            // 
            this.comboboxFreq.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.comboboxFreq.BackColor = System.Drawing.Color.Gainsboro;
            this.comboboxFreq.BorderBottom = false;
            this.comboboxFreq.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxFreq.Location = new System.Drawing.Point(300, 13);
            this.comboboxFreq.Name = "comboboxFreq";
            this.comboboxFreq.SelectedValue = null;
            this.comboboxFreq.Size = new System.Drawing.Size(52, 20);
            this.comboboxFreq.TabIndex = 3;
            // 
            // textBoxSteep
            // 
            this.textBoxSteep.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxSteep.AutoSelectNextControl = false;
            this.textBoxSteep.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.textBoxSteep.Location = new System.Drawing.Point(103, 67);
            this.textBoxSteep.MaxLength = 30;
            this.textBoxSteep.Name = "textBoxSteep";
            this.textBoxSteep.OnlyInteger = false;
            this.textBoxSteep.OnlyPositiveInteger = false;
            this.textBoxSteep.Size = new System.Drawing.Size(191, 20);
            this.textBoxSteep.TabIndex = 6;
            this.textBoxSteep.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // textBoxValue
            // 
            this.textBoxValue.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxValue.AutoSelectNextControl = false;
            this.textBoxValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.textBoxValue.Location = new System.Drawing.Point(103, 40);
            this.textBoxValue.MaxLength = 30;
            this.textBoxValue.Name = "textBoxValue";
            this.textBoxValue.OnlyInteger = false;
            this.textBoxValue.OnlyPositiveInteger = false;
            this.textBoxValue.Size = new System.Drawing.Size(191, 20);
            this.textBoxValue.TabIndex = 4;
            this.textBoxValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // textBoxFreq
            // 
            this.textBoxFreq.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxFreq.AutoSelectNextControl = false;
            this.textBoxFreq.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.textBoxFreq.Location = new System.Drawing.Point(103, 13);
            this.textBoxFreq.MaxLength = 30;
            this.textBoxFreq.Name = "textBoxFreq";
            this.textBoxFreq.OnlyInteger = false;
            this.textBoxFreq.OnlyPositiveInteger = false;
            this.textBoxFreq.Size = new System.Drawing.Size(191, 20);
            this.textBoxFreq.TabIndex = 2;
            this.textBoxFreq.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // labelEditSegBoxFreq
            // 
            this.labelEditSegBoxFreq.AutoSize = true;
            this.labelEditSegBoxFreq.Location = new System.Drawing.Point(5, 17);
            this.labelEditSegBoxFreq.Name = "labelEditSegBoxFreq";
            this.labelEditSegBoxFreq.Size = new System.Drawing.Size(105, 13);
            this.labelEditSegBoxFreq.TabIndex = 8;
            this.labelEditSegBoxFreq.Text = "labelEditSegBoxFreq";
            // 
            // labelEditSegBoxValue
            // 
            this.labelEditSegBoxValue.AutoSize = true;
            this.labelEditSegBoxValue.Location = new System.Drawing.Point(5, 44);
            this.labelEditSegBoxValue.Name = "labelEditSegBoxValue";
            this.labelEditSegBoxValue.Size = new System.Drawing.Size(111, 13);
            this.labelEditSegBoxValue.TabIndex = 9;
            this.labelEditSegBoxValue.Text = "labelEditSegBoxValue";
            // 
            // labelEditSegBoxSteep
            // 
            this.labelEditSegBoxSteep.AutoSize = true;
            this.labelEditSegBoxSteep.Location = new System.Drawing.Point(5, 71);
            this.labelEditSegBoxSteep.Name = "labelEditSegBoxSteep";
            this.labelEditSegBoxSteep.Size = new System.Drawing.Size(112, 13);
            this.labelEditSegBoxSteep.TabIndex = 10;
            this.labelEditSegBoxSteep.Text = "labelEditSegBoxSteep";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.textBoxSteep);
            this.panel1.Controls.Add(this.labelEditSegBoxSteep);
            this.panel1.Controls.Add(this.textBoxValue);
            this.panel1.Controls.Add(this.labelEditSegBoxValue);
            this.panel1.Controls.Add(this.textBoxFreq);
            this.panel1.Controls.Add(this.labelEditSegBoxFreq);
            this.panel1.Controls.Add(this.comboboxValue);
            this.panel1.Controls.Add(this.comboboxFreq);
            this.panel1.Controls.Add(this.buttonCancel);
            this.panel1.Controls.Add(this.buttonAccept);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(364, 210);
            this.panel1.TabIndex = 1;
            // 
            // StndEditSegmentBox
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.CancelButton = this.buttonCancel;
            this.ClientSize = new System.Drawing.Size(364, 210);
            this.Controls.Add(this.panel1);
            this.ForeColor = System.Drawing.Color.Black;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "StndEditSegmentBox";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "StndEditSegmentBox";
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion
    }
}
