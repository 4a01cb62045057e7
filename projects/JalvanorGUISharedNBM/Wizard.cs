/*
 * Runs a multi-page wizard in one shared modal form whose pages are WizardStateBase controls.
 * ShowWizard resets the form and shows it modally, and the Shown handler adds the start page and
 * calls its BecomeActive. Pages move on by calling ChangeState, where a null next page closes the
 * form. Before closing, the current page can cancel through OnWizardClosing. Whatever a page
 * stored in ReturnValues is what ShowWizard returns once the dialog ends.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;

namespace Jalvanor.NBM_TS
{
    public class Wizard : Office2007FormCustom
    {
        private static Wizard m_Wizard = null;
        /// <summary>
        /// Static and taken from the first instance only; ShowWizard restores the form to it before
        /// each run.
        /// </summary>
        private static Size m_OrgSize;
        private WizardStateBase m_StartState = null;
        private object[] m_aStartParams;
        private object[] m_aReturnValues;
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Scratch values pages can share during one run; each ShowWizard call clears them.
        /// </summary>
        public Dictionary<int, object> TempValues = new Dictionary<int, object>();
        /// <summary>
        /// ShowWizard does not reset this, so a value set during one run still applies to the next.
        /// </summary>
        private bool m_fCloseOnESC = true;

        private Wizard()
        {
            InitializeComponent();
            m_OrgSize = this.Size;
        }

        public static object[] ShowWizard(string Caption, WizardStateBase StartState)
        {
            return ShowWizard(Caption, StartState, null);
        }

        public static object[] ShowWizard(string Caption, WizardStateBase StartState, object[] Params)
        {
            if (m_Wizard == null)
            {
                m_Wizard = new Wizard();
            }

            m_Wizard.m_aStartParams = Params;

            m_Wizard.Size = m_OrgSize;

            m_Wizard.Text = Caption;
            StartState.Dock = DockStyle.Fill;
            StartState.WizardOwner = m_Wizard;

            // Removes the page left from the previous run of the shared form; the new start page
            // is added later in the Shown handler.
            m_Wizard.Controls.Clear();
            m_Wizard.TempValues.Clear();

            m_Wizard.m_aReturnValues = null;
            m_Wizard.m_StartState = StartState;
            // Blocks until the form closes, so the value returned below is whatever pages set
            // during this run.
            m_Wizard.ShowDialog();

            m_Wizard.m_StartState = null;

            // after the Window has been closed, return the additional return values
            return m_Wizard.m_aReturnValues;
        }

        public object[] StartParameters
        {
            get
            {
                return m_aStartParams;
            }
        }

        public object[] ReturnValues
        {
            get
            {
                return m_aReturnValues;
            }
            set
            {
                m_aReturnValues = value;
            }
        }

        public Size OriginalSize
        {
            get
            {
                return m_OrgSize;
            }
        }

        public void ChangeState(WizardStateBase NextState)
        {
            // Only one page is hosted at a time, which lets the closing handler treat Controls[0]
            // as the current page.
            Controls.Clear(); // remove all pages - to shift

            if (NextState == null)
            {
                Close();
                return;
            }

            NextState.Dock = DockStyle.Fill;
            NextState.WizardOwner = this;
            Controls.Add(NextState);

            NextState.BecomeActive();
        }

        public bool CloseOnESC
        {
            set
            {
                m_fCloseOnESC = value;
            }
        }

        private void Wizard_Shown(object sender, EventArgs e)
        {
            Controls.Add(m_StartState);
            m_StartState.BecomeActive();    // let the state do Init actions when it is shown
        }

        private void Wizard_FormClosing(object sender, FormClosingEventArgs e)
        {
            // The current page decides: a true result from its OnWizardClosing keeps the form
            // open.
            if (Controls.Count > 0 && Controls[0] != null)
            {
                WizardStateBase state = Controls[0] as WizardStateBase;
                if (state != null)
                {
                    e.Cancel = state.OnWizardClosing();
                }
            }
        }

        private void Wizard_KeyDown(object sender, KeyEventArgs e)
        {
            // KeyPreview is set in InitializeComponent, so Escape reaches this handler even while
            // a page control has focus.
            if ((e.KeyCode == Keys.Escape) && m_fCloseOnESC)
            {
                this.Close();
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // Wizard
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.ControlDark;
            this.ClientSize = new System.Drawing.Size(536, 366);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "Wizard";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Wizard";
            this.Shown += new System.EventHandler(this.Wizard_Shown);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.Wizard_FormClosing);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.Wizard_KeyDown);
            this.ResumeLayout(false);
        }
    }
}
