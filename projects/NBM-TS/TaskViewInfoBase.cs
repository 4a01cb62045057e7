/*
 * Shows the current dataset's comment, location text and up to four images, and opens a chosen web
 * map service at the dataset's GPS position. DatasetToDisplayChanged resets the site buttons and,
 * only while m_fActive is set, DisplayDataset copies the dataset into the controls. Text edits go
 * back to the dataset when a text box loses focus. Every image menu item and delete button is
 * routed through SetImageHelper, which picks the slot from the sender. Map services come from
 * numbered dictionary entries, and the combobox value indexes m_alMapURLs. TRACE is defined so the
 * Trace calls in this file are compiled in.
 */
#define TRACE

using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.Collections;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;
using DevComponents.DotNetBar;

using Jalvanor.Datasets.NBM;
using Jalvanor.Site;


namespace Jalvanor.NBM_TS
{
	/// <summary>This TaskView shows NBM dataset info, comment and image in a big size (power finder, 20th Dec 2006)</summary>
    public class TaskViewInfoBase : TaskViewDatasetBase
    {
        // fields set from outside
        protected bool m_fActive;

        // other fields
        private string m_strCommentBeforeEnter = String.Empty;          // content of textBoxComment when getting focus
        /// <summary>
        /// Also read by textBoxLocation_TextChanged: the learn button is enabled only when the
        /// typed text differs from this snapshot.
        /// </summary>
        private string m_strLocationBeforeEnter = String.Empty;         // content of textBoxLocation when getting focus
        /// <summary>
        /// Filled in AssignMultilingualTexts and drawn by pictureBoxImage_Paint in the centre of
        /// every empty image box.
        /// </summary>
        private string m_strNoImage;                                    // label text "No image"

        /// <summary>
        /// Parallel to the combobox entries: each entry's value is the index of its URL here. The
        /// list is replaced on every FillComboboxServices call, so indexes always start at 0.
        /// </summary>
        private List<string> m_alMapURLs;

        /// <summary>
        /// The enabled globe and the grayed copy made from it in the constructor, swapped by
        /// DisplayDataset depending on whether the dataset has GPS data.
        /// </summary>
        private Image m_GlobeEnabled = Properties.Resources.Globe_32;
        private Image m_GlobeDisabled;

        // flag indicating if the LOCATION TextBox has a focus and its text is modified by typing
        // info: TextChanged() is called not only by typing.
        private bool m_fLocationUserModified = false;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label labelDSInfoComment;
        private System.Windows.Forms.Panel panelInfoMain;
        private System.Windows.Forms.TextBox textBoxComment;
        private System.Windows.Forms.Label labelDSInfoLocation;
        private System.Windows.Forms.TextBox textBoxLocation;
        private System.Windows.Forms.PictureBox pictureBoxImage1;
        private System.Windows.Forms.PictureBox pictureBoxImage2;
        private DevComponents.DotNetBar.ButtonX buttonImage1Add;
        private DevComponents.DotNetBar.ButtonX buttonImage2Add;
        private DevComponents.DotNetBar.ButtonX buttonImage1Del;
        private DevComponents.DotNetBar.ButtonX buttonImage2Del;
        private DevComponents.DotNetBar.ButtonItem buttonItemImage2_Clipboard;
        private DevComponents.DotNetBar.ButtonItem buttonItemImage1_Clipboard;
        private DevComponents.DotNetBar.ButtonItem buttonItemImage1_File;
        private DevComponents.DotNetBar.ButtonItem buttonItemImage2_File;
        private System.Windows.Forms.OpenFileDialog openFileDialogImage;
        private PictureBox pictureBoxImage3;
        private ButtonX buttonImage3Del;
        private ButtonX buttonImage3Add;
        private ButtonItem buttonItemImage3_Clipboard;
        private ButtonItem buttonItemImage3_File;
        private PictureBox pictureBoxImage4;
        private ButtonX buttonImage4Add;
        private ButtonItem buttonItemImage4_Clipboard;
        private ButtonItem buttonItemImage4_File;
        private ButtonX buttonImage4Del;
        private PictureBox pictureBoxGlobe;
        private Label labelDSInfoWebbrowser;
        private Combobox comboboxServices;
        private System.Windows.Forms.PictureBox pictureBoxAttention;
        private System.Windows.Forms.Label labelInfoCopyRight;
        private ButtonX buttonDSInfoLearnSite;
        private ButtonX buttonEditSitesList;

		/// <summary>
		/// InitializeComponent must run first because every later line uses controls it creates.
		/// The view starts out looking as if no dataset were loaded; DisplayDataset shows the panel
		/// later.
		/// </summary>
		public TaskViewInfoBase()
		{
            InitializeComponent();

            // calculate grayed out Images
            m_GlobeDisabled = GetGrayedImage(m_GlobeEnabled);

            // The image file dialog starts in the user's personal documents folder.
            openFileDialogImage.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            
            LabelMsgsVisible    = false;
            DatasetHeaderVisible = false;
            panelInfoMain.Visible = false;

            // assign resource images
            buttonImage1Add.Image = Properties.Resources.ImageAdd;
            buttonImage2Add.Image = Properties.Resources.ImageAdd;
            buttonImage3Add.Image = Properties.Resources.ImageAdd;
            buttonImage4Add.Image = Properties.Resources.ImageAdd;
            buttonImage1Del.Image = Properties.Resources.ImageDelete;
            buttonImage2Del.Image = Properties.Resources.ImageDelete;
            buttonImage3Del.Image = Properties.Resources.ImageDelete;
            buttonImage4Del.Image = Properties.Resources.ImageDelete;
            pictureBoxAttention.Image = Properties.Resources.Attention;
		}

        // Creates a grayed copy of the given image
        private Image GetGrayedImage(Image image)
        {
            // The clone has the source's size and pixel format and serves only as the drawing
            // target. The source is drawn onto it again through the gray matrix, so every pixel is
            // overwritten.
            Image img = (Image)image.Clone();
            Graphics offScreenGraphics = Graphics.FromImage(img);

            ImageAttributes ia = new ImageAttributes();
            ColorMatrix cm = new ColorMatrix();

            // A new ColorMatrix starts as the identity. Setting these nine cells makes each output
            // channel one third of R+G+B, while alpha stays unchanged. For example, pixel
            // (90,30,0) becomes 30+10+0 = 40 in every channel, giving gray (40,40,40).
            cm.Matrix00 = 0.33333333f;    // Red
            cm.Matrix01 = 0.33333333f;    // Green
            cm.Matrix02 = 0.33333333f;    // Blue

            cm.Matrix10 = 0.33333333f;    // Red
            cm.Matrix11 = 0.33333333f;    // Green
            cm.Matrix12 = 0.33333333f;    // Blue

            cm.Matrix20 = 0.33333333f;    // Red
            cm.Matrix21 = 0.33333333f;    // Green
            cm.Matrix22 = 0.33333333f;    // Blue

            ia.SetColorMatrix(cm);
            
            // Draws the original image, not the clone, so the matrix is applied to unmodified
            // pixels over the full rectangle.
            offScreenGraphics.DrawImage(image, new Rectangle(0, 0, image.Width, image.Height), 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, ia);
            offScreenGraphics.Dispose();
            return img;
        }

        /// <summary>override base class resets the window text based on a multi-lingual text resource</summary>
        public override string Caption
        {
            // Looked up on every read, so the caption follows the current dictionary language.
            get { return CDictionary.GetDictionaryEntry("TVInfoCaption"); }
        }

        /// <summary>Assigns the multilingual texts to the controls and refills the map services</summary>
        protected override void AssignMultilingualTexts()
        {
            // Base texts first, then this view's own controls.
            base.AssignMultilingualTexts();

            // Stored rather than assigned to a control because the paint handler draws this text
            // itself.
            m_strNoImage = CDictionary.GetDictionaryEntry("labelDSInfoNoImage");

            // The two menu texts are shared by all four image slots.
            string strText = CDictionary.GetDictionaryEntry("buttonItemImageAddClipboard");
            buttonItemImage1_Clipboard.Text = strText;
            buttonItemImage2_Clipboard.Text = strText;
            buttonItemImage3_Clipboard.Text = strText;
            buttonItemImage4_Clipboard.Text = strText;

            strText = CDictionary.GetDictionaryEntry("buttonItemImageAddFile");
            buttonItemImage1_File.Text = strText;
            buttonItemImage2_File.Text = strText;
            buttonItemImage3_File.Text = strText;
            buttonItemImage4_File.Text = strText;

            // For these controls the dictionary key is the control's own Name.
            labelDSInfoComment.Text = CDictionary.GetDictionaryEntry(labelDSInfoComment.Name);
            labelDSInfoLocation.Text = CDictionary.GetDictionaryEntry(labelDSInfoLocation.Name);
            buttonDSInfoLearnSite.Text = CDictionary.GetDictionaryEntry(buttonDSInfoLearnSite.Name);
            buttonEditSitesList.Text = CDictionary.GetDictionaryEntry(buttonEditSitesList.Name);
            labelDSInfoWebbrowser.Text = CDictionary.GetDictionaryEntry(labelDSInfoWebbrowser.Name);
            labelInfoCopyRight.Text = CDictionary.GetDictionaryEntry(labelInfoCopyRight.Name);

            // Rebuilding the services here keeps the combobox names in the current language.
            FillComboboxServices();
        }

        /// <summary>Clears all PictureBoxes</summary>
        protected void ClearPictureBoxes()
        {
            pictureBoxImage1.Image = null;
            pictureBoxImage2.Image = null;
            pictureBoxImage3.Image = null;
            pictureBoxImage4.Image = null;
        }

        /// <summary>
        /// Build comboBoxServices and m_alMapURLs from string resource.
        /// </summary>
        private void FillComboboxServices()
        {
            // local variables
            ArrayList alComboEntries = new ArrayList();
            // A fresh list each time keeps URL indexes aligned with the newly built combo entries.
            m_alMapURLs = new List<string>();
            // format is Name|URL, where the URL may contain further separators
            char[] acSeparators = {'|'};

            try
            {
                // Probes keys MapService01 through MapService98 using a two-digit format. A
                // missing number is skipped, not treated as the end, and 99 is never tried.
                for (int i = 1; i < 99; i++)
                {
                    if (CDictionary.ContainsKey("MapService" + i.ToString("00")))
                    {
                        // Split breaks the entry at every '|', including any inside the URL.
                        string[] astrParts = CDictionary.GetDictionaryEntry("MapService" + i.ToString("00")).Split(acSeparators);
                        // Entries with no '|' are ignored. Extra parts are glued back onto the
                        // URL: "Name|x|y" splits into ["Name","x","y"], and [1] becomes "x|y".
                        if (astrParts.Length >= 2)      // [0] Name, [1] URL
                        {
                            // re-join URL parts that contained the separator
                            for (int j = 2; j < astrParts.Length; j++ )
                                astrParts[1] += "|" + astrParts[j];

                            // add the new part, its value is the index of the URL
                            CValueDisplayPair MePair = new CValueDisplayPair(m_alMapURLs.Count, astrParts[0]);
                            // The pair's value is the list count before the URL is added, so the
                            // first valid service gets value 0, the next 1, and so on.
                            alComboEntries.Add(MePair);

                            // add the URL
                            m_alMapURLs.Add(astrParts[1]);
                        }
                    }
                }
            }
			catch 
			{
                // Any exception ends the scan; services collected before it are still shown.
                Trace.WriteLine("0092");
                Trace.Flush();
			}

            // services found
            if (alComboEntries.Count > 0)
            {
                // fill Combobox
                comboboxServices.DataSource = (CValueDisplayPair[])alComboEntries.ToArray(typeof(CValueDisplayPair));
                // Selects the first service. If no service was found, the combobox keeps whatever
                // DataSource it had before.
                comboboxServices.SelectedValue = 0;
            }
        }


        /// <summary>Display the GPS info for the current dataset</summary>
        public override void DatasetToDisplayChanged(CDataset Dataset)
        {
			// The base call comes first because DisplayDataset reads m_DatasetToDisplay.
			base.DatasetToDisplayChanged(Dataset);
            // Learning a site stays off for every new dataset until the user types a new location.
            buttonDSInfoLearnSite.Enabled = false;
            // Editing the site list needs a dataset that has GPS data.
            buttonEditSitesList.Enabled = Dataset != null && Dataset.DatasetHeader.HasGPS;
            // An inactive view keeps its previous content.
            if (m_fActive) DisplayDataset();
        }

        /// <summary>Display the GPS info for the current dataset</summary>
        protected void DisplayDataset()
        {
            // With no dataset, the header and panel are hidden and only the message label shows.
            if (m_DatasetToDisplay == null)
            {
                // Display a short label, that no dataset is loaded
                DatasetHeaderVisible = false;
                panelInfoMain.Visible = false;
                LabelMsgsVisible = true;
            }
            else
            {
                // Update text box content
                textBoxComment.Text = m_DatasetToDisplay.TextComment;
                // Setting Text here raises TextChanged, but m_fLocationUserModified keeps that
                // from enabling the learn button.
                textBoxLocation.Text = m_DatasetToDisplay.Address;

                // true, if used Dataset has GPS Info
                bool fDataSetHasGPS = m_DatasetToDisplay.DatasetHeader.HasGPS;

                // Enable / disable GPS lookup items
                comboboxServices.Enabled    = fDataSetHasGPS;
                // Without GPS data, neither the service combobox nor the globe can be used.
                pictureBoxGlobe.Enabled = fDataSetHasGPS;

                // Grey Globe if there is no GPS Info imported for a dataset
                pictureBoxGlobe.Image = fDataSetHasGPS ? m_GlobeEnabled : m_GlobeDisabled;

                // Update Image PictureBoxes
                pictureBoxImage1.Image = m_DatasetToDisplay.GetImage(0);
                // Dataset slots 0..3 map to image boxes 1..4. A null image leaves the box empty,
                // and its paint handler then draws the "no image" text.
                pictureBoxImage2.Image = m_DatasetToDisplay.GetImage(1);
                pictureBoxImage3.Image = m_DatasetToDisplay.GetImage(2);
                pictureBoxImage4.Image = m_DatasetToDisplay.GetImage(3);

                // An image was found, so switch between add and delete buttons
                buttonImage1Add.Visible = (pictureBoxImage1.Image == null);
                // Each Add/Del pair sits at the same designer location, so exactly one of the two
                // is visible per slot.
                buttonImage1Del.Visible = (pictureBoxImage1.Image != null);
                buttonImage2Add.Visible = (pictureBoxImage2.Image == null);
                buttonImage2Del.Visible = (pictureBoxImage2.Image != null);
                buttonImage3Add.Visible = (pictureBoxImage3.Image == null);
                buttonImage3Del.Visible = (pictureBoxImage3.Image != null);
                buttonImage4Add.Visible = (pictureBoxImage4.Image == null);
                buttonImage4Del.Visible = (pictureBoxImage4.Image != null);

                // Display dataset info
                DatasetHeaderVisible = true;
                panelInfoMain.Visible = true;
                LabelMsgsVisible = false;
            }
        }

		#region TextBoxes COMMENT and LOCATION: EVENT FUNCTIONS		================================================================
		// Escape key in textBoxComment or textBoxLocation restores old text
		// Without this, garbled text (probably caused by the first enter key) is displayed when pressing Escape
		private void textBoxComment_Enter(object sender, System.EventArgs e)
		{
			// store old content
			m_strCommentBeforeEnter = textBoxComment.Text;
		}
		/// <summary>
		/// Writes back only when the text differs from the snapshot taken on Enter. After Escape
		/// restores the snapshot, nothing is written.
		/// </summary>
		private void textBoxComment_Leave(object sender, System.EventArgs e)
		{
            if (textBoxComment.Text != m_strCommentBeforeEnter)
                m_DatasetToDisplay.TextComment = textBoxComment.Text;
		}

		// restore old content when pressing Escape (as in GoToForm)
		private void textBoxComment_KeyDown(object sender, KeyEventArgs e)
		{
			// Escape puts back the text captured on Enter, so a following Leave finds no change.
			if (e.KeyCode == Keys.Escape)
			{
				textBoxComment.Text = m_strCommentBeforeEnter;
				e.Handled = true;			// prevents the Escape key from leaving form
			}
		}

		// Escape key in textBoxLocation restores old text
		private void textBoxLocation_Enter(object sender, System.EventArgs e)
		{
			// store old content
			m_strLocationBeforeEnter = textBoxLocation.Text;
		}
		/// <summary>
		/// Same write-back rule as the comment box, targeting the dataset's Address.
		/// </summary>
		private void textBoxLocation_Leave(object sender, System.EventArgs e)
		{
			if (textBoxLocation.Text != m_strLocationBeforeEnter)
				m_DatasetToDisplay.Address = textBoxLocation.Text;
		}

		// restore old content when pressing Escape (as in GoToForm)
		private void textBoxLocation_KeyDown(object sender, KeyEventArgs e)
		{
			// Escape restores the location text captured on Enter.
			if (e.KeyCode == Keys.Escape)
			{
				textBoxLocation.Text = m_strLocationBeforeEnter;
				e.Handled = true;			// prevents the Escape key from leaving form
			}
		}
		/// <summary>
		/// Arms the flag only for datasets with GPS data, so the learn button can only be enabled
		/// when there is a position to attach the address to.
		/// </summary>
		private void textBoxLocation_KeyPress(object sender, KeyPressEventArgs e)
		{
            if ((m_DatasetToDisplay != null) && m_DatasetToDisplay.DatasetHeader.HasGPS) 
                m_fLocationUserModified = true;
		}
		/// <summary>
		/// TextChanged also fires for programmatic changes; only a change preceded by a keypress
		/// passes the flag check.
		/// </summary>
		private void textBoxLocation_TextChanged(object sender, System.EventArgs e)
		{
			if (m_fLocationUserModified)
			{
				// The flag is cleared on every handled change, so each keystroke re-arms it for
				// exactly one TextChanged.
				m_fLocationUserModified = false;

                string strText = textBoxLocation.Text;
                // For example, with "Home" captured on Enter: typing "Home2" enables the button,
                // deleting back to "Home" or clearing the box disables it again.
                if ((strText != String.Empty) && (strText != m_strLocationBeforeEnter))
                {
                    // Enable learn an GPS site button
                    buttonDSInfoLearnSite.Enabled = true;
                    // Return skips the disable line below.
                    return;
                }

				// disable learn an GPS site button
				buttonDSInfoLearnSite.Enabled = false;
            }
        }
        #endregion


        #region shared event functions for PictureBoxes Image1 - Image4 ====================================================================
        private void panelInfoMain_Click(object sender, EventArgs e)    
        { 
            GiveFocusToInvisibleButton(); 
        }

        /// <summary>
        /// Shared by the four image boxes and the globe. The hand cursor appears only when the box
        /// currently holds an image.
        /// </summary>
        private void pictureBoxImage_MouseEnter(object sender, EventArgs e)
        {
            // only valid for PictureBox
            PictureBox Pbox = sender as PictureBox;
            if (Pbox == null)
                return;

            // hand cursor if an image is shown
            if (Pbox.Image != null)
                this.Cursor = Cursors.Hand;
        }
        
        /// <summary>
        /// Always resets to the default cursor, whatever was set on enter.
        /// </summary>
        private void pictureBoxImage_MouseLeave(object sender, EventArgs e)
        {
            // restore default cursor
            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// Clicking a filled box shows that image in a dialog captioned with the main form title;
        /// empty boxes do nothing.
        /// </summary>
        private void pictureBoxImage_Click(object sender, EventArgs e)
        {
            // only valid for PictureBox
            PictureBox Pbox = sender as PictureBox;
            if (Pbox == null)
                return;

            // show Image
            if (Pbox.Image != null)
                ImageBox.ShowDialog(Pbox.Image, CDictionary.GetDictionaryEntry("MainFormTitle"));
        }

        // opens the chosen map service at the GPS position of the dataset
        private void pictureBoxGlobe_Click(object sender, EventArgs e)
        {
            // only valid if combobox has an item chosen
            if (comboboxServices.SelectedValue == null)
                return;

            // Covers a bad cast or index on the selected value, a missing dataset and a failing
            // Process.Start. Each is only traced.
            try
            {
                // The selected value is the URL index assigned in FillComboboxServices.
                int iChoice = (int) comboboxServices.SelectedValue;
                string strResult = (string) m_alMapURLs[iChoice];

                // Latitude
                string strLatitude = m_DatasetToDisplay.DatasetHeader.GPSLatitude.ToString(NumberFormatInfo.InvariantInfo);
                // Invariant formatting keeps a dot as the decimal separator under any culture.
                // "q=$latdec$,$lngdec$" with 48.137 and 11.575 becomes "q=48.137,11.575".
                strResult = strResult.Replace("$latdec$", strLatitude);

                // Longitude
                string strLongitude = m_DatasetToDisplay.DatasetHeader.GPSLongitude.ToString(NumberFormatInfo.InvariantInfo);
                strResult = strResult.Replace("$lngdec$", strLongitude);

                // The finished string is handed to the shell, which opens it with its default
                // handler.
                Process.Start(strResult);

            } 
            catch (Exception e1)
            {
                // Only the exception type name is logged, behind code 0093.
                Trace.WriteLine("0093\t" + e1.GetType().ToString());
                Trace.Flush();
            }
        }

		
        /// <summary>
        /// Draws the localized "no image" text centred in empty image boxes; filled boxes are left
        /// to normal painting.
        /// </summary>
        private void pictureBoxImage_Paint(object sender, PaintEventArgs e)
        {
            // only valid for PictureBox
            PictureBox pBox = sender as PictureBox;
            if (pBox == null)
                return;

            // draw "no image" text in center if there is no image inserted
            if (pBox.Image != null)
                return;

            // anchor point
            Size szLabel = TextRenderer.MeasureText(m_strNoImage, this.Font);
            
            // Centre minus half the text size, using integer division. A 125x85 box with 60x13
            // text gives x = 62-30 = 32 and y = 42-6 = 36.
            int iX = pBox.Width / 2;
            iX -= szLabel.Width / 2;
            
            int iY = pBox.Height / 2;
            iY -= szLabel.Height / 2;

            Point pntAnchor = new Point(iX, iY);

            // Draw text via TextRenderer
            TextRenderer.DrawText(e.Graphics, m_strNoImage, this.Font, pntAnchor, this.ForeColor);
        }
        #endregion

        #region ContextMenu functions =======================================================================                              
        // disable clipboard context menu entry if no image is available
        private void buttonImageAdd_PopupOpen(object sender, EventArgs e)
        {
            // Runs before any slot's add menu opens and sets the clipboard items of all four slots
            // at once. Any exception from the clipboard counts as "no image".
            bool fDatasetFound = false;
            try
            {
                // ContainsImage can fail due to an exception
                fDatasetFound = Clipboard.ContainsImage();
            }
            catch
            {
                // just in case
            }

            // When the clipboard holds no image, the clipboard items are disabled and only the
            // file item can be chosen.
            buttonItemImage1_Clipboard.Enabled = fDatasetFound;
            buttonItemImage2_Clipboard.Enabled = fDatasetFound;
            buttonItemImage3_Clipboard.Enabled = fDatasetFound;
            buttonItemImage4_Clipboard.Enabled = fDatasetFound;
        }

        // helper function for all context menu items
        // sets the according PictureBox and m_DatasetActive images
        private void SetImageHelper(object sender, Image Img)
        {
            // The sender identifies the slot: its clipboard item, file item or delete button. A
            // sender that matches none of the four slots changes nothing. Each branch updates the
            // picture box and the dataset, then swaps the Add/Del buttons.
            if ((sender == buttonItemImage1_Clipboard) || (sender == buttonItemImage1_File) || (sender == buttonImage1Del))
            {
                pictureBoxImage1.Image = Img;
                // A null image clears the dataset slot; this is the delete path.
                m_DatasetToDisplay.SetImage(0, Img);
                buttonImage1Add.Visible = (Img == null);
                buttonImage1Del.Visible = (Img != null);
            }
            else if ((sender == buttonItemImage2_Clipboard) || (sender == buttonItemImage2_File) || (sender == buttonImage2Del))
            {
                pictureBoxImage2.Image = Img;
                m_DatasetToDisplay.SetImage(1, Img);
                buttonImage2Add.Visible = (Img == null);
                buttonImage2Del.Visible = (Img != null);
            }
            else if ((sender == buttonItemImage3_Clipboard) || (sender == buttonItemImage3_File) || (sender == buttonImage3Del))
            {
                pictureBoxImage3.Image = Img;
                m_DatasetToDisplay.SetImage(2, Img);
                buttonImage3Add.Visible = (Img == null);
                buttonImage3Del.Visible = (Img != null);
            }
            else if((sender == buttonItemImage4_Clipboard) || (sender == buttonItemImage4_File) || (sender == buttonImage4Del))
            {
                pictureBoxImage4.Image = Img;
                m_DatasetToDisplay.SetImage(3, Img);
                buttonImage4Add.Visible = (Img == null);
                buttonImage4Del.Visible = (Img != null);
            }
        }

        // add an image from clipboard and set the active dataset
        private void buttonItemImage_Clipboard_Click(object sender, EventArgs e)
        {
            // working the clipboard sometimes fails -> Exception thrown
            Image Img = null;
            // Clipboard access can throw; the error is swallowed and Img stays null.
            try
            {
                if (Clipboard.ContainsImage())
                {
                    // insert image
                    Img = (Image)Clipboard.GetImage();
                }
            }
            catch
            {
                // just ignore an error (nothing happens)
            }

            // Only a real image is applied, so this path never clears a slot.
            if (Img != null) SetImageHelper(sender, Img);
        }

        // add an image from file and set the active dataset
        private void buttonItemImage_File_Click(object sender, EventArgs e)
        {
            // Cancelling the dialog leaves everything unchanged.
            if (openFileDialogImage.ShowDialog() == DialogResult.OK)
            {
                Image Img = null;
                // An unreadable file shows a message and returns before any slot is touched.
                try
                {
                    // insert image from file
                    Img = Image.FromFile(openFileDialogImage.FileName);
                }
                catch
                {
                    // tell the user
                    OKBox.ShowDialog(CDictionary.GetDictionaryEntry("FileNotValidText"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.iExclamation);
                    return;
                }

                SetImageHelper(sender, Img);
            }
        }

        private void buttonImageDel_Click(object sender, EventArgs e)
        {
            // The image is removed only when the user answers Yes; the dialog's default button is
            // set by teDefaultButton.iDB2.
            string strText = CDictionary.GetDictionaryEntry("DeleteImageQuestion");
            string strCaption = CDictionary.GetDictionaryEntry("MainFormTitle");
            if (YesNoBox.ShowDialog(strText, strCaption, YesNoBox.teDefaultButton.iDB2) == DialogResult.Yes)
                SetImageHelper(sender, null);
        }
        #endregion

        // action functions
        private void buttonDSInfoLearn_Click(object sender, EventArgs e)
        {
            // Disabled first, so the same address cannot be learned twice without new typing.
            buttonDSInfoLearnSite.Enabled = false;
            // An address that is empty or only whitespace is not learned.
            if ((m_DatasetToDisplay != null) && (m_DatasetToDisplay.Address.Trim() != string.Empty))
            {
                // Adds the dataset's GPS position with its address, saves the site list to the
                // settings path, then raises the sites-modified notification.
                CSiteAutoFill.AddSite(m_DatasetToDisplay.DatasetHeader.GPSLatitude, m_DatasetToDisplay.DatasetHeader.GPSLongitude, m_DatasetToDisplay.Address);
                CSiteAutoFill.StoreSites(CApplicationSettings.GPSSitesPath);
                CSiteAutoFill.OnSitesModified();
            }
        }

        private void buttonEditSitesList_Click(object sender, EventArgs e)
        {
            // The sites are saved and the notification raised only when the wizard returns an
            // array whose first element is true. The null and length checks guard the cast.
            object[] aobjArguments = Wizard.ShowWizard(CDictionary.GetDictionaryEntry("WizardEditSitesTitle"), new WSEditSites());
            if ((aobjArguments != null) && (aobjArguments.Length > 0) && ((bool)aobjArguments[0] == true))
            {
                CSiteAutoFill.StoreSites(CApplicationSettings.GPSSitesPath);
                CSiteAutoFill.OnSitesModified();
            }
        }

        /// <summary>
        /// Refresh repaints the view and its child controls, redrawing the "no image" texts after a
        /// resize.
        /// </summary>
        private void TaskViewInfoBase_SizeChanged(object sender, EventArgs e)
        {
            Refresh();
        }

        #region Dispose, InitializeComponent =============================================
        /// <summary>
        /// Disposes the component container when disposing is true, then lets the base release the
        /// rest.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. All four image boxes share the same mouse, click and paint handlers,
        /// and each Add/Del pair shares one location. The placeholder texts on the menu items for
        /// slots 3 and 4 mention slot 2, but AssignMultilingualTexts overwrites them.
        /// </summary>
        private void InitializeComponent()
        {
            this.labelDSInfoComment = new System.Windows.Forms.Label();
            this.panelInfoMain = new System.Windows.Forms.Panel();
            this.buttonEditSitesList = new DevComponents.DotNetBar.ButtonX();
            this.buttonDSInfoLearnSite = new DevComponents.DotNetBar.ButtonX();
            this.labelInfoCopyRight = new System.Windows.Forms.Label();
            this.pictureBoxAttention = new System.Windows.Forms.PictureBox();
            this.comboboxServices = new Combobox();
            this.labelDSInfoWebbrowser = new System.Windows.Forms.Label();
            this.pictureBoxGlobe = new System.Windows.Forms.PictureBox();
            this.buttonImage4Del = new DevComponents.DotNetBar.ButtonX();
            this.buttonImage4Add = new DevComponents.DotNetBar.ButtonX();
            this.buttonItemImage4_Clipboard = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemImage4_File = new DevComponents.DotNetBar.ButtonItem();
            this.pictureBoxImage4 = new System.Windows.Forms.PictureBox();
            this.buttonImage3Del = new DevComponents.DotNetBar.ButtonX();
            this.buttonImage3Add = new DevComponents.DotNetBar.ButtonX();
            this.buttonItemImage3_Clipboard = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemImage3_File = new DevComponents.DotNetBar.ButtonItem();
            this.pictureBoxImage3 = new System.Windows.Forms.PictureBox();
            this.buttonImage2Del = new DevComponents.DotNetBar.ButtonX();
            this.buttonImage1Del = new DevComponents.DotNetBar.ButtonX();
            this.buttonImage2Add = new DevComponents.DotNetBar.ButtonX();
            this.buttonItemImage2_Clipboard = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemImage2_File = new DevComponents.DotNetBar.ButtonItem();
            this.buttonImage1Add = new DevComponents.DotNetBar.ButtonX();
            this.buttonItemImage1_Clipboard = new DevComponents.DotNetBar.ButtonItem();
            this.buttonItemImage1_File = new DevComponents.DotNetBar.ButtonItem();
            this.pictureBoxImage2 = new System.Windows.Forms.PictureBox();
            this.pictureBoxImage1 = new System.Windows.Forms.PictureBox();
            this.textBoxLocation = new System.Windows.Forms.TextBox();
            this.labelDSInfoLocation = new System.Windows.Forms.Label();
            this.textBoxComment = new System.Windows.Forms.TextBox();
            this.openFileDialogImage = new System.Windows.Forms.OpenFileDialog();
            this.panelInfoMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxAttention)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxGlobe)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxImage4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxImage3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxImage2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxImage1)).BeginInit();
            this.SuspendLayout();
            // 
            // labelDSInfoComment
            // 
            this.labelDSInfoComment.AutoSize = true;
            this.labelDSInfoComment.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelDSInfoComment.Location = new System.Drawing.Point(3, 4);
            this.labelDSInfoComment.Name = "labelDSInfoComment";
            this.labelDSInfoComment.Size = new System.Drawing.Size(124, 13);
            this.labelDSInfoComment.TabIndex = 4;
            this.labelDSInfoComment.Text = "labelDSInfoComment";
            // 
            // panelInfoMain
            // 
            this.panelInfoMain.Controls.Add(this.buttonEditSitesList);
            this.panelInfoMain.Controls.Add(this.buttonDSInfoLearnSite);
            this.panelInfoMain.Controls.Add(this.labelInfoCopyRight);
            this.panelInfoMain.Controls.Add(this.pictureBoxAttention);
            this.panelInfoMain.Controls.Add(this.comboboxServices);
            this.panelInfoMain.Controls.Add(this.labelDSInfoWebbrowser);
            this.panelInfoMain.Controls.Add(this.pictureBoxGlobe);
            this.panelInfoMain.Controls.Add(this.buttonImage4Del);
            this.panelInfoMain.Controls.Add(this.buttonImage4Add);
            this.panelInfoMain.Controls.Add(this.pictureBoxImage4);
            this.panelInfoMain.Controls.Add(this.buttonImage3Del);
            this.panelInfoMain.Controls.Add(this.buttonImage3Add);
            this.panelInfoMain.Controls.Add(this.pictureBoxImage3);
            this.panelInfoMain.Controls.Add(this.buttonImage2Del);
            this.panelInfoMain.Controls.Add(this.buttonImage1Del);
            this.panelInfoMain.Controls.Add(this.buttonImage2Add);
            this.panelInfoMain.Controls.Add(this.buttonImage1Add);
            this.panelInfoMain.Controls.Add(this.pictureBoxImage2);
            this.panelInfoMain.Controls.Add(this.pictureBoxImage1);
            this.panelInfoMain.Controls.Add(this.textBoxLocation);
            this.panelInfoMain.Controls.Add(this.labelDSInfoLocation);
            this.panelInfoMain.Controls.Add(this.textBoxComment);
            this.panelInfoMain.Controls.Add(this.labelDSInfoComment);
            this.panelInfoMain.Location = new System.Drawing.Point(6, 145);
            this.panelInfoMain.Name = "panelInfoMain";
            this.panelInfoMain.Size = new System.Drawing.Size(781, 355);
            this.panelInfoMain.TabIndex = 5;
            this.panelInfoMain.Click += new System.EventHandler(this.panelInfoMain_Click);
            // 
            // buttonEditSitesList
            // 
            this.buttonEditSitesList.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonEditSitesList.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonEditSitesList.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonEditSitesList.Location = new System.Drawing.Point(609, 117);
            this.buttonEditSitesList.Name = "buttonEditSitesList";
            this.buttonEditSitesList.Size = new System.Drawing.Size(95, 23);
            this.buttonEditSitesList.TabIndex = 12;
            this.buttonEditSitesList.Text = "Edit";
            this.buttonEditSitesList.Click += new System.EventHandler(this.buttonEditSitesList_Click);
            // 
            // buttonDSInfoLearnSite
            // 
            this.buttonDSInfoLearnSite.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonDSInfoLearnSite.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonDSInfoLearnSite.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonDSInfoLearnSite.Location = new System.Drawing.Point(479, 117);
            this.buttonDSInfoLearnSite.Name = "buttonDSInfoLearnSite";
            this.buttonDSInfoLearnSite.Size = new System.Drawing.Size(95, 23);
            this.buttonDSInfoLearnSite.TabIndex = 11;
            this.buttonDSInfoLearnSite.Text = "Learn";
            this.buttonDSInfoLearnSite.Click += new System.EventHandler(this.buttonDSInfoLearn_Click);
            // 
            // labelInfoCopyRight
            // 
            this.labelInfoCopyRight.AutoSize = true;
            this.labelInfoCopyRight.Location = new System.Drawing.Point(464, 301);
            this.labelInfoCopyRight.Name = "labelInfoCopyRight";
            this.labelInfoCopyRight.Size = new System.Drawing.Size(96, 13);
            this.labelInfoCopyRight.TabIndex = 25;
            this.labelInfoCopyRight.Text = "labelInfoCopyRight";
            // 
            // pictureBoxAttention
            // 
            this.pictureBoxAttention.Location = new System.Drawing.Point(421, 288);
            this.pictureBoxAttention.Name = "pictureBoxAttention";
            this.pictureBoxAttention.Size = new System.Drawing.Size(37, 32);
            this.pictureBoxAttention.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pictureBoxAttention.TabIndex = 24;
            this.pictureBoxAttention.TabStop = false;
            // 
            // comboboxServices
            // 
            this.comboboxServices.BackColor = System.Drawing.Color.White;
            this.comboboxServices.BorderBottom = false;
            this.comboboxServices.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxServices.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.comboboxServices.Location = new System.Drawing.Point(462, 237);
            this.comboboxServices.Name = "comboboxServices";
            this.comboboxServices.SelectedValue = null;
            this.comboboxServices.Size = new System.Drawing.Size(258, 21);
            this.comboboxServices.TabIndex = 15;
            // 
            // labelDSInfoWebbrowser
            // 
            this.labelDSInfoWebbrowser.AutoSize = true;
            this.labelDSInfoWebbrowser.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelDSInfoWebbrowser.Location = new System.Drawing.Point(459, 221);
            this.labelDSInfoWebbrowser.Name = "labelDSInfoWebbrowser";
            this.labelDSInfoWebbrowser.Size = new System.Drawing.Size(143, 13);
            this.labelDSInfoWebbrowser.TabIndex = 22;
            this.labelDSInfoWebbrowser.Text = "labelDSInfoWebbrowser";
            // 
            // pictureBoxGlobe
            // 
            this.pictureBoxGlobe.Location = new System.Drawing.Point(421, 231);
            this.pictureBoxGlobe.Name = "pictureBoxGlobe";
            this.pictureBoxGlobe.Size = new System.Drawing.Size(32, 32);
            this.pictureBoxGlobe.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pictureBoxGlobe.TabIndex = 21;
            this.pictureBoxGlobe.TabStop = false;
            this.pictureBoxGlobe.MouseLeave += new System.EventHandler(this.pictureBoxImage_MouseLeave);
            this.pictureBoxGlobe.Click += new System.EventHandler(this.pictureBoxGlobe_Click);
            this.pictureBoxGlobe.MouseEnter += new System.EventHandler(this.pictureBoxImage_MouseEnter);
            // 
            // buttonImage4Del
            // 
            this.buttonImage4Del.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonImage4Del.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonImage4Del.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonImage4Del.Location = new System.Drawing.Point(189, 328);
            this.buttonImage4Del.Name = "buttonImage4Del";
            this.buttonImage4Del.Size = new System.Drawing.Size(25, 23);
            this.buttonImage4Del.TabIndex = 9;
            this.buttonImage4Del.Click += new System.EventHandler(this.buttonImageDel_Click);
            // 
            // buttonImage4Add
            // 
            this.buttonImage4Add.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonImage4Add.AutoExpandOnClick = true;
            this.buttonImage4Add.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonImage4Add.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonImage4Add.Location = new System.Drawing.Point(189, 328);
            this.buttonImage4Add.Name = "buttonImage4Add";
            this.buttonImage4Add.Size = new System.Drawing.Size(38, 23);
            this.buttonImage4Add.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemImage4_Clipboard,
            this.buttonItemImage4_File});
            this.buttonImage4Add.TabIndex = 10;
            this.buttonImage4Add.PopupOpen += new System.EventHandler(this.buttonImageAdd_PopupOpen);
            // 
            // buttonItemImage4_Clipboard
            // 
            this.buttonItemImage4_Clipboard.CanCustomize = false;
            this.buttonItemImage4_Clipboard.Name = "buttonItemImage4_Clipboard";
            this.buttonItemImage4_Clipboard.Text = "buttonItemImage2_Clipboard";
            this.buttonItemImage4_Clipboard.Click += new System.EventHandler(this.buttonItemImage_Clipboard_Click);
            // 
            // buttonItemImage4_File
            // 
            this.buttonItemImage4_File.CanCustomize = false;
            this.buttonItemImage4_File.Name = "buttonItemImage4_File";
            this.buttonItemImage4_File.Text = "buttonItemImage2_File";
            this.buttonItemImage4_File.Click += new System.EventHandler(this.buttonItemImage_File_Click);
            // 
            // pictureBoxImage4
            // 
            this.pictureBoxImage4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxImage4.Location = new System.Drawing.Point(189, 237);
            this.pictureBoxImage4.Name = "pictureBoxImage4";
            this.pictureBoxImage4.Size = new System.Drawing.Size(125, 85);
            this.pictureBoxImage4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pictureBoxImage4.TabIndex = 18;
            this.pictureBoxImage4.TabStop = false;
            this.pictureBoxImage4.MouseLeave += new System.EventHandler(this.pictureBoxImage_MouseLeave);
            this.pictureBoxImage4.Click += new System.EventHandler(this.pictureBoxImage_Click);
            this.pictureBoxImage4.Paint += new System.Windows.Forms.PaintEventHandler(this.pictureBoxImage_Paint);
            this.pictureBoxImage4.MouseEnter += new System.EventHandler(this.pictureBoxImage_MouseEnter);
            // 
            // buttonImage3Del
            // 
            this.buttonImage3Del.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonImage3Del.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonImage3Del.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonImage3Del.Location = new System.Drawing.Point(6, 328);
            this.buttonImage3Del.Name = "buttonImage3Del";
            this.buttonImage3Del.Size = new System.Drawing.Size(25, 23);
            this.buttonImage3Del.TabIndex = 7;
            this.buttonImage3Del.Click += new System.EventHandler(this.buttonImageDel_Click);
            // 
            // buttonImage3Add
            // 
            this.buttonImage3Add.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonImage3Add.AutoExpandOnClick = true;
            this.buttonImage3Add.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonImage3Add.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonImage3Add.Location = new System.Drawing.Point(6, 328);
            this.buttonImage3Add.Name = "buttonImage3Add";
            this.buttonImage3Add.Size = new System.Drawing.Size(38, 23);
            this.buttonImage3Add.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemImage3_Clipboard,
            this.buttonItemImage3_File});
            this.buttonImage3Add.TabIndex = 8;
            this.buttonImage3Add.PopupOpen += new System.EventHandler(this.buttonImageAdd_PopupOpen);
            // 
            // buttonItemImage3_Clipboard
            // 
            this.buttonItemImage3_Clipboard.CanCustomize = false;
            this.buttonItemImage3_Clipboard.Name = "buttonItemImage3_Clipboard";
            this.buttonItemImage3_Clipboard.Text = "buttonItemImage2_Clipboard";
            this.buttonItemImage3_Clipboard.Click += new System.EventHandler(this.buttonItemImage_Clipboard_Click);
            // 
            // buttonItemImage3_File
            // 
            this.buttonItemImage3_File.CanCustomize = false;
            this.buttonItemImage3_File.Name = "buttonItemImage3_File";
            this.buttonItemImage3_File.Text = "buttonItemImage2_File";
            this.buttonItemImage3_File.Click += new System.EventHandler(this.buttonItemImage_File_Click);
            // 
            // pictureBoxImage3
            // 
            this.pictureBoxImage3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxImage3.Location = new System.Drawing.Point(6, 237);
            this.pictureBoxImage3.Name = "pictureBoxImage3";
            this.pictureBoxImage3.Size = new System.Drawing.Size(125, 85);
            this.pictureBoxImage3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pictureBoxImage3.TabIndex = 15;
            this.pictureBoxImage3.TabStop = false;
            this.pictureBoxImage3.MouseLeave += new System.EventHandler(this.pictureBoxImage_MouseLeave);
            this.pictureBoxImage3.Click += new System.EventHandler(this.pictureBoxImage_Click);
            this.pictureBoxImage3.Paint += new System.Windows.Forms.PaintEventHandler(this.pictureBoxImage_Paint);
            this.pictureBoxImage3.MouseEnter += new System.EventHandler(this.pictureBoxImage_MouseEnter);
            // 
            // buttonImage2Del
            // 
            this.buttonImage2Del.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonImage2Del.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonImage2Del.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonImage2Del.Location = new System.Drawing.Point(189, 208);
            this.buttonImage2Del.Name = "buttonImage2Del";
            this.buttonImage2Del.Size = new System.Drawing.Size(25, 23);
            this.buttonImage2Del.TabIndex = 5;
            this.buttonImage2Del.Click += new System.EventHandler(this.buttonImageDel_Click);
            // 
            // buttonImage1Del
            // 
            this.buttonImage1Del.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonImage1Del.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonImage1Del.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonImage1Del.Location = new System.Drawing.Point(6, 208);
            this.buttonImage1Del.Name = "buttonImage1Del";
            this.buttonImage1Del.Size = new System.Drawing.Size(25, 23);
            this.buttonImage1Del.TabIndex = 3;
            this.buttonImage1Del.Click += new System.EventHandler(this.buttonImageDel_Click);
            // 
            // buttonImage2Add
            // 
            this.buttonImage2Add.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonImage2Add.AutoExpandOnClick = true;
            this.buttonImage2Add.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonImage2Add.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonImage2Add.Location = new System.Drawing.Point(189, 208);
            this.buttonImage2Add.Name = "buttonImage2Add";
            this.buttonImage2Add.Size = new System.Drawing.Size(38, 23);
            this.buttonImage2Add.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemImage2_Clipboard,
            this.buttonItemImage2_File});
            this.buttonImage2Add.TabIndex = 6;
            this.buttonImage2Add.PopupOpen += new System.EventHandler(this.buttonImageAdd_PopupOpen);
            // 
            // buttonItemImage2_Clipboard
            // 
            this.buttonItemImage2_Clipboard.CanCustomize = false;
            this.buttonItemImage2_Clipboard.Name = "buttonItemImage2_Clipboard";
            this.buttonItemImage2_Clipboard.Text = "buttonItemImage2_Clipboard";
            this.buttonItemImage2_Clipboard.Click += new System.EventHandler(this.buttonItemImage_Clipboard_Click);
            // 
            // buttonItemImage2_File
            // 
            this.buttonItemImage2_File.CanCustomize = false;
            this.buttonItemImage2_File.Name = "buttonItemImage2_File";
            this.buttonItemImage2_File.Text = "buttonItemImage2_File";
            this.buttonItemImage2_File.Click += new System.EventHandler(this.buttonItemImage_File_Click);
            // 
            // buttonImage1Add
            // 
            this.buttonImage1Add.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonImage1Add.AutoExpandOnClick = true;
            this.buttonImage1Add.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonImage1Add.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground;
            this.buttonImage1Add.Location = new System.Drawing.Point(6, 208);
            this.buttonImage1Add.Name = "buttonImage1Add";
            this.buttonImage1Add.Size = new System.Drawing.Size(38, 23);
            this.buttonImage1Add.SubItems.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItemImage1_Clipboard,
            this.buttonItemImage1_File});
            this.buttonImage1Add.TabIndex = 4;
            this.buttonImage1Add.PopupOpen += new System.EventHandler(this.buttonImageAdd_PopupOpen);
            // 
            // buttonItemImage1_Clipboard
            // 
            this.buttonItemImage1_Clipboard.CanCustomize = false;
            this.buttonItemImage1_Clipboard.Name = "buttonItemImage1_Clipboard";
            this.buttonItemImage1_Clipboard.Text = "buttonItemImage1_Clipboard";
            this.buttonItemImage1_Clipboard.Click += new System.EventHandler(this.buttonItemImage_Clipboard_Click);
            // 
            // buttonItemImage1_File
            // 
            this.buttonItemImage1_File.CanCustomize = false;
            this.buttonItemImage1_File.Name = "buttonItemImage1_File";
            this.buttonItemImage1_File.Text = "buttonItemImage1_File";
            this.buttonItemImage1_File.Click += new System.EventHandler(this.buttonItemImage_File_Click);
            // 
            // pictureBoxImage2
            // 
            this.pictureBoxImage2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxImage2.Location = new System.Drawing.Point(189, 117);
            this.pictureBoxImage2.Name = "pictureBoxImage2";
            this.pictureBoxImage2.Size = new System.Drawing.Size(125, 85);
            this.pictureBoxImage2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pictureBoxImage2.TabIndex = 10;
            this.pictureBoxImage2.TabStop = false;
            this.pictureBoxImage2.MouseLeave += new System.EventHandler(this.pictureBoxImage_MouseLeave);
            this.pictureBoxImage2.Click += new System.EventHandler(this.pictureBoxImage_Click);
            this.pictureBoxImage2.Paint += new System.Windows.Forms.PaintEventHandler(this.pictureBoxImage_Paint);
            this.pictureBoxImage2.MouseEnter += new System.EventHandler(this.pictureBoxImage_MouseEnter);
            // 
            // pictureBoxImage1
            // 
            this.pictureBoxImage1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBoxImage1.Location = new System.Drawing.Point(6, 117);
            this.pictureBoxImage1.Name = "pictureBoxImage1";
            this.pictureBoxImage1.Size = new System.Drawing.Size(125, 85);
            this.pictureBoxImage1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pictureBoxImage1.TabIndex = 9;
            this.pictureBoxImage1.TabStop = false;
            this.pictureBoxImage1.MouseLeave += new System.EventHandler(this.pictureBoxImage_MouseLeave);
            this.pictureBoxImage1.Click += new System.EventHandler(this.pictureBoxImage_Click);
            this.pictureBoxImage1.Paint += new System.Windows.Forms.PaintEventHandler(this.pictureBoxImage_Paint);
            this.pictureBoxImage1.MouseEnter += new System.EventHandler(this.pictureBoxImage_MouseEnter);
            // 
            // textBoxLocation
            // 
            this.textBoxLocation.BackColor = System.Drawing.Color.White;
            this.textBoxLocation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.textBoxLocation.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.textBoxLocation.ForeColor = System.Drawing.Color.Black;
            this.textBoxLocation.Location = new System.Drawing.Point(462, 20);
            this.textBoxLocation.MaxLength = 128;
            this.textBoxLocation.Multiline = true;
            this.textBoxLocation.Name = "textBoxLocation";
            this.textBoxLocation.Size = new System.Drawing.Size(258, 78);
            this.textBoxLocation.TabIndex = 2;
            this.textBoxLocation.Enter += new System.EventHandler(this.textBoxLocation_Enter);
            this.textBoxLocation.Leave += new System.EventHandler(this.textBoxLocation_Leave);
            this.textBoxLocation.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.textBoxLocation_KeyPress);
            this.textBoxLocation.TextChanged += new System.EventHandler(this.textBoxLocation_TextChanged);
            this.textBoxLocation.KeyDown += new System.Windows.Forms.KeyEventHandler(this.textBoxLocation_KeyDown);
            // 
            // labelDSInfoLocation
            // 
            this.labelDSInfoLocation.AutoSize = true;
            this.labelDSInfoLocation.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelDSInfoLocation.Location = new System.Drawing.Point(459, 4);
            this.labelDSInfoLocation.Name = "labelDSInfoLocation";
            this.labelDSInfoLocation.Size = new System.Drawing.Size(122, 13);
            this.labelDSInfoLocation.TabIndex = 7;
            this.labelDSInfoLocation.Text = "labelDSInfoLocation";
            // 
            // textBoxComment
            // 
            this.textBoxComment.BackColor = System.Drawing.Color.White;
            this.textBoxComment.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.textBoxComment.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.textBoxComment.ForeColor = System.Drawing.Color.Black;
            this.textBoxComment.Location = new System.Drawing.Point(6, 20);
            this.textBoxComment.MaxLength = 512;
            this.textBoxComment.Multiline = true;
            this.textBoxComment.Name = "textBoxComment";
            this.textBoxComment.Size = new System.Drawing.Size(415, 78);
            this.textBoxComment.TabIndex = 1;
            this.textBoxComment.Enter += new System.EventHandler(this.textBoxComment_Enter);
            this.textBoxComment.Leave += new System.EventHandler(this.textBoxComment_Leave);
            this.textBoxComment.KeyDown += new System.Windows.Forms.KeyEventHandler(this.textBoxComment_KeyDown);
            // 
            // TaskViewInfoBase
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.panelInfoMain);
            this
                .Name = "TaskViewInfoBase";
            this.SizeChanged += new System.EventHandler(this.TaskViewInfoBase_SizeChanged);
            this.Controls.SetChildIndex(this.panelInfoMain, 0);
            this.panelInfoMain.ResumeLayout(false);
            this.panelInfoMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxAttention)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxGlobe)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxImage4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxImage3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxImage2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxImage1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}
