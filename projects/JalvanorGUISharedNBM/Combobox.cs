/*
 * Presents a selection as a label beside a drop-down button, backed by a hidden ComboBox that is
 * shown and dropped down only while the user picks an entry. The DataSource setter appends
 * value/display pairs to an internal array and adds their texts to the hidden list in the same
 * order, so a list index is also an array index. A pick in the hidden list updates the stored
 * index and the label text, then raises SelectedComboboxItemChanged. SelectedValue sets the same
 * state without raising the event, and Clear resets the array, list, label and index together.
 */
using System;
using System.Data.Common;
using System.Drawing;
using System.Windows.Forms;
using DevComponents.DotNetBar;

namespace Jalvanor.NBM_TS
{
    /// <summary>
    /// Summary description for Combobox.
    /// </summary>
    public class Combobox : System.Windows.Forms.UserControl
    {
        #region Fields

        #region Fields
        private bool     m_fBorderBottom            = false;    //  Flag for a Border on the Bottom Side of the Control
        private Color    m_BorderBottomColor        = Color.White;
        /// <summary>
        /// -1 means nothing is selected; any other value indexes both m_aDataSource and the hidden
        /// list.
        /// </summary>
        private int      m_nSelectedIndex           = -1;       // Item that is selected
        /// <summary>
        /// Lowered only around a programmatic SelectedIndex write, so the hidden list's change
        /// handler then skips its work.
        /// </summary>
        private bool     m_fIndexUserChanged        = true;     // if this flag is true event SelectedIndexChanged will be called
        private CValueDisplayPair[] m_aDataSource;              // Array that Signs all objects in the Combo Box
        /// <summary>
        /// Color.Empty marks that the original back color has not been captured yet; it is captured
        /// on the first hover and kept from then on.
        /// </summary>
        private Color   m_StoreColorBG = Color.Empty;                      //  Storing Background color
        #endregion Fields

        #region Child Controls

        private System.Windows.Forms.ComboBox    m_Combobox;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label labelValue;
        private DevComponents.DotNetBar.ButtonX buttonDropDown;

        #endregion Child Controls

        #endregion

        #region Construction and destruction
        public Combobox()
        {

            // This call is required by the Windows.Forms Designer.
            InitializeComponent();

            if(this.DesignMode)
                return;
            // The list is visible only while dropped down; it is hidden again when the drop-down
            // closes.
            m_Combobox  = new System.Windows.Forms.ComboBox();
            this.Controls.Add(m_Combobox);
            m_Combobox.Dock = DockStyle.None;
            m_Combobox.Visible = false;
            // Sent behind the label and the button so that, while hidden or placed, it never
            // covers them.
            m_Combobox.SendToBack();
            m_Combobox.SelectedIndexChanged += m_Combobox_SelectedIndexChanged;
            m_Combobox.DropDownClosed       += m_Combobox_DropDownClosed;
        }


        //  Painting the Control with the Border
        protected override void OnPaint(System.Windows.Forms.PaintEventArgs e)
        {
            base.OnPaint(e);
            // Drawn after the base paint so the line lies on top, along the last pixel row (Height
            // - 1) across the full width.
            if(m_fBorderBottom)
            {
                Pen BorderBottomPen = new Pen(m_BorderBottomColor);
                e.Graphics.DrawLine(BorderBottomPen, 0,this.Height-1,this.Width, this.Height - 1);
                BorderBottomPen.Dispose();

            }
        }   
        public Color BorderBottomLineColor
        {
            get {return m_BorderBottomColor;}
            set {m_BorderBottomColor = value; }
        }

        public bool BorderBottom
        {
            get
            {
                return m_fBorderBottom;
            }
            set
            {
                // Read on every paint; the setter does not invalidate, so the change shows on the
                // next repaint.
                m_fBorderBottom = value;
            }
        }


        public ValueType SelectedValue
        {
            set
            {
                // A null value or no data leaves nothing selected, and the label and hidden list
                // are not touched.
                if(value == null || m_aDataSource == null)
                {
                    m_nSelectedIndex = -1;
                    return;
                }
                for(int i = 0; i < m_aDataSource.Length; i++)
                {
                    // Compared with Equals, so the first matching entry wins; values {1,2,2} and
                    // value 2 select index 1.
                    if(m_aDataSource[i].Value.Equals(value))
                    {
                        m_nSelectedIndex            = i;
                        // The flag is lowered around the list write so the change handler raises
                        // no SelectedComboboxItemChanged; the label is set here instead.
                        m_fIndexUserChanged         = false;
                        m_Combobox.SelectedIndex    = i;
                        m_fIndexUserChanged         = true;
                        labelValue.Text             = m_aDataSource[i].DisplayString;
                        return;
                    }
                    // Runs after each entry that does not match, so when nothing matches the index
                    // ends at -1 while the label and list keep what they showed.
                    m_nSelectedIndex    = -1;
                }
            }
            get
            {
                // An index past the array end also gives null, the same as no selection.
                if(m_nSelectedIndex == -1 || m_aDataSource == null|| m_nSelectedIndex >= m_aDataSource.Length)
                    return null;

                return m_aDataSource[m_nSelectedIndex].Value;
            }
        }


        public CValueDisplayPair[] DataSource
        {
            set
            {
                // Assigning null empties the control through Clear.
                if(value == null)
                {
                    Clear();
                    return;
                }

                //add any already existing items
                if(m_aDataSource != null)
                {
                    // New pairs are appended, not substituted: with 3 stored and 2 new pairs the
                    // array grows to 5 and the new ones take indexes 3 and 4, matching their list
                    // positions.
                    CValueDisplayPair[] m_temp = new CValueDisplayPair[m_aDataSource.Length
                                                    +value.Length];
                    System.Array.Copy(m_aDataSource,0,m_temp,0,m_aDataSource.Length);
                    System.Array.Copy(value,0,m_temp,m_aDataSource.Length,value.Length);
                    m_aDataSource = m_temp;
                }
                else
                    m_aDataSource = value;

                // Only the new pairs are added, because the earlier ones are already in the list.
                foreach(CValueDisplayPair cvp in value)
                    m_Combobox.Items.Add(cvp.DisplayString);
            }
        }

        public System.Array GetValues(System.Type type)
        {
            // Only the first value's exact runtime type is checked; with no data or another type
            // an empty array of the requested type comes back.
            if(m_aDataSource == null || m_aDataSource.Length == 0 || m_aDataSource[0].Value.GetType() != type)
                return System.Array.CreateInstance(type,0);
            // SetValue throws if a later value does not fit the element type, and the catch turns
            // that into an empty array.
            try
            {
                System.Array m_temp = System.Array.CreateInstance(type,m_aDataSource.Length);
                for(int i=0; i<m_temp.Length; i++)
                {
                    m_temp.SetValue(m_aDataSource[i].Value,i);
                }
                return m_temp;
            }
            catch
            {
                return System.Array.CreateInstance(type,0);
            }
        }

        public void Clear()
        {
            labelValue.Text = string.Empty;
            m_aDataSource       = null;
            m_Combobox.Items.Clear();
            // Resetting the index makes SelectedValue return null after a clear.
            m_nSelectedIndex    = -1;
        }

       #endregion
        #region Events and deleagates

        /// <summary>
        /// Raised only for picks made in the drop-down, with this control as sender and
        /// EventArgs.Empty.
        /// </summary>
        public event SelectedComboboxItemChangedDelegate SelectedComboboxItemChanged;

        private void buttonDropDown_Click(object sender, System.EventArgs e)
        {
            buttonDropDown_ClickHelper();   
        }
        private void buttonDropDown_ClickHelper()
        {
            // The list takes the whole control width so the drop-down spans the label and the
            // button.
            m_Combobox.Width            = this.Width;

            Rectangle   screenBounds    = System.Windows.Forms.Screen.FromControl(this).Bounds;
            Point       p               = this.labelValue.Location;
            p       = PointToScreen(p);

            int maxItemsHeight;
            // Counts the item rows capped at MaxDropDownItems; 3 items with a cap of 8 give 3
            // rows.
            if(m_Combobox.Items.Count < m_Combobox.MaxDropDownItems)
                maxItemsHeight  = m_Combobox.Items.Count;
            else
                maxItemsHeight = m_Combobox.MaxDropDownItems;

            int itemsHeight = m_Combobox.ItemHeight * maxItemsHeight;

            Point lo = new Point();
            lo.X            = 0;
            
            // With ItemHeight 15 and 3 rows the list needs 45 pixels; if the label's screen Y plus
            // the control height plus 45 exceeds the screen bottom, the box sits at the top,
            // otherwise its bottom aligns with the control's bottom.
            if(p.Y + Height + itemsHeight  > screenBounds.Bottom)   //  Not Enough room below ctrl for the list
                lo.Y    = 0;
            else
                lo.Y    = Height - m_Combobox.Height;

            m_Combobox.Location     = lo;
            m_Combobox.Visible      = true;
            // Dropping it down in code opens the list at once, and the focus call sends keyboard
            // input to it.
            m_Combobox.DroppedDown  = true;
            m_Combobox.Focus();
        }

        private void m_Combobox_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if(m_fIndexUserChanged)
            {
                m_nSelectedIndex    = m_Combobox.SelectedIndex;
                // Looks the list index up directly in m_aDataSource, which relies on both holding
                // the entries in the same order.
                labelValue.Text     = m_aDataSource[m_nSelectedIndex].DisplayString;
                if(SelectedComboboxItemChanged != null)
                    SelectedComboboxItemChanged(this,EventArgs.Empty);
            }
        }
        private void m_Combobox_DropDownClosed(object sender, System.EventArgs e)
        {
            // Hiding the list again leaves only the label and the button visible.
            this.m_Combobox.Visible = false;
        }
        private void labelValue_Click(object sender, System.EventArgs e)
        {
            buttonDropDown_ClickHelper();
        }
        private void Label_MouseEnter(object sender, System.EventArgs e)
        {
            // Captured only once, so a later enter cannot store the hover color as the original.
            if (m_StoreColorBG == Color.Empty)
            {
                m_StoreColorBG = this.BackColor;
            }
            this.BackColor = buttonDropDown.ColorScheme.ItemHotBackground;

        }

        private void Label_MouseLeave(object sender, System.EventArgs e)
        {
            // Puts back the color captured on the first enter.
            this.BackColor = m_StoreColorBG;
        }
        #endregion

        #region Component Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if (components != null) 
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }
        #endregion

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.labelValue = new System.Windows.Forms.Label();
            this.buttonDropDown = new DevComponents.DotNetBar.ButtonX();
            this.SuspendLayout();
            // 
            // labelValue
            // 
            this.labelValue.AutoEllipsis = true;
            this.labelValue.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelValue.Location = new System.Drawing.Point(0, 0);
            this.labelValue.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.labelValue.Name = "labelValue";
            this.labelValue.Size = new System.Drawing.Size(128, 25);
            this.labelValue.TabIndex = 1;
            this.labelValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.labelValue.MouseLeave += new System.EventHandler(this.Label_MouseLeave);
            this.labelValue.Click += new System.EventHandler(this.labelValue_Click);
            this.labelValue.MouseEnter += new System.EventHandler(this.Label_MouseEnter);
            // 
            // buttonDropDown
            // 
            this.buttonDropDown.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonDropDown.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonDropDown.Dock = System.Windows.Forms.DockStyle.Right;
            this.buttonDropDown.Font = new System.Drawing.Font("Webdings", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(2)));
            this.buttonDropDown.Location = new System.Drawing.Point(128, 0);
            this.buttonDropDown.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            this.buttonDropDown.Name = "buttonDropDown";
            this.buttonDropDown.Size = new System.Drawing.Size(22, 25);
            this.buttonDropDown.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeXP;
            this.buttonDropDown.TabIndex = 0;
            this.buttonDropDown.Text = "6";
            this.buttonDropDown.Click += new System.EventHandler(this.buttonDropDown_Click);
            // 
            // Combobox
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(9F, 20F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.labelValue);
            this.Controls.Add(this.buttonDropDown);
            this.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            this.Name = "Combobox";
            this.Size = new System.Drawing.Size(150, 25);
            this.ResumeLayout(false);
        }
        #endregion

    }
}
