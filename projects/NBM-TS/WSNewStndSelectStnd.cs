/*
 * Runs one step of a wizard in which the user picks an existing standard to base a new one on.
 * BecomeActive merges two lists from WizardOwner.StartParameters into m_aStandards and fills the
 * combobox with pairs of array index and standard name. If TempValues already holds a standard
 * under BaseStandardKey, the matching entry is reselected. Next stores a standard built from the
 * selection under that key and moves to WSNewStndEditNew, Back moves to WSNewStndMode, and Cancel
 * passes null to ChangeState. Each exit path clears m_aStandards.
 */
#region Using

using System;
using System.Windows.Forms;
using System.Diagnostics;
using System.Collections.Generic;

using Jalvanor.Standard.NBM;

#endregion

namespace Jalvanor.NBM_TS
{
    public class WSNewStndSelectStnd : WizardStateBase
    {
        #region Constants

        /// <summary>
        /// Key in WizardOwner.TempValues under which the chosen standard is handed to the next step
        /// and read back on return to this one.
        /// </summary>
        public const int BaseStandardKey = 20;

        #endregion

        #region Construction

        public WSNewStndSelectStnd()
        {
            InitializeComponent();
        }

        #endregion

        #region Methods

        protected override void AssignMultilingualTexts()
        {
            base.AssignMultilingualTexts();

            HeaderText1 = CDictionary.GetDictionaryEntry("WSNewStndSelectStndHeader1");
            HeaderText2 = CDictionary.GetDictionaryEntry("WSNewStndSelectStndHeader2");

            labelWSNewStndAvailable.Text = CDictionary.GetDictionaryEntry(labelWSNewStndAvailable.Name);
        }

        /// <summary>
        /// Concatenates base standards and then user standards into m_aStandards, so with 3 base
        /// and 2 user entries, indices 0 to 2 are base and 3 to 4 are user.
        /// </summary>
        void FillComboboxStnds()
        {
            List<CStandardSRM> aBaseStnds = null;
            List<CStandardSRM> aUserStnds = null;

            // Index 0 is read as the base list and index 1 as the user list; an entry of another
            // type becomes null through "as" and counts as empty.
            if (WizardOwner.StartParameters != null && WizardOwner.StartParameters.Length >= 2)
            {
                aBaseStnds = WizardOwner.StartParameters[0] as List<CStandardSRM>;
                aUserStnds = WizardOwner.StartParameters[1] as List<CStandardSRM>;
            }

            int lenBase = 0;
            int lenUser = 0;

            if (aBaseStnds != null)
            {
                lenBase = aBaseStnds.Count;
            }
            if (aUserStnds != null)
            {
                lenUser = aUserStnds.Count;
            }

            m_aStandards = new CStandardSRM[lenBase + lenUser];

            // With no standards at all, only a trace is written and the combobox is left
            // untouched.
            if (m_aStandards.Length == 0)
            {
                Trace.WriteLine("0083");
                Trace.Flush();
                return;
            }

            if (aBaseStnds != null)
            {
                Array.Copy(aBaseStnds.ToArray(), 0, m_aStandards, 0, lenBase);
            }
            if (aUserStnds != null)
            {
                Array.Copy(aUserStnds.ToArray(), 0, m_aStandards, lenBase, lenUser);
            }

            comboboxStnds.Clear();

            if (m_aStandards.Length > 0)
            {
                CValueDisplayPair[] aStndNames = new CValueDisplayPair[m_aStandards.Length];

                for (int i = 0; i < aStndNames.Length; i++)
                {
                    // The value is the array index, not the standard itself, so OnNextClicked and
                    // BecomeActive can index m_aStandards directly.
                    aStndNames[i] = new CValueDisplayPair(i, m_aStandards[i].StandardName);
                }

                comboboxStnds.DataSource = aStndNames;
                // Preselects the first entry, which is the first base standard when any exist.
                comboboxStnds.SelectedValue = 0;
            }
        }

        #endregion

        #region Overrides

        public override void BecomeActive()
        {
            FillComboboxStnds();

            // A stored value here means an earlier pick exists, for example when returning from
            // the next step; it is matched by name, and the first match wins.
            if (WizardOwner.TempValues.ContainsKey(BaseStandardKey))
            {
                CStandardSRM standard = (CStandardSRM)WizardOwner.TempValues[BaseStandardKey];

                for (int i = 0; i < m_aStandards.Length; i++)
                {
                    if (m_aStandards[i].StandardName == standard.StandardName)
                    {
                        comboboxStnds.SelectedValue = i;
                        break;
                    }
                }

                // Removed after use so the key is free again for the Add in OnNextClicked.
                WizardOwner.TempValues.Remove(BaseStandardKey);
            }

            ButtonNextFocus();
        }

        public override bool OnWizardClosing()
        {
            m_aStandards = null;
            return base.OnWizardClosing();
        }

        protected override void OnCancelClicked()
        {
            m_aStandards = null;
            WizardOwner.ChangeState(null);
        }

        protected override void OnBackClicked()
        {
            m_aStandards = null;
            WizardOwner.ChangeState(new WSNewStndMode());
        }

        protected override void OnNextClicked()
        {
            CStandardSRM stnd;

            // With no selection, an empty CStandardSRM is passed on instead.
            if (comboboxStnds.SelectedValue != null)
            {
                // The selected value is unboxed to the index assigned in FillComboboxStnds.
                stnd = new CStandardSRM(m_aStandards[(int)comboboxStnds.SelectedValue]);
            }
            else
            {
                stnd = new CStandardSRM();
            }

            m_aStandards = null;

            WizardOwner.TempValues.Add(BaseStandardKey, stnd);
            WizardOwner.ChangeState(new WSNewStndEditNew());
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Variables

        /// <summary>
        /// Merged standards, base list first; positions match the combobox values and stay valid
        /// only while this step is active.
        /// </summary>
        CStandardSRM[] m_aStandards;

        #endregion

        #region Generated Windows Form Code

        private System.ComponentModel.IContainer components;
        private Combobox comboboxStnds;
        private System.Windows.Forms.Label labelWSNewStndAvailable;

        /// <summary> 
        /// Erforderliche Methode für die Designerunterstützung. 
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.comboboxStnds = new Jalvanor.NBM_TS.Combobox();
            this.labelWSNewStndAvailable = new System.Windows.Forms.Label();
            this.panelMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelMain
            // 
            this.panelMain.Controls.Add(this.labelWSNewStndAvailable);
            this.panelMain.Controls.Add(this.comboboxStnds);
            // 
            // comboboxStnds
            // 
            this.comboboxStnds.BorderBottom = false;
            this.comboboxStnds.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxStnds.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.comboboxStnds.Location = new System.Drawing.Point(21, 31);
            this.comboboxStnds.Name = "comboboxStnds";
            this.comboboxStnds.SelectedValue = null;
            this.comboboxStnds.Size = new System.Drawing.Size(338, 21);
            this.comboboxStnds.TabIndex = 0;
            // 
            // labelWSNewStndAvailable
            // 
            this.labelWSNewStndAvailable.AutoSize = true;
            this.labelWSNewStndAvailable.Location = new System.Drawing.Point(18, 15);
            this.labelWSNewStndAvailable.Name = "labelWSNewStndAvailable";
            this.labelWSNewStndAvailable.Size = new System.Drawing.Size(134, 13);
            this.labelWSNewStndAvailable.TabIndex = 1;
            this.labelWSNewStndAvailable.Text = "labelWSNewStndAvailable";
            // 
            // WSNewStndSelectStnd
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Name = "WSNewStndSelectStnd";
            this.panelMain.ResumeLayout(false);
            this.panelMain.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
