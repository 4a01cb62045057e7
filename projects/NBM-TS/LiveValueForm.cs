/*
 * A resizable, non-modal window shows one live reading in large type. SetValueAct converts and
 * formats the value and splits it into a number label and a unit label. The Resize handler scales
 * the fonts relative to the size captured in the constructor, and CalcLabel lays out the three
 * labels. When the user closes the window it is only hidden and LiveValueFormHideChanged is
 * raised; FormShow brings it back with the owner given at construction. Any other close reason
 * raises LiveValueFormQuitChanged and lets the window close.
 */
namespace Jalvanor.NBM_TS
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using Jalvanor.Constants.NBM;

    public class LiveValueForm : Office2007FormCustom
    {
	    /// <summary>
	    /// These fields are static, so all instances share the reference sizes and this flag, and
	    /// each constructor overwrites them; the flag stays set once the first window has been
	    /// built.
	    /// </summary>
	    private static bool m_bInitialComponents;
	    private static int m_DefaultWidth;
	    private static int m_DefaultHeight;
	    private static float m_DefaultActValueFontSize;
	    private static float m_DefaultUnitFontSize;
	    private static Font m_DefaultFont;
	    private static IWin32Window m_Owner;
	    private Label labelActValue;
	    private Label labelUnit;
	    private Label labelText;
	    private static int m_nInd;

	    public event LiveValueFormQuitChangedDelegate LiveValueFormQuitChanged;
	    public event LiveValueFormHideChangedDelegate LiveValueFormHideChanged;

        /// <summary> 
        /// Initialisiert die Klasse <see cref="LiveValueForm" />.
        /// </summary>
        /// ----------------------------------------------------------------------------- 
        public LiveValueForm(IWin32Window owner)
        {
            this.InitializeComponent();

            this.Text = CDictionary.GetDictionaryEntry("LiveValueFormTitle");

            this.labelText.Text = CDictionary.GetDictionaryEntry("ACT");

	        m_DefaultWidth = this.Size.Width;
	        m_DefaultHeight = this.Size.Height;
	        m_DefaultActValueFontSize = this.labelActValue.Font.Size;
	        m_DefaultUnitFontSize = this.labelUnit.Font.Size;
	        m_DefaultFont = this.labelActValue.Font;

	        this.CalcLabel();

	        m_Owner = owner;

	        m_bInitialComponents = true;
        }

	    /// <summary>
	    /// For a shaped probe the value is shown unconverted as a percentage; otherwise it is
	    /// converted from eUnit to eTempUnit and formatted in eTempResultsFormat.
	    /// </summary>
	    public void SetValueAct(float fActValue, bool fIsShapedProbe, teNBM eUnit, teNBM eTempUnit, teNBM eTempResultsFormat)
	    {
		    m_nInd++;
		    double value = fActValue;

		    this.labelActValue.Visible = true;
		    this.labelUnit.Visible = true;
		    this.labelText.Visible = true;

		    string formatedvalue;
	        double result = 0;
		    if (fIsShapedProbe)
	        {
		        result = value;
		        formatedvalue = CSharedObjects.PercentValueToString(result);
	        }
	        else
	        {
		        result = CSharedObjects.UnitConversion(value, eUnit, eTempUnit);
		        formatedvalue = CSharedObjects.TriadValueGraphToString(result, eTempUnit, eTempResultsFormat);
	        }

	        // Expects the formatted text to be a number and a unit separated by a space: "12.5
	        // xyz" gives "12.5" and "xyz", and anything after a second space is dropped.
	        string[] parts = formatedvalue.Split(new char[] { ' ' });
	        this.labelActValue.Text = parts[0];
	        this.labelUnit.Text = parts[1];
	    }

	    /// <summary>
	    /// Works from the outer window size. The number and unit labels are half the height and
	    /// start a quarter of the way down; the caption label fills the top quarter above the unit.
	    /// The number gets 75% of the width and the unit and caption get the rest. Example: 800x400
	    /// gives number 600x200 at (0,100), unit 200x200 at (600,100) and caption 200x100 at
	    /// (600,0).
	    /// </summary>
	    private void CalcLabel()
	    {
		    int actualheight = this.Size.Height / 2;

		    int texttactualheight = this.Size.Height / 4;

		    this.labelActValue.Height = actualheight;
		    this.labelUnit.Height = actualheight;
		    this.labelText.Height = texttactualheight;

		    float aktwidth = this.Size.Width * 0.75f;

		    this.labelActValue.Width = (int)aktwidth;
		    this.labelUnit.Width = this.Size.Width - this.labelActValue.Width;
		    this.labelText.Width = this.labelUnit.Width;

		    this.labelActValue.Location = new Point(0, texttactualheight);
		    this.labelUnit.Location = new Point(this.labelActValue.Width, texttactualheight);
		    this.labelText.Location = new Point(this.labelActValue.Width, 0);
	    }

	    private void LiveValueForm_Resize(object sender, System.EventArgs e)
	    {
		    // Skipped until the constructor has captured the reference sizes.
		    if (!m_bInitialComponents) return;

		    // Fonts scale with width only. At the constructor's width the number font is three
		    // times its designer size and the unit and caption fonts are 1.5 times theirs (27.75
		    // becomes 83.25, 18 becomes 27); doubling the width doubles both.
		    float fontratio = (float)this.Size.Width / (float)m_DefaultWidth;

		    var font = this.labelActValue.Font;
		    var newsize = m_DefaultActValueFontSize * fontratio * 3;

		    this.labelActValue.Font = new Font(font.Name, newsize, font.Style, font.Unit, font.GdiCharSet, font.GdiVerticalFont);
		    if (this.labelActValue.Font != font) font.Dispose();      // an equal font is not taken over

		    font = this.labelUnit.Font;
		    var textfont = this.labelText.Font;

		    newsize = m_DefaultUnitFontSize * fontratio * 1.5f;

		    this.labelUnit.Font = new Font(font.Name, newsize, font.Style, font.Unit, font.GdiCharSet, font.GdiVerticalFont);
		    // The caption label takes the unit label's font family and style, not its own.
		    this.labelText.Font = new Font(font.Name, newsize, font.Style, font.Unit, font.GdiCharSet, font.GdiVerticalFont);
		    if (this.labelUnit.Font != font) font.Dispose();
		    if (this.labelText.Font != textfont) textfont.Dispose();

		    this.CalcLabel();
	    }

	    public void FormHide()
	    {
		    this.Hide();
	    }

	    public void FormShow()
	    {
		    this.Show(m_Owner);
	    }

	    private void LiveValueForm_FormClosing(object sender, FormClosingEventArgs e)
	    {
		    if (e.CloseReason == CloseReason.UserClosing)
		    {
			    this.FormHide();
			    if (this.LiveValueFormHideChanged != null)
				    this.LiveValueFormHideChanged(EventArgs.Empty);
			    // Cancelling the close keeps the window and its labels alive for the next
			    // FormShow.
			    e.Cancel = true;
		    }
		    else
		    {
			    if (this.LiveValueFormQuitChanged != null)
				    this.LiveValueFormQuitChanged(EventArgs.Empty);
		    }
	    }

	    private void LiveValueForm_FormClosed(object sender, FormClosedEventArgs e)
	    {
	    }

	    private void InitializeComponent()
	    {
		    ComponentResourceManager resources = new ComponentResourceManager(typeof(LiveValueForm));
		    this.labelActValue = new Label();
		    this.labelUnit = new Label();
		    this.labelText = new Label();
		    this.SuspendLayout();

		    this.labelActValue.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
		    this.labelActValue.BackColor = Color.Transparent;
		    this.labelActValue.Font = new Font("Microsoft Sans Serif", 27.75f, FontStyle.Regular, GraphicsUnit.Point, (byte)0);
		    this.labelActValue.ForeColor = Color.Black;
		    this.labelActValue.Location = new Point(12, 83);
		    this.labelActValue.Name = "labelActValue";
		    this.labelActValue.Size = new Size(247, 165);
		    this.labelActValue.TabIndex = 5;
		    this.labelActValue.Text = "labelActValue";
		    this.labelActValue.TextAlign = ContentAlignment.MiddleCenter;
		    this.labelActValue.Visible = false;

		    this.labelUnit.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Right;
		    this.labelUnit.BackColor = Color.Transparent;
		    this.labelUnit.Font = new Font("Microsoft Sans Serif", 18f, FontStyle.Regular, GraphicsUnit.Point, (byte)0);
		    this.labelUnit.ForeColor = Color.Black;
		    this.labelUnit.Location = new Point(228, 83);
		    this.labelUnit.Name = "labelUnit";
		    this.labelUnit.Size = new Size(449, 165);
		    this.labelUnit.TabIndex = 7;
		    this.labelUnit.Text = "labelUnit";
		    this.labelUnit.TextAlign = ContentAlignment.MiddleCenter;
		    this.labelUnit.Visible = false;

		    this.labelText.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Right;
		    this.labelText.BackColor = Color.Transparent;
		    this.labelText.Font = new Font("Microsoft Sans Serif", 18f, FontStyle.Regular, GraphicsUnit.Point, (byte)0);
		    this.labelText.ForeColor = Color.Black;
		    this.labelText.Location = new Point(233, 9);
		    this.labelText.Name = "labelText";
		    this.labelText.Size = new Size(458, 97);
		    this.labelText.TabIndex = 9;
		    this.labelText.Text = "labeltext";
		    this.labelText.TextAlign = ContentAlignment.BottomCenter;
		    this.labelText.Visible = false;

		    this.AutoScaleDimensions = new SizeF(6f, 13f);
		    this.AutoScaleMode = AutoScaleMode.Font;
		    this.BackColor = Color.White;
		    this.ClientSize = new Size(716, 291);
		    this.Controls.Add(this.labelText);
		    this.Controls.Add(this.labelUnit);
		    this.Controls.Add(this.labelActValue);
		    this.Icon = (Icon)resources.GetObject("$this.Icon");
		    this.MinimizeBox = false;
		    this.MinimumSize = new Size(500, 300);
		    this.Name = "LiveValueForm";
		    this.StartPosition = FormStartPosition.CenterParent;
		    this.Text = "Act Value ";
		    this.FormClosed += new FormClosedEventHandler(this.LiveValueForm_FormClosed);
		    this.FormClosing += new FormClosingEventHandler(this.LiveValueForm_FormClosing);
		    this.Resize += new EventHandler(this.LiveValueForm_Resize);
		    this.ResumeLayout(false);
	    }
    }
}
