/*
 * Builds a base panel for one wizard step: a white header with two labels docked at the top, a
 * bottom bar with Back, Next and Cancel buttons, and a fill panel between them where derived steps
 * put their content. Each button's Click goes to a private handler that only calls a protected
 * virtual hook, so derived steps change behaviour by overriding OnBackClicked, OnNextClicked or
 * OnCancelClicked. On load, button captions are looked up in CDictionary, keyed by each button's
 * Name. WizardOwner must be set before Cancel is clicked, because the default cancel calls into
 * it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DevComponents.DotNetBar;

namespace Jalvanor.NBM_TS
{
    /// <summary>
    /// Derived steps inherit the header, content area and buttons. They change them only through
    /// the protected members below, since every child control except panelMain is private.
    /// </summary>
    public class WizardStateBase : UserControl
    {
        #region private members

        //reference to the wizard object to which this WizardState object belongs
        private Wizard m_Wizard;

        private System.ComponentModel.IContainer components;
        private PanelWithBorders panelHeader;
        private Label labelHeader2;
        private Label labelHeader1;
        private PanelEx panelButtons;
        private ButtonX buttonWizardBack;
        /// <summary>
        /// Protected so derived steps can add their controls here. It is docked Fill, so it gets
        /// whatever space the header and button bar leave.
        /// </summary>
        protected Panel panelMain;
        private ButtonX buttonWizardCancel;
        private ButtonX buttonWizardNext;
     
        #endregion

        public WizardStateBase()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Uses each button's Name as the dictionary key, for example "buttonWizardNext" for the
        /// Next button. Because this runs from OnLoad, captions set earlier through ButtonNextText
        /// or ButtonCancelText are replaced. Overrides that translate their own controls should
        /// still call the base to keep the buttons translated.
        /// </summary>
        protected virtual void AssignMultilingualTexts()
        {
            buttonWizardBack.Text = CDictionary.GetDictionaryEntry(buttonWizardBack.Name);
            buttonWizardNext.Text = CDictionary.GetDictionaryEntry(buttonWizardNext.Name);
            buttonWizardCancel.Text = CDictionary.GetDictionaryEntry(buttonWizardCancel.Name);
        }

        #region standard methods

        protected override void OnLoad(EventArgs e)
        {
            // In the designer no dictionary lookup is made. The early return also skips
            // base.OnLoad, so the Load event is not raised there.
            if (DesignMode)
                return;
            // Runs before base.OnLoad, so Load event handlers already see the translated captions
            // and may overwrite them.
            AssignMultilingualTexts();
            base.OnLoad(e);
        }
        #endregion

        #region public properties
        /// <summary>
        /// Wizard controls owning this WizardState object
        /// </summary>
        public Wizard WizardOwner
        {
            get
            {
                return m_Wizard;
            }
            set
            {
                m_Wizard = value;
            }
        }
        #endregion

        #region protected properties
        /// <summary>
        /// First part of the wizard state header
        /// </summary>
        protected string HeaderText1
        {
            set
            {
                labelHeader1.Text = value;
            }
        }
        /// <summary>
        /// Second part of the wizard state header
        /// </summary>
        protected string HeaderText2
        {
            set
            {
                labelHeader2.Text = value;
            }
        }
        /// <summary>
        /// Back button visibility
        /// </summary>
        protected bool ButtonBackVisible
        {
            get
            {
                return buttonWizardBack.Visible;
            }
            set
            {
                buttonWizardBack.Visible = value;
            }
        }
        /// <summary>
        /// Next button visibility
        /// </summary>
        protected bool ButtonNextVisible
        {
            get
            {
                return buttonWizardNext.Visible;
            }
            set
            {
                buttonWizardNext.Visible = value;
            }
        }
        /// <summary>
        /// Cancel button visibility
        /// </summary>
        protected bool ButtonCancelVisible
        {
            get
            {
                return buttonWizardCancel.Visible;
            }
            set
            {
                buttonWizardCancel.Visible = value;
            }
        }
        /// <summary>
        /// Text on the cancel button
        /// </summary>
        protected string ButtonCancelText
        {
            set
            {
                buttonWizardCancel.Text = value;
            }
        }
        /// <summary>
        /// Text on the next button
        /// </summary>
        protected string ButtonNextText
        {
            set
            {
                buttonWizardNext.Text = value;
            }
        }
        #endregion

        #region public virtual methods

        /// <summary>
        /// This method is executed when some state becomes active (visible). It can be 
        /// used for some initializations, that can only be made when the state is visible
        /// </summary>
        public virtual void BecomeActive()
        {
        }

        /// <summary>
        /// Called when wizard wants to close this state
        /// </summary>
        public virtual bool OnWizardClosing()
        {
            return false;
        }
        #endregion

        #region protected properties
        /// <summary>
        /// Enable and disable back button - change the enabled property
        /// </summary>
        protected bool ButtonBackEnabled
        {
            get { return buttonWizardBack.Enabled; }
            set { buttonWizardBack.Enabled = value; }
        }
        /// <summary>
        /// Enable and disable next button - change the enabled property
        /// </summary>
        protected bool ButtonNextEnabled
        {
            get { return buttonWizardNext.Enabled; }
            set { buttonWizardNext.Enabled = value; }
        }
        /// <summary>
        /// Enable and disable cancel button - change the enabled property
        /// </summary>
        protected bool ButtonCancelEnabled
        {
            get { return buttonWizardCancel.Enabled; }
            set { buttonWizardCancel.Enabled = value; }
        }
        #endregion

        #region protected methods

        /// <summary>
        /// Set the focus to the cancel button
        /// </summary>
        protected void ButtonCancelFocus()
        {
            buttonWizardCancel.Focus();
        }
        /// <summary>
        /// Set the focus to the next button
        /// </summary>
        protected void ButtonNextFocus()
        {
            buttonWizardNext.Focus();
        }
        /// <summary>
        /// Set the focus to the back buton
        /// </summary>
        protected void ButtonBackFocus()
        {
            buttonWizardBack.Focus();
        }

   
        /// <summary>
        /// Fires a cancel button click
        /// </summary>
        protected void ButtonCancelPerformClick()
        {
            // Goes through the button's Click handler, so it runs OnCancelClicked, including any
            // override, as a user click would.
            buttonWizardCancel.PerformClick();
        }
        #endregion

        #region protected virtual methods
        /// <summary>
        /// Executes when next button is clicked. The default implementation is empty.
        /// </summary>
        protected virtual void OnNextClicked()
        {
        }

        /// <summary>
        /// Executes when back button is clicked. The default implementation is empty.
        /// </summary>
        protected virtual void OnBackClicked()
        {
        }

        /// <summary>
        /// Executes when cancel button is clicked. The default implementation closes the state
        /// </summary>
        protected virtual void OnCancelClicked()
        {
            // Passes null to ChangeState as the default way to leave the wizard. A
            // NullReferenceException is thrown if WizardOwner was never set.
            WizardOwner.ChangeState(null);
        }
        #endregion

        #region event handlers

        /// <summary>
        /// Executes when the user clicks the Back button
        /// </summary>
        private void buttonBack_Click(object sender, EventArgs e)
        {
            // Wired to the Back button's Click in InitializeComponent. All three handlers only
            // forward to the virtual hooks, so derived classes never need to subscribe to the
            // private buttons.
            OnBackClicked();
        }
        /// <summary>
        /// Executes when the user clicks the Next button
        /// </summary>
        private void buttonNext_Click(object sender, System.EventArgs e)
        {
            OnNextClicked();
        }
        /// <summary>
        /// Executes when the user clicks the Cancel button
        /// </summary>
        private void buttonCancel_Click(object sender, System.EventArgs e)
        {
            OnCancelClicked();
        }
        #endregion

        #region component designer generated code

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Lays out a 542 by 360 control: the header takes 64 pixels at the top and the button bar
        /// 47 at the bottom, leaving 360 - 64 - 47 = 249 for panelMain at y 64. panelMain is added
        /// to Controls first, so it is docked last and fills only the remainder. The buttons are
        /// anchored bottom-right, each 75 wide: Back at x 284, Next at 363 and Cancel at 454. Their
        /// tab order is Back, Next, Cancel.
        /// </summary>
        private void InitializeComponent()
        {
            this.panelButtons = new PanelEx();
            this.buttonWizardCancel = new ButtonX();
            this.buttonWizardNext = new ButtonX();
            this.buttonWizardBack = new ButtonX();
            this.panelMain = new Panel();
            this.panelHeader = new PanelWithBorders();
            this.labelHeader2 = new Label();
            this.labelHeader1 = new Label();
            this.panelButtons.SuspendLayout();
            this.panelHeader.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelButtons
            // 
            this.panelButtons.CanvasColor = SystemColors.Control;
            this.panelButtons.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.panelButtons.ColorScheme.ItemDesignTimeBorder = Color.Black;
            this.panelButtons.ColorSchemeStyle = eDotNetBarStyle.Office2007;
            this.panelButtons.Controls.Add(this.buttonWizardCancel);
            this.panelButtons.Controls.Add(this.buttonWizardNext);
            this.panelButtons.Controls.Add(this.buttonWizardBack);
            this.panelButtons.Dock = DockStyle.Bottom;
            this.panelButtons.Location = new Point(0, 313);
            this.panelButtons.Name = "panelButtons";
            this.panelButtons.Size = new Size(542, 47);
            this.panelButtons.Style.Alignment = StringAlignment.Center;
            this.panelButtons.Style.BackColor1.ColorSchemePart = eColorSchemePart.PanelBackground;
            this.panelButtons.Style.BackColor2.ColorSchemePart = eColorSchemePart.PanelBackground2;
            this.panelButtons.Style.Border = eBorderType.SingleLine;
            this.panelButtons.Style.BorderColor.ColorSchemePart = eColorSchemePart.PanelBorder;
            this.panelButtons.Style.ForeColor.ColorSchemePart = eColorSchemePart.PanelText;
            this.panelButtons.Style.GradientAngle = 90;
            this.panelButtons.TabIndex = 2;
            // 
            // buttonWizardCancel
            // 
            this.buttonWizardCancel.AccessibleRole = AccessibleRole.PushButton;
            this.buttonWizardCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.buttonWizardCancel.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonWizardCancel.ColorTable = eButtonColor.OrangeWithBackground;
            this.buttonWizardCancel.Location = new Point(454, 11);
            this.buttonWizardCancel.Name = "buttonWizardCancel";
            this.buttonWizardCancel.Size = new Size(75, 23);
            this.buttonWizardCancel.TabIndex = 3;
            this.buttonWizardCancel.Text = "buttonWizardCancel";
            this.buttonWizardCancel.Click += new EventHandler(this.buttonCancel_Click);
            // 
            // buttonWizardNext
            // 
            this.buttonWizardNext.AccessibleRole = AccessibleRole.PushButton;
            this.buttonWizardNext.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.buttonWizardNext.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonWizardNext.ColorTable = eButtonColor.OrangeWithBackground;
            this.buttonWizardNext.Location = new Point(363, 11);
            this.buttonWizardNext.Name = "buttonWizardNext";
            this.buttonWizardNext.Size = new Size(75, 23);
            this.buttonWizardNext.TabIndex = 2;
            this.buttonWizardNext.Text = "buttonWizardNext";
            this.buttonWizardNext.Click += new EventHandler(this.buttonNext_Click);
            // 
            // buttonWizardBack
            // 
            this.buttonWizardBack.AccessibleRole = AccessibleRole.PushButton;
            this.buttonWizardBack.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.buttonWizardBack.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonWizardBack.ColorTable = eButtonColor.OrangeWithBackground;
            this.buttonWizardBack.Location = new Point(284, 11);
            this.buttonWizardBack.Name = "buttonWizardBack";
            this.buttonWizardBack.Size = new Size(75, 23);
            this.buttonWizardBack.TabIndex = 1;
            this.buttonWizardBack.Text = "buttonWizardBack";
            this.buttonWizardBack.Click += new EventHandler(this.buttonBack_Click);
            // 
            // panelMain
            // 
            this.panelMain.BackColor = Color.White;
            this.panelMain.Dock = DockStyle.Fill;
            this.panelMain.ForeColor = Color.Black;
            this.panelMain.Location = new Point(0, 64);
            this.panelMain.Name = "panelMain";
            this.panelMain.Size = new Size(542, 249);
            this.panelMain.TabIndex = 3;
            // 
            // panelHeader
            // 
            this.panelHeader.BackColor = Color.White;
            this.panelHeader.BorderBottom = true;
            this.panelHeader.BorderBottomLineColor = Color.Black;
            this.panelHeader.BorderRight = false;
            this.panelHeader.BorderRightLineColor = Color.White;
            this.panelHeader.BorderRightPadding = 0;
            this.panelHeader.Controls.Add(this.labelHeader2);
            this.panelHeader.Controls.Add(this.labelHeader1);
            this.panelHeader.Dock = DockStyle.Top;
            this.panelHeader.ForeColor = Color.Black;
            this.panelHeader.Location = new Point(0, 0);
            this.panelHeader.Name = "panelHeader";
            this.panelHeader.Size = new Size(542, 64);
            this.panelHeader.TabIndex = 1;
            // 
            // labelHeader2
            // 
            this.labelHeader2.AutoSize = true;
            this.labelHeader2.Location = new Point(41, 26);
            this.labelHeader2.Name = "labelHeader2";
            this.labelHeader2.Size = new Size(70, 13);
            this.labelHeader2.TabIndex = 2;
            this.labelHeader2.Text = "labelHeader2";
            // 
            // labelHeader1
            // 
            this.labelHeader1.AutoSize = true;
            this.labelHeader1.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
            this.labelHeader1.Location = new Point(18, 11);
            this.labelHeader1.Name = "labelHeader1";
            this.labelHeader1.Size = new Size(82, 13);
            this.labelHeader1.TabIndex = 1;
            this.labelHeader1.Text = "labelHeader1";
            // 
            // WizardStateBase
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = SystemColors.ControlDark;
            this.Controls.Add(this.panelMain);
            this.Controls.Add(this.panelHeader);
            this.Controls.Add(this.panelButtons);
            this.Name = "WizardStateBase";
            this.Size = new Size(542, 360);
            this.panelButtons.ResumeLayout(false);
            this.panelHeader.ResumeLayout(false);
            this.panelHeader.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion

    }
}
