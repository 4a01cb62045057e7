/*
 * Modal dialog that copies values from the static CApplicationSettings store into tabbed controls,
 * lets the user change them, and writes most of them back when OK is clicked. ShowDialogStatic
 * creates one instance and then reuses it. Its Load handler first fills translated texts from
 * CDictionary and then copies the current settings into the controls. Many radio buttons carry the
 * stored setting string in their Tag, so reading and writing compare or copy that Tag instead of
 * the caption. Report sections are top-level tree nodes whose int Tag is their print position; a
 * Tag comparer keeps them in order and the Up and Down buttons swap positions. Some actions take
 * effect before OK: the sites editor can save a newly chosen sites path and write the sites file
 * at once.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Jalvanor.NBM_TS
{
    /// <summary>
    /// Shows a form for changing application settings
    /// </summary>
    public class ApplicationSettingsForm : Office2007FormCustom
    {
        #region Private fields

        /// <summary>
        /// Static variable that stores the single instance
        /// </summary>
        private static ApplicationSettingsForm m_AppSettForm;

        /// <summary>
        /// Flag is set only in treeViewReport_BeforeCheck (AfterCheck is triggered also by code)
        /// </summary>
        private bool m_fTreeNodeReportUserAction = false;

        /// <summary>
        /// Flag is set in buttonPathSitesFile_Click (in case the filename did not change in the GUI)
        /// </summary>
        private bool m_fChangePathSitesFileValText = false;

        /// <summary>
        /// Currently selected report logo setting (path, "No Logo" or default logo)
        /// </summary>
        private string m_strActPathLogoVal = "";

        #endregion

        #region Controls
        /// <summary>
        /// Container for designer components such as the tab items, which are created with it;
        /// Dispose releases it.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Holds six tab pages, each a TabControlPanel tied to the TabItem that shows its caption.
        /// </summary>
        private DevComponents.DotNetBar.TabControl tabControl;

        private DevComponents.DotNetBar.TabControlPanel tabControlPanelDateTime;
        private DevComponents.DotNetBar.TabItem tabItemPrefDateTime;

        private DevComponents.DotNetBar.TabControlPanel tabControlPanelDirectories;
        private DevComponents.DotNetBar.TabItem tabItemPrefDirectories;

        private DevComponents.DotNetBar.TabControlPanel tabControlPanelExport;
        private DevComponents.DotNetBar.TabItem tabItemPrefExport;

        /// <summary>
        /// Has DialogResult Cancel and no click handler, so closing with it writes nothing from the
        /// controls back to the settings.
        /// </summary>
        private DevComponents.DotNetBar.ButtonX buttonCancel;
        private System.Windows.Forms.Panel panelTimeFormat;
        private System.Windows.Forms.Panel panelDateFormat;
        /// <summary>
        /// Each date format radio button holds its format string in Tag; TakeAppSettings and
        /// buttonOK_Click compare and store that Tag rather than the visible caption.
        /// </summary>
        private System.Windows.Forms.RadioButton radioButtonDateFormatYYYYMMDD;
        private System.Windows.Forms.RadioButton radioButtonDateFormatDDMMYYYY;
        private System.Windows.Forms.RadioButton radioButtonDateFormatMMDDYYYY;
        private System.Windows.Forms.Label labelDateFormat;
        /// <summary>
        /// Has DialogResult OK, so buttonOK_Click writes the settings and then the dialog closes
        /// with OK.
        /// </summary>
        private DevComponents.DotNetBar.ButtonX buttonOK;
        /// <summary>
        /// Both time radio buttons keep their format string in Tag, used in the same way as the
        /// date format buttons.
        /// </summary>
        private System.Windows.Forms.RadioButton radioButton24h;
        private System.Windows.Forms.RadioButton radioButton12h;
        private System.Windows.Forms.Label labelTimeFormat;
        private System.Windows.Forms.Panel panelSync;
        private System.Windows.Forms.CheckBox checkBoxConfirmCorr;
        private System.Windows.Forms.CheckBox checkBoxCheckDeviation;
        private System.Windows.Forms.Label labelSync;
        private System.Windows.Forms.Panel panelExportCSV01;
        private System.Windows.Forms.Label labelDecimalSeparator;
        private System.Windows.Forms.Panel panelExportCSV02;
        /// <summary>
        /// Column separator radio buttons store the separator character itself in Tag, and that
        /// character is what gets saved.
        /// </summary>
        private System.Windows.Forms.RadioButton radioButtonColSepTab;
        private System.Windows.Forms.RadioButton radioButtonColSepComma;
        private System.Windows.Forms.RadioButton radioButtonColSepSemicolon;
        private System.Windows.Forms.Label labelColoumSeparator;
        /// <summary>
        /// Decimal separator radio buttons likewise store the separator character in Tag.
        /// </summary>
        private System.Windows.Forms.RadioButton radioButtonDecSepComma;
        private System.Windows.Forms.RadioButton radioButtonDecSepPoint;

        private DevComponents.DotNetBar.TabControlPanel tabControlPanelMisc;
        private DevComponents.DotNetBar.TabItem tabItemMisc;
        private System.Windows.Forms.Panel panelNextCal;
        private System.Windows.Forms.CheckBox checkBoxWarnCal;
        private System.Windows.Forms.Label labelNextCal;
        /// <summary>
        /// Maximum 99 and the default minimum of 0; enabled only while checkBoxWarnCal is checked.
        /// </summary>
        private System.Windows.Forms.NumericUpDown numericUpDownBeforeCal;
        private System.Windows.Forms.Label labelBeforeCal;
        private System.Windows.Forms.Panel panelProgramStart;
        /// <summary>
        /// Stands for StartWithTVC: checked means 30 and unchecked means 10.
        /// </summary>
        private System.Windows.Forms.CheckBox checkBoxStartMeas;
        private System.Windows.Forms.Label labelProgramStart;

        private System.Windows.Forms.Panel panelDirectories;
        private System.Windows.Forms.Label labelPathExport;
        private System.Windows.Forms.Label labelPathDatabase;
        /// <summary>
        /// Each of the four directory buttons gets, in the constructor, a Tag that points at the
        /// label showing its path.
        /// </summary>
        private DevComponents.DotNetBar.ButtonX buttonPathDatabase;
        /// <summary>
        /// Path value labels hold the pending directory until buttonOK_Click copies their text into
        /// the settings.
        /// </summary>
        private System.Windows.Forms.Label labelPathExportVal;
        private System.Windows.Forms.Label labelPathDatabaseVal;
        private DevComponents.DotNetBar.ButtonX buttonPathExport;
        /// <summary>
        /// One folder dialog is shared by all four directory buttons; only its description and
        /// starting path change per button.
        /// </summary>
        private System.Windows.Forms.FolderBrowserDialog folderBrowserDialog;
        private System.Windows.Forms.Label labelPathSetups;
        private System.Windows.Forms.Label labelPathStandards;
        private DevComponents.DotNetBar.ButtonX buttonPathStandards;
        private DevComponents.DotNetBar.ButtonX buttonPathSetups;
        private System.Windows.Forms.Label labelPathStandardsVal;
        private System.Windows.Forms.Label labelPathSetupsVal;

        private DevComponents.DotNetBar.TabControlPanel tabControlPanelGPS;
        private DevComponents.DotNetBar.TabItem tabItemGPS;
        private System.Windows.Forms.Panel panelGPSFormat;
        /// <summary>
        /// GPS format radio buttons store the format key in Tag, which is saved and compared as the
        /// setting.
        /// </summary>
        private System.Windows.Forms.RadioButton radioButtonGPSFormatDegDec;
        private System.Windows.Forms.RadioButton radioButtonGPSFormatMinDec;
        private System.Windows.Forms.RadioButton radioButtonGPSFormatDMS;
        private System.Windows.Forms.Label labelGPSFormat;
        private System.Windows.Forms.Label labelGPSFormatDMS;
        private System.Windows.Forms.Label labelGPSFormatDegDec;
        private System.Windows.Forms.Label labelGPSFormatMinDec;

        private DevComponents.DotNetBar.PanelEx panelButtons;
        private System.Windows.Forms.Panel panelGPSHeight;
        /// <summary>
        /// The altitude unit radio buttons store the unit string in Tag and share
        /// radioButtonGPSAlt_CheckedChanged.
        /// </summary>
        private System.Windows.Forms.RadioButton radioButtonGPSAltYard;
        private System.Windows.Forms.RadioButton radioButtonGPSAltFeet;
        private System.Windows.Forms.RadioButton radioButtonGPSAltMeter;
        private System.Windows.Forms.Label labelGPSAltitude;

        private DevComponents.DotNetBar.TabControlPanel tabControlPanelReport;
        private DevComponents.DotNetBar.TabItem tabItemReport;
        private System.Windows.Forms.Panel panelElements;
        private System.Windows.Forms.Label labelReportElements;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Label labelPathLogo;
        private DevComponents.DotNetBar.ButtonX buttonPathLogo;
        private System.Windows.Forms.Panel panel3;
        /// <summary>
        /// The CSV content radio buttons have empty Tags; the setting is a bool read from
        /// radioButtonCSVOneFile alone.
        /// </summary>
        private System.Windows.Forms.RadioButton radioButtonCSVOneFile;
        private System.Windows.Forms.RadioButton radioButtonCSVSeparateFile;
        private System.Windows.Forms.Label labelCSVFileContents;
        private System.Windows.Forms.Panel panelGPSSiteData;
        private System.Windows.Forms.Label labelGPSSiteData;
        private System.Windows.Forms.CheckBox checkBoxSiteAutoFill;
        private DevComponents.DotNetBar.ButtonX buttonPathSitesFile;
        /// <summary>
        /// Shows the chosen sites file path; it differs from the stored path only while
        /// m_fChangePathSitesFileValText is set.
        /// </summary>
        private System.Windows.Forms.Label labelPathSitesFileVal;
        /// <summary>
        /// Its data source is the three radius entries built in radioButtonGPSAlt_CheckedChanged;
        /// buttonOK_Click casts its SelectedValue to int when saving.
        /// </summary>
        private Combobox comboboxSiteAutoFillRadius;
        private System.Windows.Forms.Label labelSiteAutoFillRadius;
        private DevComponents.DotNetBar.ButtonX buttonEditSitesList;
        /// <summary>
        /// Check boxes are on; BeforeCheck, AfterCheck and BeforeSelect are handled to link the
        /// info node to its sub nodes and to keep sub nodes unselectable.
        /// </summary>
        private System.Windows.Forms.TreeView treeViewReport;
        private DevComponents.DotNetBar.ButtonX buttonReportItemUp;
        private DevComponents.DotNetBar.ButtonX buttonReportItemDown;
        /// <summary>
        /// Tree nodes are created in field initializers, so they exist before the constructor body
        /// attaches them to the tree.
        /// </summary>
        private System.Windows.Forms.TreeNode treeNodeReportInfo = new System.Windows.Forms.TreeNode();
        private System.Windows.Forms.TreeNode treeNodeReportDeviceInfo = new System.Windows.Forms.TreeNode();
        private System.Windows.Forms.TreeNode treeNodeReportCalDueDate = new System.Windows.Forms.TreeNode();
        private System.Windows.Forms.TreeNode treeNodeReportLocation = new System.Windows.Forms.TreeNode();
        private System.Windows.Forms.TreeNode treeNodeReportComment = new System.Windows.Forms.TreeNode();
        private System.Windows.Forms.TreeNode treeNodeReportTableValues = new System.Windows.Forms.TreeNode();
        private System.Windows.Forms.TreeNode treeNodeReportGraph = new System.Windows.Forms.TreeNode();
        private System.Windows.Forms.TreeNode treeNodeReportPictures = new System.Windows.Forms.TreeNode();
        private System.Windows.Forms.TreeNode treeNodeReportParameters = new System.Windows.Forms.TreeNode();
        /// <summary>
        /// Holds the custom logo path; SetReadApplicationSetting_PathReportLogo tests it with
        /// File.Exists before using it.
        /// </summary>
        private System.Windows.Forms.Label labelPathLogoVal;
        /// <summary>
        /// The three logo radio buttons share radioButtonReport_Click, which updates the pending
        /// logo value on user clicks.
        /// </summary>
        private System.Windows.Forms.RadioButton radioButtonReportCustom;
        private System.Windows.Forms.RadioButton radioButtonReportDefaultLogo;
        private System.Windows.Forms.RadioButton radioButtonReportNoLogo;
        private System.Windows.Forms.Panel panelradioButtonReport;

        #endregion

        #region Construction

        /// <summary>
        /// Private class constructor, only used to create the single instance
        /// </summary>
        private ApplicationSettingsForm()
            : base()
        {
            // InitializeComponent must run first, since every line below uses controls it creates.
            InitializeComponent();

            // Pointing each button's Tag at its path label lets a single handler,
            // buttonChangeDirectory_Click, serve all four buttons.
            buttonPathDatabase.Tag = this.labelPathDatabaseVal;
            buttonPathExport.Tag = this.labelPathExportVal;
            buttonPathSetups.Tag = this.labelPathSetupsVal;
            buttonPathStandards.Tag = this.labelPathStandardsVal;

            // The sorter must be in place before Sort is called; TreeView sorts the siblings at
            // each level by comparing their int Tags.
            this.treeViewReport.TreeViewNodeSorter = new CReportNodeSorter();  // Sort uses member IComparer.Compare in CReportNodeSorter.Compare
            // Tags 1 to 5 give the default print order of the top-level sections. TakeAppSettings
            // later replaces them with stored positions, and the Up and Down handlers rely on them
            // being the distinct values 1 to the number of top-level nodes.
            this.treeNodeReportInfo.Tag = 1;  // For sorting, TreeView.Sort() uses CReportNodeSorter
            this.treeNodeReportTableValues.Tag = 2;
            this.treeNodeReportGraph.Tag = 3;
            this.treeNodeReportPictures.Tag = 4;
            this.treeNodeReportParameters.Tag = 5;
            // Info sub nodes get tags from 101 upward. They are only sorted among themselves under
            // their parent, and the Up and Down handlers never move them because those loop over
            // top-level nodes only.
            this.treeNodeReportDeviceInfo.Tag = 101;  // For sorting, TreeView.Sort() uses CReportNodeSorter
            this.treeNodeReportCalDueDate.Tag = 102;
            this.treeNodeReportLocation.Tag = 103;
            this.treeNodeReportComment.Tag = 104;

            // The four sub nodes go under the info node; their check states drive its check state
            // in treeViewReport_AfterCheck.
            this.treeNodeReportInfo.Nodes.AddRange(new TreeNode[] { this.treeNodeReportDeviceInfo, this.treeNodeReportCalDueDate, this.treeNodeReportLocation, this.treeNodeReportComment });
            // The top-level order here matches tags 1 to 5, so the tree is in default order even
            // before any Sort.
            this.treeViewReport.Nodes.AddRange(new TreeNode[] { this.treeNodeReportInfo, this.treeNodeReportTableValues, this.treeNodeReportGraph, this.treeNodeReportPictures, this.treeNodeReportParameters });
        }

        #endregion

        #region PublicMethods

        /// <summary>
        /// Shows the single instance of this form as a modal dialog
        /// </summary>
        /// <returns>The status of this dialog when it ended</returns>
        public static DialogResult ShowDialogStatic()
        {
            // The instance is created on the first call and kept in a static field; later calls
            // reuse the same form object rather than building a new one.
            if (m_AppSettForm == null)
            {
                m_AppSettForm = new ApplicationSettingsForm();
            }
            // ShowDialog blocks until the dialog closes. OK comes from buttonOK's DialogResult,
            // whose click handler has already written the settings by then.
            return m_AppSettForm.ShowDialog();
        }

        #endregion

        #region PrivateMethods

        /// <summary>
        /// Puts multilingual links to all respective elements 
        /// </summary>
        private void AssignMultilingualTexts()
        {
            // The title uses a fixed key. Most lookups below use the control's Name as the key, so
            // renaming a control changes which dictionary entry it gets.
            this.Text = CDictionary.GetDictionaryEntry("ApplicationSettingsFormTitle");

            buttonOK.Text = CDictionary.GetDictionaryEntry(buttonOK.Name);
            buttonCancel.Text = CDictionary.GetDictionaryEntry(buttonCancel.Name);

            this.tabItemPrefDateTime.Text = CDictionary.GetDictionaryEntry(this.tabItemPrefDateTime.Name);
            this.tabItemPrefDirectories.Text = CDictionary.GetDictionaryEntry(this.tabItemPrefDirectories.Name);
            this.tabItemPrefExport.Text = CDictionary.GetDictionaryEntry(this.tabItemPrefExport.Name);
            this.tabItemMisc.Text = CDictionary.GetDictionaryEntry(this.tabItemMisc.Name);
            this.tabItemGPS.Text = CDictionary.GetDictionaryEntry(this.tabItemGPS.Name);
            this.tabItemReport.Text = CDictionary.GetDictionaryEntry(this.tabItemReport.Name);

            this.labelDateFormat.Text = CDictionary.GetDictionaryEntry(this.labelDateFormat.Name);
            this.radioButtonDateFormatDDMMYYYY.Text = CDictionary.GetDictionaryEntry(this.radioButtonDateFormatDDMMYYYY.Name);
            this.radioButtonDateFormatMMDDYYYY.Text = CDictionary.GetDictionaryEntry(this.radioButtonDateFormatMMDDYYYY.Name);
            this.radioButtonDateFormatYYYYMMDD.Text = CDictionary.GetDictionaryEntry(this.radioButtonDateFormatYYYYMMDD.Name);

            this.labelTimeFormat.Text = CDictionary.GetDictionaryEntry(this.labelTimeFormat.Name);
            this.radioButton12h.Text = CDictionary.GetDictionaryEntry(this.radioButton12h.Name);
            this.radioButton24h.Text = CDictionary.GetDictionaryEntry(this.radioButton24h.Name);

            this.labelSync.Text = CDictionary.GetDictionaryEntry(this.labelSync.Name);
            this.checkBoxCheckDeviation.Text = CDictionary.GetDictionaryEntry(this.checkBoxCheckDeviation.Name);
            this.checkBoxConfirmCorr.Text = CDictionary.GetDictionaryEntry(this.checkBoxConfirmCorr.Name);

            this.labelPathDatabase.Text = CDictionary.GetDictionaryEntry(this.labelPathDatabase.Name);
            this.labelPathExport.Text = CDictionary.GetDictionaryEntry(this.labelPathExport.Name);
            this.labelPathSetups.Text = CDictionary.GetDictionaryEntry(this.labelPathSetups.Name);
            this.labelPathStandards.Text = CDictionary.GetDictionaryEntry(this.labelPathStandards.Name);
            // These tooltips also serve as the folder dialog description in
            // buttonChangeDirectory_Click.
            this.buttonPathDatabase.Tooltip = CDictionary.GetDictionaryEntry("PathDescriptionDatabase");
            this.buttonPathExport.Tooltip = CDictionary.GetDictionaryEntry("PathDescriptionExport");
            this.buttonPathSetups.Tooltip = CDictionary.GetDictionaryEntry("PathDescriptionSetups");
            this.buttonPathStandards.Tooltip = CDictionary.GetDictionaryEntry("PathDescriptionStandards");

            this.labelDecimalSeparator.Text = CDictionary.GetDictionaryEntry(this.labelDecimalSeparator.Name);
            this.radioButtonDecSepComma.Text = CDictionary.GetDictionaryEntry(this.radioButtonDecSepComma.Name);
            this.radioButtonDecSepPoint.Text = CDictionary.GetDictionaryEntry(this.radioButtonDecSepPoint.Name);

            this.labelColoumSeparator.Text = CDictionary.GetDictionaryEntry(this.labelColoumSeparator.Name);
            this.radioButtonColSepComma.Text = CDictionary.GetDictionaryEntry(this.radioButtonColSepComma.Name);
            this.radioButtonColSepSemicolon.Text = CDictionary.GetDictionaryEntry(this.radioButtonColSepSemicolon.Name);
            this.radioButtonColSepTab.Text = CDictionary.GetDictionaryEntry(this.radioButtonColSepTab.Name);

            this.labelCSVFileContents.Text = CDictionary.GetDictionaryEntry(this.labelCSVFileContents.Name);
            this.radioButtonCSVSeparateFile.Text = CDictionary.GetDictionaryEntry(this.radioButtonCSVSeparateFile.Name);
            this.radioButtonCSVOneFile.Text = CDictionary.GetDictionaryEntry(this.radioButtonCSVOneFile.Name);

            this.labelProgramStart.Text = CDictionary.GetDictionaryEntry(this.labelProgramStart.Name);
            this.checkBoxStartMeas.Text = CDictionary.GetDictionaryEntry(this.checkBoxStartMeas.Name);

            this.labelNextCal.Text = CDictionary.GetDictionaryEntry(this.labelNextCal.Name);
            this.checkBoxWarnCal.Text = CDictionary.GetDictionaryEntry(this.checkBoxWarnCal.Name);
            this.labelBeforeCal.Text = CDictionary.GetDictionaryEntry(this.labelBeforeCal.Name);

            this.labelGPSFormat.Text = CDictionary.GetDictionaryEntry(this.labelGPSFormat.Name);
            this.radioButtonGPSFormatDMS.Text = CDictionary.GetDictionaryEntry(this.radioButtonGPSFormatDMS.Name);
            this.labelGPSFormatDMS.Text = CDictionary.GetDictionaryEntry(this.labelGPSFormatDMS.Name);
            this.radioButtonGPSFormatMinDec.Text = CDictionary.GetDictionaryEntry(this.radioButtonGPSFormatMinDec.Name);
            this.labelGPSFormatMinDec.Text = CDictionary.GetDictionaryEntry(this.labelGPSFormatMinDec.Name);
            this.radioButtonGPSFormatDegDec.Text = CDictionary.GetDictionaryEntry(this.radioButtonGPSFormatDegDec.Name);
            this.labelGPSFormatDegDec.Text = CDictionary.GetDictionaryEntry(this.labelGPSFormatDegDec.Name);
            this.labelGPSAltitude.Text = CDictionary.GetDictionaryEntry(this.labelGPSAltitude.Name);
            this.radioButtonGPSAltMeter.Text = CDictionary.GetDictionaryEntry(this.radioButtonGPSAltMeter.Name);
            this.radioButtonGPSAltFeet.Text = CDictionary.GetDictionaryEntry(this.radioButtonGPSAltFeet.Name);
            this.radioButtonGPSAltYard.Text = CDictionary.GetDictionaryEntry(this.radioButtonGPSAltYard.Name);

            this.labelGPSSiteData.Text = CDictionary.GetDictionaryEntry(this.labelGPSSiteData.Name);
            this.checkBoxSiteAutoFill.Text = CDictionary.GetDictionaryEntry(this.checkBoxSiteAutoFill.Name);
            // The radius combobox takes the width of the auto-fill checkbox, whose AutoSize width
            // follows the translated text set just above, with a 75-pixel minimum; a checkbox 60
            // wide gives a combobox 75 wide.
            this.comboboxSiteAutoFillRadius.Width = this.checkBoxSiteAutoFill.Width;              // Automatic size combobox
            if (this.comboboxSiteAutoFillRadius.Width < 75)
                this.comboboxSiteAutoFillRadius.Width = 75;                                       // Automatic size combobox
            this.labelSiteAutoFillRadius.Text = CDictionary.GetDictionaryEntry(this.labelSiteAutoFillRadius.Name);
            this.buttonPathSitesFile.Tooltip = CDictionary.GetDictionaryEntry("PathDescriptionSitesFile");
            this.buttonEditSitesList.Text = CDictionary.GetDictionaryEntry(this.buttonEditSitesList.Name);

            this.labelReportElements.Text = CDictionary.GetDictionaryEntry(this.labelReportElements.Name);
            // Only tooltips are translated for the arrow buttons; their captions come from
            // InitializeComponent.
            this.buttonReportItemUp.Tooltip = CDictionary.GetDictionaryEntry(this.buttonReportItemUp.Name);
            this.buttonReportItemDown.Tooltip = CDictionary.GetDictionaryEntry(this.buttonReportItemDown.Name);
            // Tree nodes have no Name set, so their texts are looked up with fixed keys.
            this.treeNodeReportInfo.Text = CDictionary.GetDictionaryEntry("TVInfoReportCaption");
            this.treeNodeReportDeviceInfo.Text = CDictionary.GetDictionaryEntry("checkBoxReportDeviceInfo");
            this.treeNodeReportCalDueDate.Text = CDictionary.GetDictionaryEntry("checkBoxReportCalDueDate");
            this.treeNodeReportLocation.Text = CDictionary.GetDictionaryEntry("checkBoxReportLocation");
            this.treeNodeReportComment.Text = CDictionary.GetDictionaryEntry("checkBoxReportComment");
            this.treeNodeReportTableValues.Text = CDictionary.GetDictionaryEntry("checkBoxReportTableValues");
            this.treeNodeReportGraph.Text = CDictionary.GetDictionaryEntry("checkBoxReportGraph");
            this.treeNodeReportPictures.Text = CDictionary.GetDictionaryEntry("checkBoxReportPictures");
            this.treeNodeReportParameters.Text = CDictionary.GetDictionaryEntry("checkBoxReportParameters");

            this.labelPathLogo.Text = CDictionary.GetDictionaryEntry(this.labelPathLogo.Name);
            this.buttonPathLogo.Tooltip = CDictionary.GetDictionaryEntry("PathDescripitionReportLogo");

            // One translated caption is read once and copied to all six browse buttons.
            this.buttonPathDatabase.Text = CDictionary.GetDictionaryEntry("buttonBrowse");
            this.buttonPathExport.Text = this.buttonPathDatabase.Text;
            this.buttonPathSetups.Text = this.buttonPathDatabase.Text;
            this.buttonPathStandards.Text = this.buttonPathDatabase.Text;
            this.buttonPathLogo.Text = this.buttonPathDatabase.Text;
            this.buttonPathSitesFile.Text = this.buttonPathDatabase.Text;

            // The logo choices reuse dictionary entries from other screens; the default logo
            // caption is a fixed literal and is not translated.
            this.radioButtonReportNoLogo.Text = CDictionary.GetDictionaryEntry("labelDSInfoNoImage");
            this.radioButtonReportDefaultLogo.Text = "Jalvanor Logo";
            this.radioButtonReportCustom.Text = CDictionary.GetDictionaryEntry("buttonItemImageAddFile");
        }

        /// <summary>
        /// Transfer all settings from the application settings wrapper class to the controls of this form
        /// </summary>
        private void TakeAppSettings()
        {
            // A radio button ends up checked only when the stored string equals its Tag; if the
            // stored value matches none of the Tags, every button in the group is left unchecked.
            this.radioButtonDateFormatDDMMYYYY.Checked = (CApplicationSettings.DateFormat == this.radioButtonDateFormatDDMMYYYY.Tag as string);
            this.radioButtonDateFormatMMDDYYYY.Checked = (CApplicationSettings.DateFormat == this.radioButtonDateFormatMMDDYYYY.Tag as string);
            this.radioButtonDateFormatYYYYMMDD.Checked = (CApplicationSettings.DateFormat == this.radioButtonDateFormatYYYYMMDD.Tag as string);

            this.radioButton12h.Checked = (CApplicationSettings.TimeFormat == this.radioButton12h.Tag as string);
            this.radioButton24h.Checked = (CApplicationSettings.TimeFormat == this.radioButton24h.Tag as string);

            this.checkBoxCheckDeviation.Checked = CApplicationSettings.CheckTimeDeviation;
            this.checkBoxConfirmCorr.Checked = CApplicationSettings.ConfirmTimeCorrection;

            // Directory labels show the stored paths, and buttonChangeDirectory_Click may replace
            // these texts before OK.
            this.labelPathDatabaseVal.Text = CApplicationSettings.DirectoryDatabase;
            this.labelPathExportVal.Text = CApplicationSettings.DirectoryExport;
            this.labelPathSetupsVal.Text = CApplicationSettings.DirectoryDeviceSetups;
            this.labelPathStandardsVal.Text = CApplicationSettings.DirectoryStandards;

            this.radioButtonDecSepComma.Checked = (CApplicationSettings.ExportDecimalSeparator == this.radioButtonDecSepComma.Tag as string);
            this.radioButtonDecSepPoint.Checked = (CApplicationSettings.ExportDecimalSeparator == this.radioButtonDecSepPoint.Tag as string);

            this.radioButtonColSepComma.Checked = (CApplicationSettings.ExportColumnSeparator == this.radioButtonColSepComma.Tag as string);
            this.radioButtonColSepSemicolon.Checked = (CApplicationSettings.ExportColumnSeparator == this.radioButtonColSepSemicolon.Tag as string);
            this.radioButtonColSepTab.Checked = (CApplicationSettings.ExportColumnSeparator == this.radioButtonColSepTab.Tag as string);

            // Both radio buttons are set from the one bool, so exactly one of them is checked.
            this.radioButtonCSVSeparateFile.Checked = !CApplicationSettings.ExportToOneFile;
            this.radioButtonCSVOneFile.Checked = CApplicationSettings.ExportToOneFile;

            // Only a stored value of 30 shows the box checked; any other value shows it unchecked
            // and becomes 10 if OK is pressed.
            this.checkBoxStartMeas.Checked = (CApplicationSettings.StartWithTVC == 30);

            this.checkBoxWarnCal.Checked = CApplicationSettings.WarnCalibration;
            // NumericUpDown throws ArgumentOutOfRangeException when the stored value lies outside
            // its range of 0 to 99.
            this.numericUpDownBeforeCal.Value = CApplicationSettings.WarnDaysBeforeCal;

            this.radioButtonGPSFormatDMS.Checked = (CApplicationSettings.GPSFormat == this.radioButtonGPSFormatDMS.Tag as string);
            this.radioButtonGPSFormatMinDec.Checked = (CApplicationSettings.GPSFormat == this.radioButtonGPSFormatMinDec.Tag as string);
            this.radioButtonGPSFormatDegDec.Checked = (CApplicationSettings.GPSFormat == this.radioButtonGPSFormatDegDec.Tag as string);

            // Checking an altitude radio button that was not checked before raises
            // radioButtonGPSAlt_CheckedChanged, which refills the radius combobox with labels in
            // that unit. If the same button was already checked, the combobox keeps its earlier
            // list and selection.
            this.radioButtonGPSAltMeter.Checked = (CApplicationSettings.GPSAltitudeUnit == this.radioButtonGPSAltMeter.Tag as string);
            this.radioButtonGPSAltFeet.Checked = (CApplicationSettings.GPSAltitudeUnit == this.radioButtonGPSAltFeet.Tag as string);
            this.radioButtonGPSAltYard.Checked = (CApplicationSettings.GPSAltitudeUnit == this.radioButtonGPSAltYard.Tag as string);

            // A change in this check state enables or disables the radius combobox through
            // checkBoxSiteAutoFill_CheckedChanged.
            this.checkBoxSiteAutoFill.Checked = CApplicationSettings.GPSSiteDataAutoFill;
            this.labelPathSitesFileVal.Text = CApplicationSettings.GPSSitesPath;
            // The label now shows the stored path, so no sites file change is pending.
            m_fChangePathSitesFileValText = false;

            // Stored print positions become the top-level node Tags, and Sort reorders the tree by
            // them.
            this.treeNodeReportInfo.Tag = CApplicationSettings.PrintReportInfoOrder;
            this.treeNodeReportTableValues.Tag = CApplicationSettings.PrintReportTableValuesOrder;
            this.treeNodeReportGraph.Tag = CApplicationSettings.PrintReportGraphicOrder;
            this.treeNodeReportPictures.Tag = CApplicationSettings.PrintReportPicturesOrder;
            this.treeNodeReportParameters.Tag = CApplicationSettings.PrintReportMeasParamsOrder;
            this.treeViewReport.Sort();
            // After expanding, the first top-level node is selected when nothing is, so the Up and
            // Down buttons have a node to act on.
            this.treeViewReport.ExpandAll();
            if (this.treeViewReport.SelectedNode == null)
                this.treeViewReport.SelectedNode = this.treeViewReport.Nodes[0];

            // Setting Checked in code raises BeforeCheck with an Unknown action, which clears
            // m_fTreeNodeReportUserAction. treeViewReport_AfterCheck therefore does not cascade,
            // and each stored state is applied as it is.
            this.treeNodeReportDeviceInfo.Checked = CApplicationSettings.PrintReportDeviceInfo;
            this.treeNodeReportCalDueDate.Checked = CApplicationSettings.PrintReportCalDueDate;
            this.treeNodeReportLocation.Checked = CApplicationSettings.PrintReportLocation;
            this.treeNodeReportComment.Checked = CApplicationSettings.PrintReportComment;

            this.treeNodeReportTableValues.Checked = CApplicationSettings.PrintReportTableValues;
            this.treeNodeReportGraph.Checked = CApplicationSettings.PrintReportGraphic;
            this.treeNodeReportPictures.Checked = CApplicationSettings.PrintReportPictures;
            this.treeNodeReportParameters.Checked = CApplicationSettings.PrintReportMeasParams;
            // The info node has no stored state of its own here; it is checked whenever any of its
            // four sub nodes is.
            this.treeNodeReportInfo.Checked = TreeNodeReportInfoSubNodeChecked;      // Ensure that (partial checked) parent is checked...

            // The pending logo value starts as the stored one, and the radio buttons and custom
            // path label are then set from the stored setting.
            m_strActPathLogoVal = CApplicationSettings.PathReportLogo;
            SetReadApplicationSetting_PathReportLogo(true);
        }

        #endregion

        #region EventHandlers

        private void ApplicationSettingsForm_Load(object sender, System.EventArgs e)
        {
            // Translated texts are set first, then the current settings are copied into the
            // controls.
            AssignMultilingualTexts();
            TakeAppSettings();
        }

        /// <summary>
        /// Writes each control value back into CApplicationSettings and raises change notifications
        /// only for values that differ from the stored ones. Because buttonOK has DialogResult OK,
        /// the dialog closes after this runs.
        /// </summary>
        private void buttonOK_Click(object sender, System.EventArgs e)
        {
            // Holds each path label in turn while its text is copied into the matching directory
            // setting.
            Control control = null;

            string date_format = string.Empty;
            // date_format stays empty when no date radio button is checked; the comparison below
            // then sees the empty string as a change, stores it and raises the event.
            if (this.radioButtonDateFormatDDMMYYYY.Checked)
                date_format = this.radioButtonDateFormatDDMMYYYY.Tag as string;
            else if (this.radioButtonDateFormatMMDDYYYY.Checked)
                date_format = this.radioButtonDateFormatMMDDYYYY.Tag as string;
            else if (this.radioButtonDateFormatYYYYMMDD.Checked)
                date_format = this.radioButtonDateFormatYYYYMMDD.Tag as string;
            // OnDateFormatChanged is raised only when the format really changes, so pressing OK
            // without edits does not notify listeners.
            if (!date_format.Equals(CApplicationSettings.DateFormat))
            {
                CApplicationSettings.DateFormat = date_format;
                CSharedObjects.OnDateFormatChanged(new System.EventArgs());
            }

            // Time format follows the same rule: the Tag of the checked button, an empty string if
            // none is checked, and an event only on change.
            string time_format = string.Empty;
            if (this.radioButton12h.Checked)
                time_format = this.radioButton12h.Tag as string;
            else if (this.radioButton24h.Checked)
                time_format = this.radioButton24h.Tag as string;
            if (!time_format.Equals(CApplicationSettings.TimeFormat))
            {
                CApplicationSettings.TimeFormat = time_format;
                CSharedObjects.OnTimeFormatChanged(new System.EventArgs());
            }

            CApplicationSettings.CheckTimeDeviation = this.checkBoxCheckDeviation.Checked;
            CApplicationSettings.ConfirmTimeCorrection = this.checkBoxConfirmCorr.Checked;

            control = this.labelPathDatabaseVal;
            if (control != null)
                CApplicationSettings.DirectoryDatabase = control.Text;

            control = this.labelPathExportVal;
            if (control != null)
                CApplicationSettings.DirectoryExport = control.Text;

            control = this.labelPathSetupsVal;
            if (control != null)
                CApplicationSettings.DirectoryDeviceSetups = control.Text;

            // User standards are reloaded from the new directory only when that directory changes.
            control = this.labelPathStandardsVal;
            if (control != null)
                if (control.Text != CApplicationSettings.DirectoryStandards)
                {
                    CApplicationSettings.DirectoryStandards = control.Text;
                    CSharedObjects.UserStandards = Jalvanor.Standard.NBM.CStandardSet.LoadUserStandards(CApplicationSettings.DirectoryStandards);
                }

            // When no decimal separator radio button is checked, the stored separator is left as
            // it was, unlike the date and time formats above.
            if (this.radioButtonDecSepComma.Checked)
                CApplicationSettings.ExportDecimalSeparator = this.radioButtonDecSepComma.Tag as string;
            else if (this.radioButtonDecSepPoint.Checked)
                CApplicationSettings.ExportDecimalSeparator = this.radioButtonDecSepPoint.Tag as string;

            // Column separator follows the same rule: an unchecked group leaves the stored
            // separator unchanged.
            if (this.radioButtonColSepComma.Checked)
                CApplicationSettings.ExportColumnSeparator = this.radioButtonColSepComma.Tag as string;
            else if (this.radioButtonColSepSemicolon.Checked)
                CApplicationSettings.ExportColumnSeparator = this.radioButtonColSepSemicolon.Tag as string;
            else if (this.radioButtonColSepTab.Checked)
                CApplicationSettings.ExportColumnSeparator = this.radioButtonColSepTab.Tag as string;

            // Only the one-file radio button is read; the separate-file state is its complement.
            CApplicationSettings.ExportToOneFile = this.radioButtonCSVOneFile.Checked;

            // Checked maps to 30 and unchecked to 10, matching the test in TakeAppSettings.
            if (this.checkBoxStartMeas.Checked)
                CApplicationSettings.StartWithTVC = 30;
            else
                CApplicationSettings.StartWithTVC = 10;

            CApplicationSettings.WarnCalibration = this.checkBoxWarnCal.Checked;
            // Value is decimal; with the default zero decimal places it holds whole numbers from 0
            // to 99, so the int cast loses nothing.
            CApplicationSettings.WarnDaysBeforeCal = (int)this.numericUpDownBeforeCal.Value;

            string gps_format = string.Empty;
            if (this.radioButtonGPSFormatDMS.Checked)
                gps_format = this.radioButtonGPSFormatDMS.Tag as string;
            else if (this.radioButtonGPSFormatMinDec.Checked)
                gps_format = this.radioButtonGPSFormatMinDec.Tag as string;
            else if (this.radioButtonGPSFormatDegDec.Checked)
                gps_format = this.radioButtonGPSFormatDegDec.Tag as string;
            // GPS format and altitude unit each raise their own change event only when they differ
            // from the stored value.
            if (!gps_format.Equals(CApplicationSettings.GPSFormat))
            {
                CApplicationSettings.GPSFormat = gps_format;
                CSharedObjects.OnGPSFormatChanged(new System.EventArgs());
            }

            string gps_altitude_unit = string.Empty;
            if (this.radioButtonGPSAltMeter.Checked)
                gps_altitude_unit = this.radioButtonGPSAltMeter.Tag as string;
            else if (this.radioButtonGPSAltFeet.Checked)
                gps_altitude_unit = this.radioButtonGPSAltFeet.Tag as string;
            else if (this.radioButtonGPSAltYard.Checked)
                gps_altitude_unit = this.radioButtonGPSAltYard.Tag as string;
            // The altitude unit changes only how the radius labels read; the radius values 30, 300
            // and 3000 are the same numbers in every unit.
            if (!gps_altitude_unit.Equals(CApplicationSettings.GPSAltitudeUnit))
            {
                CApplicationSettings.GPSAltitudeUnit = gps_altitude_unit;
                CSharedObjects.OnGPSHeightChanged(new System.EventArgs());
            }

            // f records whether the radius or the sites file changed, so listeners get a single
            // OnSitesModified call even when both did.
            bool f = false;
            CApplicationSettings.GPSSiteDataAutoFill = this.checkBoxSiteAutoFill.Checked;
            // The int cast needs a selected value in the combobox, which
            // radioButtonGPSAlt_CheckedChanged supplies when it fills the list.
            if ((int)comboboxSiteAutoFillRadius.SelectedValue != CApplicationSettings.GPSSiteAutoFillRadius)
            {
                CApplicationSettings.GPSSiteAutoFillRadius = (int)comboboxSiteAutoFillRadius.SelectedValue;
                f = true;
            }

            // The sites path is written and the file reloaded only when buttonPathSitesFile_Click
            // picked a file different from the stored one; clearing the flag first keeps a later
            // OK from loading it again.
            if (m_fChangePathSitesFileValText)
            {
                m_fChangePathSitesFileValText = false;                          // Reset flag
                CApplicationSettings.GPSSitesPath = labelPathSitesFileVal.Text;
                Jalvanor.Site.CSiteAutoFill.LoadSites(CApplicationSettings.GPSSitesPath);
                f = true;
            }

            if (f)
                Jalvanor.Site.CSiteAutoFill.OnSitesModified();

            // The current top-level Tags are the print positions shown in the tree, and each one
            // becomes the stored order of its section.
            CApplicationSettings.PrintReportInfoOrder = (int)this.treeNodeReportInfo.Tag;
            CApplicationSettings.PrintReportTableValuesOrder = (int)this.treeNodeReportTableValues.Tag;
            CApplicationSettings.PrintReportGraphicOrder = (int)this.treeNodeReportGraph.Tag;
            CApplicationSettings.PrintReportPicturesOrder = (int)this.treeNodeReportPictures.Tag;
            CApplicationSettings.PrintReportMeasParamsOrder = (int)this.treeNodeReportParameters.Tag;

            // Sub node check states are saved one by one; the info node's own check state is not
            // stored.
            CApplicationSettings.PrintReportDeviceInfo = this.treeNodeReportDeviceInfo.Checked;
            CApplicationSettings.PrintReportCalDueDate = this.treeNodeReportCalDueDate.Checked;
            CApplicationSettings.PrintReportLocation = this.treeNodeReportLocation.Checked;
            CApplicationSettings.PrintReportComment = this.treeNodeReportComment.Checked;

            CApplicationSettings.PrintReportPictures = this.treeNodeReportPictures.Checked;
            CApplicationSettings.PrintReportTableValues = this.treeNodeReportTableValues.Checked;
            CApplicationSettings.PrintReportGraphic = this.treeNodeReportGraph.Checked;
            CApplicationSettings.PrintReportMeasParams = this.treeNodeReportParameters.Checked;

            // m_strActPathLogoVal holds the choice made through radioButtonReport_Click or
            // buttonPathLogo_Click; after saving, the radio buttons are set again from the stored
            // value.
            CApplicationSettings.PathReportLogo = m_strActPathLogoVal;
            SetReadApplicationSetting_PathReportLogo(true);
        }

        /// <summary>
        /// Either set controls using setting CApplicationSettings.PathReportLogo 
        /// or
        /// Write setting CApplicationSettings.PathReportLogo using selected controls 
        /// </summary>
        /// <param name="fSet">True to set controls</param>
        private void SetReadApplicationSetting_PathReportLogo(bool fSet)
        {
            // With fSet true, the stored setting is read into the radio buttons. With fSet false,
            // only m_strActPathLogoVal is updated, and it reaches the settings when OK is clicked.
            if (fSet)   // Set controls?
            {   // Set controls using setting CApplicationSettings.PathReportLogo
                // Two reserved strings mark the default logo and no logo; any other stored value
                // is taken as a file path.
                if (CApplicationSettings.PathReportLogo == "Default Logo (Jalvanor Logo)")
                    this.radioButtonReportDefaultLogo.Checked = true;
                else if (CApplicationSettings.PathReportLogo == "No Logo")
                    this.radioButtonReportNoLogo.Checked = true;
                else
                {
                    // For a custom path the label is filled in too, so a later click on the custom
                    // radio button finds an existing file and does not reopen the file dialog.
                    this.radioButtonReportCustom.Checked = true;         // Define labelPathLogoVal else NEW crash
                    this.labelPathLogoVal.Text = CApplicationSettings.PathReportLogo;
                }
            }
            else
            {   // Write setting CApplicationSettings.PathReportLogo using selected controls
                // In write mode the no-logo and default radio buttons map to the reserved strings;
                // the custom case uses the path in the label.
                if (this.radioButtonReportNoLogo.Checked)
                    m_strActPathLogoVal = "No Logo";
                else if (this.radioButtonReportDefaultLogo.Checked)
                    m_strActPathLogoVal = "Default Logo (Jalvanor Logo)";
                else
                {   // Report Custom or Report Custom Change Logo button clicked
                    // A label that does not name an existing file, such as its designer text
                    // "...", opens the file dialog. If that dialog is cancelled,
                    // m_strActPathLogoVal keeps its previous value while the custom radio button
                    // stays checked.
                    if (File.Exists(this.labelPathLogoVal.Text))
                        m_strActPathLogoVal = this.labelPathLogoVal.Text;
                    else
                        this.buttonPathLogo_Click(this, null);             // Do not yet update CApplicationSettings.PathReportLogo
                }
            }
        }

        /// <summary>
        /// Shared Click handler of the four directory buttons. The button's Tag, set in the
        /// constructor, gives the label whose text is the starting folder and which receives the
        /// chosen folder. Nothing is written to the settings here; buttonOK_Click does that.
        /// </summary>
        private void buttonChangeDirectory_Click(object sender, System.EventArgs e)
        {
            if (sender is DevComponents.DotNetBar.ButtonX)
            {
                DevComponents.DotNetBar.ButtonX control = sender as DevComponents.DotNetBar.ButtonX;
                if (control.Tag is System.Windows.Forms.Label)
                {
                    Label label = control.Tag as Label;

                    // A missing tooltip becomes an empty description for the folder dialog.
                    string toolTip = control.Tooltip;
                    if (toolTip == null)
                        toolTip = string.Empty;

                    folderBrowserDialog.Description = toolTip;
                    folderBrowserDialog.SelectedPath = label.Text;

                    // Cancelling the folder dialog leaves the label unchanged.
                    if (folderBrowserDialog.ShowDialog(this) == DialogResult.OK)
                        label.Text = folderBrowserDialog.SelectedPath;
                }
            }
        }

        /// <summary>
        /// Also called from SetReadApplicationSetting_PathReportLogo with null EventArgs, which it
        /// never reads. The dialog starts in the user's Personal folder and has no file filter, so
        /// any file can be picked.
        /// </summary>
        private void buttonPathLogo_Click(object sender, System.EventArgs e)
        {
            using (OpenFileDialog dlg = new OpenFileDialog())
            {
                dlg.InitialDirectory = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal);
                if (dlg.ShowDialog(this) == DialogResult.OK)
                {
                    // Which logo radio button is checked does not change here; the chosen path
                    // becomes the pending value whichever button is checked.
                    this.labelPathLogoVal.Text = dlg.FileName;
                    m_strActPathLogoVal = labelPathLogoVal.Text;        // Ensure the custom logo is used and not the default logo
                }
            }
        }

        /// <summary>
        /// Change the size of the logo to fit the width of the report 
        /// </summary>
        /// <param name="image">Logo image</param>
        /// <param name="newWidth">Maximum width and height of the result</param>
        /// <returns>The resized image</returns>
        public static Image ResizeImage(Image image, int newWidth)
        {
            // Fits the image into a newWidth by newWidth square while keeping its aspect ratio:
            // for a 400 by 200 image and newWidth 100 the ratio is 2, so h becomes 50 and w stays
            // 100; for 200 by 400 the ratio 0.5 makes w 50 and h 100.
            int newHeight = newWidth, w = newWidth, h = newHeight;
            double ratio = (double)image.Width / (double)image.Height;

            // A ratio of exactly 1 takes the else branch, where w is multiplied by 1, giving a
            // square.
            if (ratio > 1)
                h = (int)(h / ratio);
            else
                w = (int)(w * ratio);

            // GetThumbnailImage returns a new Image and leaves the source as it is; the abort
            // callback is not used, so null and IntPtr.Zero are passed.
            return image.GetThumbnailImage(w, h, null, System.IntPtr.Zero);
        }

        private void checkBoxWarnCal_CheckedChanged(object sender, System.EventArgs e)
        {
            // The day count can be edited only while calibration warnings are on; its value is
            // still saved either way.
            this.numericUpDownBeforeCal.Enabled = this.checkBoxWarnCal.Checked;
        }

        /// <summary>
        /// Shared CheckedChanged handler of the three altitude radio buttons. It also runs for the
        /// button being unchecked, so only the newly checked one rebuilds the radius list.
        /// </summary>
        private void radioButtonGPSAlt_CheckedChanged(object sender, System.EventArgs e)
        {
            RadioButton radioButton = sender as RadioButton;
            if (radioButton == null)
                return;

            if (radioButton.Checked)
            {
                // Tag holds the unit string passed to GPSAltitudeToString.
                string unit = (string)radioButton.Tag;

                // The current selection carries over to the new list. Before any list exists
                // SelectedValue is null, and the stored radius is used instead, so the starting 30
                // is always replaced.
                int val = 30;
                if (comboboxSiteAutoFillRadius.SelectedValue == null)
                    val = CApplicationSettings.GPSSiteAutoFillRadius;
                else
                    val = (int)comboboxSiteAutoFillRadius.SelectedValue;
                comboboxSiteAutoFillRadius.Clear();
                // The values 30, 300 and 3000 stay fixed; only their display text is formatted in
                // the chosen unit. Setting SelectedValue afterwards picks the entry with the
                // carried-over value.
                comboboxSiteAutoFillRadius.DataSource = new CValueDisplayPair[]
                {
                    new CValueDisplayPair(30, CSharedObjects.GPSAltitudeToString(30.0, unit)),
                    new CValueDisplayPair(300, CSharedObjects.GPSAltitudeToString(300.0, unit)),
                    new CValueDisplayPair(3000, CSharedObjects.GPSAltitudeToString(3000.0, unit)),
                };
                comboboxSiteAutoFillRadius.SelectedValue = val;
            }
        }

        /// <summary>
        /// Picks a sites CSV file. The choice is held in the label and
        /// m_fChangePathSitesFileValText until buttonOK_Click or buttonEditSitesList_Click writes
        /// it to the settings.
        /// </summary>
        private void buttonPathSitesFile_Click(object sender, System.EventArgs e)
        {
            using (OpenFileDialog dlg = new OpenFileDialog())
            {
                string folder;
                try
                {
                    // The dialog opens in the stored file's folder. If that folder does not exist,
                    // or Path.GetDirectoryName throws on an invalid or too-long path, it opens in
                    // the Personal folder instead; a null path gives a null folder, which
                    // Directory.Exists reports as missing.
                    folder = Path.GetDirectoryName(CApplicationSettings.GPSSitesPath);
                    if (!Directory.Exists(folder))
                        folder = Environment.GetFolderPath(System.Environment.SpecialFolder.Personal);
                }
                catch  // ArgumentException, PathTooLongException
                {
                    folder = Environment.GetFolderPath(System.Environment.SpecialFolder.Personal);
                }
                dlg.InitialDirectory = folder;

                dlg.Filter = "*.csv|*.csv";
                if (dlg.ShowDialog(this) == DialogResult.OK)
                {
                    labelPathSitesFileVal.Text = dlg.FileName;
                    // The flag is set only when the chosen file differs from the stored path;
                    // picking the stored file again does not clear a flag set earlier.
                    if (labelPathSitesFileVal.Text != CApplicationSettings.GPSSitesPath)
                    {
                        m_fChangePathSitesFileValText = true;
                    }
                }
            }
        }

        /// <summary>
        /// Opens the sites editing wizard with the coordinate format currently selected in this
        /// form, which may not be saved yet; when no format radio button is checked, the DegDec
        /// button's Tag is used.
        /// </summary>
        private void buttonEditSitesList_Click(object sender, System.EventArgs e)
        {
            string format;
            if (this.radioButtonGPSFormatDMS.Checked)
                format = this.radioButtonGPSFormatDMS.Tag as string;
            else if (this.radioButtonGPSFormatMinDec.Checked)
                format = this.radioButtonGPSFormatMinDec.Tag as string;
            else
                format = this.radioButtonGPSFormatDegDec.Tag as string;

            // the list of a newly chosen sites file is edited
            if (m_fChangePathSitesFileValText)
            {
                // A sites file that was chosen but not saved is stored in the settings and loaded
                // here, before OK and even if the dialog is later cancelled, so the wizard edits
                // that file's list.
                m_fChangePathSitesFileValText = false;
                CApplicationSettings.GPSSitesPath = labelPathSitesFileVal.Text;
                Jalvanor.Site.CSiteAutoFill.LoadSites(CApplicationSettings.GPSSitesPath);
            }

            // The wizard counts as successful only when it returns a non-empty result whose first
            // element is true; the list is then written back to the sites path and listeners are
            // notified.
            object[] result = Wizard.ShowWizard(CDictionary.GetDictionaryEntry("WizardEditSitesTitle"), new WSEditSites(), new object[] { format });
            if (result != null && result.Length != 0 && (bool)result[0])
            {
                Jalvanor.Site.CSiteAutoFill.StoreSites(CApplicationSettings.GPSSitesPath);
                Jalvanor.Site.CSiteAutoFill.OnSitesModified();
            }
        }

        private void checkBoxSiteAutoFill_CheckedChanged(object sender, System.EventArgs e)
        {
            // The radius can be changed only while auto-fill is on; its selected value is still
            // saved either way.
            comboboxSiteAutoFillRadius.Enabled = this.checkBoxSiteAutoFill.Checked;
        }

        /// <summary>
        /// True if at least one sub item of the report info item is checked
        /// </summary>
        private bool TreeNodeReportInfoSubNodeChecked
        {
            // Used both for the initial info node state in TakeAppSettings and for the cascade in
            // treeViewReport_AfterCheck.
            get { return (this.treeNodeReportDeviceInfo.Checked || this.treeNodeReportCalDueDate.Checked || this.treeNodeReportLocation.Checked || this.treeNodeReportComment.Checked); }
        }

        /// <summary>
        /// Check the report info item and all sub items if at least one sub item is checked
        /// </summary>
        private void treeViewReport_AfterCheck(object sender, System.Windows.Forms.TreeViewEventArgs e)
        {
            // Only mouse or keyboard changes cascade. The check changes made below pass through
            // BeforeCheck with an Unknown action, which clears the flag, so their own AfterCheck
            // events do nothing and the cascade cannot recurse.
            if (m_fTreeNodeReportUserAction)
            {   // User action
                // A sub node change checks the info node when at least one sub node is checked and
                // unchecks it when none is; unchecking the last checked sub node also unchecks the
                // info node.
                if (e.Node == (this.treeNodeReportDeviceInfo) || e.Node == (this.treeNodeReportCalDueDate) || e.Node == (this.treeNodeReportLocation) || e.Node == (this.treeNodeReportComment))
                {   // Selected node is one of the info item's subnodes
                    bool fSubNodeChecked = TreeNodeReportInfoSubNodeChecked;
                    if (fSubNodeChecked && !this.treeNodeReportInfo.Checked)
                        this.treeNodeReportInfo.Checked = true;                      // Info node needs to be checked
                    else if (!fSubNodeChecked && this.treeNodeReportInfo.Checked)
                        this.treeNodeReportInfo.Checked = false;                     // Info node needs to be unchecked
                }
                // A user change on the info node copies its state to all four sub nodes.
                if (e.Node == (this.treeNodeReportInfo))
                {   // Info node is selected                   
                    this.treeNodeReportDeviceInfo.Checked = this.treeNodeReportCalDueDate.Checked = this.treeNodeReportLocation.Checked = this.treeNodeReportComment.Checked = this.treeNodeReportInfo.Checked;
                }
            }
        }

        private void treeViewReport_BeforeCheck(object sender, System.Windows.Forms.TreeViewCancelEventArgs e)
        {
            // Records whether the pending check change comes from the mouse or the keyboard; check
            // changes made in code report TreeViewAction.Unknown.
            m_fTreeNodeReportUserAction = (e.Action == TreeViewAction.ByKeyboard || e.Action == TreeViewAction.ByMouse);
        }

        private void treeViewReport_BeforeSelect(object sender, System.Windows.Forms.TreeViewCancelEventArgs e)
        {
            // Sub nodes can never become the selected node, so the Up and Down handlers only ever
            // work on top-level nodes.
            if (e.Node == (this.treeNodeReportDeviceInfo) || e.Node == (this.treeNodeReportCalDueDate) || e.Node == (this.treeNodeReportLocation) || e.Node == (this.treeNodeReportComment))
            {   // Sub nodes may not be selected
                e.Cancel = true;
                this.treeViewReport.SelectedNode = this.treeNodeReportInfo;     // Always select info node
            }
        }

        private void buttonReportItemUp_Click(object sender, System.EventArgs e)
        {
            // Swaps the selected node's position with the node one place above. With Graph at 3
            // and Table at 2, Table becomes 3 and Graph 2, and Sort then reorders the tree. A node
            // at position 1 has nothing above it and keeps its Tag.
            TreeNode currentNode = this.treeViewReport.SelectedNode;
            if (currentNode == null)
                return;

            int tag = (int)currentNode.Tag;
            foreach (TreeNode node in this.treeViewReport.Nodes)
            {
                int tag2 = (int)node.Tag;
                if (tag2 == tag - 1)
                    node.Tag = tag2 + 1;
                else if (tag2 == tag && tag2 != 1)
                    node.Tag = tag2 - 1;
            }
            this.treeViewReport.Sort();
            // The moved node is selected again after sorting, so repeated clicks keep moving the
            // same node.
            this.treeViewReport.SelectedNode = currentNode;
        }

        private void buttonReportItemDown_Click(object sender, System.EventArgs e)
        {
            TreeNode currentNode = this.treeViewReport.SelectedNode;
            if (currentNode == null)
                return;

            // Mirror of the Up handler: the node one position below moves up and the selected node
            // moves down, unless it is already last, at the position equal to the number of
            // top-level nodes.
            int tag = (int)currentNode.Tag;
            int nodeCount = this.treeViewReport.Nodes.Count;
            foreach (TreeNode node in this.treeViewReport.Nodes)
            {
                int tag2 = (int)node.Tag;
                if (tag2 == tag + 1)
                    node.Tag = tag2 - 1;
                else if (tag2 == tag && tag2 != nodeCount)
                    node.Tag = tag2 + 1;
            }
            this.treeViewReport.Sort();
            this.treeViewReport.SelectedNode = currentNode;
        }

        private void radioButtonReport_Click(object sender, System.EventArgs e)
        {
            // Click handler shared by the three logo radio buttons. Setting Checked in code does
            // not raise Click, so only user choices update the pending logo value.
            SetReadApplicationSetting_PathReportLogo(false);
        }
        #endregion

        #region Component Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Designer components, including the tab items created with this container, are
            // disposed only when disposing is true.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Compares the tag entries of two tree nodes (tag entry is set manually as a control and of type int)
        /// </summary>
        private class CReportNodeSorter : System.Collections.IComparer
        {

            public CReportNodeSorter()
            {}

            /// <summary>
            /// Orders tree nodes by their int Tags, ascending. A null node or null Tag compares
            /// equal to anything, and each Tag must be a boxed int for the unboxing cast to
            /// succeed.
            /// </summary>
            public int Compare(object x, object y)
            {
                TreeNode tx = x as TreeNode;
                TreeNode ty = y as TreeNode;

                if (tx == null || ty == null)
                    return 0;

                if (tx.Tag == null || ty.Tag == null)
                    return 0;

                int compareTagX = (int)tx.Tag;
                int compareTagY = (int)ty.Tag;

                if (compareTagX < compareTagY)
                    return -1;
                else if (compareTagX == compareTagY)
                    return 0;
                else
                    return 1;
            }

        }

        /// <summary>
        /// Builds the six tab pages, the OK and Cancel buttons and all panels, sets the radio
        /// button Tags to the strings stored in the settings, and wires the event handlers used
        /// above; the report tree nodes are added in the constructor instead.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.tabControl = new DevComponents.DotNetBar.TabControl();
            this.tabControlPanelDateTime = new DevComponents.DotNetBar.TabControlPanel();
            this.panelSync = new System.Windows.Forms.Panel();
            this.checkBoxConfirmCorr = new System.Windows.Forms.CheckBox();
            this.checkBoxCheckDeviation = new System.Windows.Forms.CheckBox();
            this.labelSync = new System.Windows.Forms.Label();
            this.panelTimeFormat = new System.Windows.Forms.Panel();
            this.radioButton24h = new System.Windows.Forms.RadioButton();
            this.radioButton12h = new System.Windows.Forms.RadioButton();
            this.labelTimeFormat = new System.Windows.Forms.Label();
            this.panelDateFormat = new System.Windows.Forms.Panel();
            this.radioButtonDateFormatYYYYMMDD = new System.Windows.Forms.RadioButton();
            this.radioButtonDateFormatDDMMYYYY = new System.Windows.Forms.RadioButton();
            this.radioButtonDateFormatMMDDYYYY = new System.Windows.Forms.RadioButton();
            this.labelDateFormat = new System.Windows.Forms.Label();
            this.tabItemPrefDateTime = new DevComponents.DotNetBar.TabItem(this.components);
            this.tabControlPanelReport = new DevComponents.DotNetBar.TabControlPanel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.panelradioButtonReport = new System.Windows.Forms.Panel();
            this.buttonPathLogo = new DevComponents.DotNetBar.ButtonX();
            this.labelPathLogoVal = new System.Windows.Forms.Label();
            this.radioButtonReportNoLogo = new System.Windows.Forms.RadioButton();
            this.radioButtonReportCustom = new System.Windows.Forms.RadioButton();
            this.radioButtonReportDefaultLogo = new System.Windows.Forms.RadioButton();
            this.labelPathLogo = new System.Windows.Forms.Label();
            this.panelElements = new System.Windows.Forms.Panel();
            this.buttonReportItemUp = new DevComponents.DotNetBar.ButtonX();
            this.buttonReportItemDown = new DevComponents.DotNetBar.ButtonX();
            this.treeViewReport = new System.Windows.Forms.TreeView();
            this.labelReportElements = new System.Windows.Forms.Label();
            this.tabItemReport = new DevComponents.DotNetBar.TabItem(this.components);
            this.tabControlPanelMisc = new DevComponents.DotNetBar.TabControlPanel();
            this.panelProgramStart = new System.Windows.Forms.Panel();
            this.checkBoxStartMeas = new System.Windows.Forms.CheckBox();
            this.labelProgramStart = new System.Windows.Forms.Label();
            this.panelNextCal = new System.Windows.Forms.Panel();
            this.labelBeforeCal = new System.Windows.Forms.Label();
            this.numericUpDownBeforeCal = new System.Windows.Forms.NumericUpDown();
            this.checkBoxWarnCal = new System.Windows.Forms.CheckBox();
            this.labelNextCal = new System.Windows.Forms.Label();
            this.tabItemMisc = new DevComponents.DotNetBar.TabItem(this.components);
            this.tabControlPanelGPS = new DevComponents.DotNetBar.TabControlPanel();
            this.panelGPSSiteData = new System.Windows.Forms.Panel();
            this.buttonEditSitesList = new DevComponents.DotNetBar.ButtonX();
            this.comboboxSiteAutoFillRadius = new Jalvanor.NBM_TS.Combobox();
            this.labelSiteAutoFillRadius = new System.Windows.Forms.Label();
            this.buttonPathSitesFile = new DevComponents.DotNetBar.ButtonX();
            this.labelPathSitesFileVal = new System.Windows.Forms.Label();
            this.checkBoxSiteAutoFill = new System.Windows.Forms.CheckBox();
            this.labelGPSSiteData = new System.Windows.Forms.Label();
            this.panelGPSHeight = new System.Windows.Forms.Panel();
            this.radioButtonGPSAltYard = new System.Windows.Forms.RadioButton();
            this.radioButtonGPSAltFeet = new System.Windows.Forms.RadioButton();
            this.radioButtonGPSAltMeter = new System.Windows.Forms.RadioButton();
            this.labelGPSAltitude = new System.Windows.Forms.Label();
            this.panelGPSFormat = new System.Windows.Forms.Panel();
            this.labelGPSFormatMinDec = new System.Windows.Forms.Label();
            this.labelGPSFormatDegDec = new System.Windows.Forms.Label();
            this.labelGPSFormatDMS = new System.Windows.Forms.Label();
            this.radioButtonGPSFormatDegDec = new System.Windows.Forms.RadioButton();
            this.radioButtonGPSFormatMinDec = new System.Windows.Forms.RadioButton();
            this.radioButtonGPSFormatDMS = new System.Windows.Forms.RadioButton();
            this.labelGPSFormat = new System.Windows.Forms.Label();
            this.tabItemGPS = new DevComponents.DotNetBar.TabItem(this.components);
            this.tabControlPanelExport = new DevComponents.DotNetBar.TabControlPanel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.radioButtonCSVOneFile = new System.Windows.Forms.RadioButton();
            this.radioButtonCSVSeparateFile = new System.Windows.Forms.RadioButton();
            this.labelCSVFileContents = new System.Windows.Forms.Label();
            this.panelExportCSV02 = new System.Windows.Forms.Panel();
            this.radioButtonColSepTab = new System.Windows.Forms.RadioButton();
            this.radioButtonColSepComma = new System.Windows.Forms.RadioButton();
            this.radioButtonColSepSemicolon = new System.Windows.Forms.RadioButton();
            this.labelColoumSeparator = new System.Windows.Forms.Label();
            this.panelExportCSV01 = new System.Windows.Forms.Panel();
            this.radioButtonDecSepComma = new System.Windows.Forms.RadioButton();
            this.radioButtonDecSepPoint = new System.Windows.Forms.RadioButton();
            this.labelDecimalSeparator = new System.Windows.Forms.Label();
            this.tabItemPrefExport = new DevComponents.DotNetBar.TabItem(this.components);
            this.tabControlPanelDirectories = new DevComponents.DotNetBar.TabControlPanel();
            this.panelDirectories = new System.Windows.Forms.Panel();
            this.buttonPathStandards = new DevComponents.DotNetBar.ButtonX();
            this.buttonPathSetups = new DevComponents.DotNetBar.ButtonX();
            this.labelPathStandardsVal = new System.Windows.Forms.Label();
            this.labelPathSetupsVal = new System.Windows.Forms.Label();
            this.labelPathStandards = new System.Windows.Forms.Label();
            this.labelPathSetups = new System.Windows.Forms.Label();
            this.buttonPathExport = new DevComponents.DotNetBar.ButtonX();
            this.buttonPathDatabase = new DevComponents.DotNetBar.ButtonX();
            this.labelPathExportVal = new System.Windows.Forms.Label();
            this.labelPathDatabaseVal = new System.Windows.Forms.Label();
            this.labelPathExport = new System.Windows.Forms.Label();
            this.labelPathDatabase = new System.Windows.Forms.Label();
            this.tabItemPrefDirectories = new DevComponents.DotNetBar.TabItem(this.components);
            this.buttonOK = new DevComponents.DotNetBar.ButtonX();
            this.buttonCancel = new DevComponents.DotNetBar.ButtonX();
            this.folderBrowserDialog = new System.Windows.Forms.FolderBrowserDialog();
            this.panelButtons = new DevComponents.DotNetBar.PanelEx();
            ((System.ComponentModel.ISupportInitialize)(this.tabControl)).BeginInit();
            this.tabControl.SuspendLayout();
            this.tabControlPanelDateTime.SuspendLayout();
            this.panelSync.SuspendLayout();
            this.panelTimeFormat.SuspendLayout();
            this.panelDateFormat.SuspendLayout();
            this.tabControlPanelReport.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panelradioButtonReport.SuspendLayout();
            this.panelElements.SuspendLayout();
            this.tabControlPanelMisc.SuspendLayout();
            this.panelProgramStart.SuspendLayout();
            this.panelNextCal.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownBeforeCal)).BeginInit();
            this.tabControlPanelGPS.SuspendLayout();
            this.panelGPSSiteData.SuspendLayout();
            this.panelGPSHeight.SuspendLayout();
            this.panelGPSFormat.SuspendLayout();
            this.tabControlPanelExport.SuspendLayout();
            this.panel3.SuspendLayout();
            this.panelExportCSV02.SuspendLayout();
            this.panelExportCSV01.SuspendLayout();
            this.tabControlPanelDirectories.SuspendLayout();
            this.panelDirectories.SuspendLayout();
            this.panelButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabControl
            // 
            this.tabControl.BackColor = System.Drawing.Color.Transparent;
            this.tabControl.CanReorderTabs = true;
            this.tabControl.ColorScheme.TabBackground = System.Drawing.Color.Empty;
            this.tabControl.ColorScheme.TabBackground2 = System.Drawing.Color.Empty;
            this.tabControl.ColorScheme.TabItemBackground2 = System.Drawing.Color.White;
            this.tabControl.ColorScheme.TabItemHotBackground = System.Drawing.Color.Gold;
            this.tabControl.ColorScheme.TabItemHotBackground2 = System.Drawing.Color.White;
            this.tabControl.ColorScheme.TabItemSelectedBackground = System.Drawing.Color.Orange;
            this.tabControl.ColorScheme.TabItemSelectedBackground2 = System.Drawing.Color.White;
            this.tabControl.ColorScheme.TabPanelBackground = System.Drawing.Color.White;
            this.tabControl.ColorScheme.TabPanelBackground2 = System.Drawing.Color.White;
            this.tabControl.Controls.Add(this.tabControlPanelDateTime);
            this.tabControl.Controls.Add(this.tabControlPanelReport);
            this.tabControl.Controls.Add(this.tabControlPanelMisc);
            this.tabControl.Controls.Add(this.tabControlPanelGPS);
            this.tabControl.Controls.Add(this.tabControlPanelExport);
            this.tabControl.Controls.Add(this.tabControlPanelDirectories);
            this.tabControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControl.Location = new System.Drawing.Point(0, 0);
            this.tabControl.Name = "tabControl";
            this.tabControl.SelectedTabFont = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold);
            this.tabControl.SelectedTabIndex = 0;
            this.tabControl.Size = new System.Drawing.Size(733, 473);
            this.tabControl.TabIndex = 1;
            this.tabControl.TabLayoutType = DevComponents.DotNetBar.eTabLayoutType.FitContainer;
            this.tabControl.Tabs.Add(this.tabItemPrefDateTime);
            this.tabControl.Tabs.Add(this.tabItemPrefDirectories);
            this.tabControl.Tabs.Add(this.tabItemPrefExport);
            this.tabControl.Tabs.Add(this.tabItemMisc);
            this.tabControl.Tabs.Add(this.tabItemGPS);
            this.tabControl.Tabs.Add(this.tabItemReport);
            this.tabControl.Text = "tabControl";
            // 
            // tabControlPanelDateTime
            // 
            this.tabControlPanelDateTime.Controls.Add(this.panelSync);
            this.tabControlPanelDateTime.Controls.Add(this.panelTimeFormat);
            this.tabControlPanelDateTime.Controls.Add(this.panelDateFormat);
            this.tabControlPanelDateTime.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControlPanelDateTime.Location = new System.Drawing.Point(0, 26);
            this.tabControlPanelDateTime.Name = "tabControlPanelDateTime";
            this.tabControlPanelDateTime.Padding = new System.Windows.Forms.Padding(1);
            this.tabControlPanelDateTime.Size = new System.Drawing.Size(733, 447);
            this.tabControlPanelDateTime.Style.BackColor1.Color = System.Drawing.Color.White;
            this.tabControlPanelDateTime.Style.BackColor2.Color = System.Drawing.Color.White;
            this.tabControlPanelDateTime.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine;
            this.tabControlPanelDateTime.Style.BorderColor.Color = System.Drawing.SystemColors.ControlDark;
            this.tabControlPanelDateTime.Style.BorderSide = ((DevComponents.DotNetBar.eBorderSide)(((DevComponents.DotNetBar.eBorderSide.Left | DevComponents.DotNetBar.eBorderSide.Right) 
            | DevComponents.DotNetBar.eBorderSide.Bottom)));
            this.tabControlPanelDateTime.Style.GradientAngle = 90;
            this.tabControlPanelDateTime.TabIndex = 1;
            this.tabControlPanelDateTime.TabItem = this.tabItemPrefDateTime;
            // 
            // panelSync
            // 
            this.panelSync.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelSync.BackColor = System.Drawing.Color.White;
            this.panelSync.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelSync.Controls.Add(this.checkBoxConfirmCorr);
            this.panelSync.Controls.Add(this.checkBoxCheckDeviation);
            this.panelSync.Controls.Add(this.labelSync);
            this.panelSync.Location = new System.Drawing.Point(12, 174);
            this.panelSync.Name = "panelSync";
            this.panelSync.Size = new System.Drawing.Size(711, 53);
            this.panelSync.TabIndex = 2;
            // 
            // checkBoxConfirmCorr
            // 
            this.checkBoxConfirmCorr.AutoSize = true;
            this.checkBoxConfirmCorr.Location = new System.Drawing.Point(252, 30);
            this.checkBoxConfirmCorr.Name = "checkBoxConfirmCorr";
            this.checkBoxConfirmCorr.Size = new System.Drawing.Size(128, 17);
            this.checkBoxConfirmCorr.TabIndex = 4;
            this.checkBoxConfirmCorr.Text = "checkBoxConfirmCorr";
            this.checkBoxConfirmCorr.UseVisualStyleBackColor = true;
            // 
            // checkBoxCheckDeviation
            // 
            this.checkBoxCheckDeviation.AutoSize = true;
            this.checkBoxCheckDeviation.Location = new System.Drawing.Point(252, 7);
            this.checkBoxCheckDeviation.Name = "checkBoxCheckDeviation";
            this.checkBoxCheckDeviation.Size = new System.Drawing.Size(150, 17);
            this.checkBoxCheckDeviation.TabIndex = 3;
            this.checkBoxCheckDeviation.Text = "checkBoxCheckDeviation";
            this.checkBoxCheckDeviation.UseVisualStyleBackColor = true;
            // 
            // labelSync
            // 
            this.labelSync.AutoSize = true;
            this.labelSync.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelSync.Location = new System.Drawing.Point(5, 7);
            this.labelSync.Name = "labelSync";
            this.labelSync.Size = new System.Drawing.Size(77, 16);
            this.labelSync.TabIndex = 2;
            this.labelSync.Text = "labelSync";
            // 
            // panelTimeFormat
            // 
            this.panelTimeFormat.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelTimeFormat.BackColor = System.Drawing.Color.White;
            this.panelTimeFormat.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelTimeFormat.Controls.Add(this.radioButton24h);
            this.panelTimeFormat.Controls.Add(this.radioButton12h);
            this.panelTimeFormat.Controls.Add(this.labelTimeFormat);
            this.panelTimeFormat.Location = new System.Drawing.Point(12, 106);
            this.panelTimeFormat.Name = "panelTimeFormat";
            this.panelTimeFormat.Size = new System.Drawing.Size(711, 53);
            this.panelTimeFormat.TabIndex = 1;
            // 
            // radioButton24h
            // 
            this.radioButton24h.AutoSize = true;
            this.radioButton24h.Location = new System.Drawing.Point(252, 30);
            this.radioButton24h.Name = "radioButton24h";
            this.radioButton24h.Size = new System.Drawing.Size(97, 17);
            this.radioButton24h.TabIndex = 3;
            this.radioButton24h.TabStop = true;
            this.radioButton24h.Tag = "HH:mm:ss";
            this.radioButton24h.Text = "radioButton24h";
            this.radioButton24h.UseVisualStyleBackColor = true;
            // 
            // radioButton12h
            // 
            this.radioButton12h.AutoSize = true;
            this.radioButton12h.Location = new System.Drawing.Point(252, 7);
            this.radioButton12h.Name = "radioButton12h";
            this.radioButton12h.Size = new System.Drawing.Size(97, 17);
            this.radioButton12h.TabIndex = 2;
            this.radioButton12h.TabStop = true;
            this.radioButton12h.Tag = "hh:mm:ss tt";
            this.radioButton12h.Text = "radioButton12h";
            this.radioButton12h.UseVisualStyleBackColor = true;
            // 
            // labelTimeFormat
            // 
            this.labelTimeFormat.AutoSize = true;
            this.labelTimeFormat.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelTimeFormat.Location = new System.Drawing.Point(5, 7);
            this.labelTimeFormat.Name = "labelTimeFormat";
            this.labelTimeFormat.Size = new System.Drawing.Size(126, 16);
            this.labelTimeFormat.TabIndex = 1;
            this.labelTimeFormat.Text = "labelTimeFormat";
            // 
            // panelDateFormat
            // 
            this.panelDateFormat.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelDateFormat.BackColor = System.Drawing.Color.White;
            this.panelDateFormat.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelDateFormat.Controls.Add(this.radioButtonDateFormatYYYYMMDD);
            this.panelDateFormat.Controls.Add(this.radioButtonDateFormatDDMMYYYY);
            this.panelDateFormat.Controls.Add(this.radioButtonDateFormatMMDDYYYY);
            this.panelDateFormat.Controls.Add(this.labelDateFormat);
            this.panelDateFormat.Location = new System.Drawing.Point(12, 15);
            this.panelDateFormat.Name = "panelDateFormat";
            this.panelDateFormat.Size = new System.Drawing.Size(711, 76);
            this.panelDateFormat.TabIndex = 0;
            // 
            // radioButtonDateFormatYYYYMMDD
            // 
            this.radioButtonDateFormatYYYYMMDD.AutoSize = true;
            this.radioButtonDateFormatYYYYMMDD.Location = new System.Drawing.Point(252, 53);
            this.radioButtonDateFormatYYYYMMDD.Name = "radioButtonDateFormatYYYYMMDD";
            this.radioButtonDateFormatYYYYMMDD.Size = new System.Drawing.Size(196, 17);
            this.radioButtonDateFormatYYYYMMDD.TabIndex = 3;
            this.radioButtonDateFormatYYYYMMDD.TabStop = true;
            this.radioButtonDateFormatYYYYMMDD.Tag = "yyyy-MM-dd";
            this.radioButtonDateFormatYYYYMMDD.Text = "radioButtonDateFormatYYYYMMDD";
            this.radioButtonDateFormatYYYYMMDD.UseVisualStyleBackColor = true;
            // 
            // radioButtonDateFormatDDMMYYYY
            // 
            this.radioButtonDateFormatDDMMYYYY.AutoSize = true;
            this.radioButtonDateFormatDDMMYYYY.Location = new System.Drawing.Point(252, 30);
            this.radioButtonDateFormatDDMMYYYY.Name = "radioButtonDateFormatDDMMYYYY";
            this.radioButtonDateFormatDDMMYYYY.Size = new System.Drawing.Size(196, 17);
            this.radioButtonDateFormatDDMMYYYY.TabIndex = 2;
            this.radioButtonDateFormatDDMMYYYY.TabStop = true;
            this.radioButtonDateFormatDDMMYYYY.Tag = "dd.MM.yyyy";
            this.radioButtonDateFormatDDMMYYYY.Text = "radioButtonDateFormatDDMMYYYY";
            this.radioButtonDateFormatDDMMYYYY.UseVisualStyleBackColor = true;
            // 
            // radioButtonDateFormatMMDDYYYY
            // 
            this.radioButtonDateFormatMMDDYYYY.AutoSize = true;
            this.radioButtonDateFormatMMDDYYYY.Location = new System.Drawing.Point(252, 7);
            this.radioButtonDateFormatMMDDYYYY.Name = "radioButtonDateFormatMMDDYYYY";
            this.radioButtonDateFormatMMDDYYYY.Size = new System.Drawing.Size(196, 17);
            this.radioButtonDateFormatMMDDYYYY.TabIndex = 1;
            this.radioButtonDateFormatMMDDYYYY.TabStop = true;
            this.radioButtonDateFormatMMDDYYYY.Tag = "MM/dd/yyyy";
            this.radioButtonDateFormatMMDDYYYY.Text = "radioButtonDateFormatMMDDYYYY";
            this.radioButtonDateFormatMMDDYYYY.UseVisualStyleBackColor = true;
            // 
            // labelDateFormat
            // 
            this.labelDateFormat.AutoSize = true;
            this.labelDateFormat.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelDateFormat.Location = new System.Drawing.Point(5, 7);
            this.labelDateFormat.Name = "labelDateFormat";
            this.labelDateFormat.Size = new System.Drawing.Size(124, 16);
            this.labelDateFormat.TabIndex = 0;
            this.labelDateFormat.Text = "labelDateFormat";
            // 
            // tabItemPrefDateTime
            // 
            this.tabItemPrefDateTime.AttachedControl = this.tabControlPanelDateTime;
            this.tabItemPrefDateTime.Name = "tabItemPrefDateTime";
            this.tabItemPrefDateTime.Text = "tabItemPrefDateTime";
            // 
            // tabControlPanelReport
            // 
            this.tabControlPanelReport.Controls.Add(this.panel2);
            this.tabControlPanelReport.Controls.Add(this.panelElements);
            this.tabControlPanelReport.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControlPanelReport.Location = new System.Drawing.Point(0, 26);
            this.tabControlPanelReport.Name = "tabControlPanelReport";
            this.tabControlPanelReport.Padding = new System.Windows.Forms.Padding(1);
            this.tabControlPanelReport.Size = new System.Drawing.Size(701, 415);
            this.tabControlPanelReport.Style.BackColor1.Color = System.Drawing.Color.White;
            this.tabControlPanelReport.Style.BackColor2.Color = System.Drawing.Color.White;
            this.tabControlPanelReport.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine;
            this.tabControlPanelReport.Style.BorderColor.Color = System.Drawing.SystemColors.ControlDark;
            this.tabControlPanelReport.Style.BorderSide = ((DevComponents.DotNetBar.eBorderSide)(((DevComponents.DotNetBar.eBorderSide.Left | DevComponents.DotNetBar.eBorderSide.Right) 
            | DevComponents.DotNetBar.eBorderSide.Bottom)));
            this.tabControlPanelReport.Style.GradientAngle = 90;
            this.tabControlPanelReport.TabIndex = 6;
            this.tabControlPanelReport.TabItem = this.tabItemReport;
            // 
            // panel2
            // 
            this.panel2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panel2.BackColor = System.Drawing.Color.White;
            this.panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel2.Controls.Add(this.panelradioButtonReport);
            this.panel2.Controls.Add(this.labelPathLogo);
            this.panel2.Location = new System.Drawing.Point(12, 222);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(679, 103);
            this.panel2.TabIndex = 2;
            // 
            // panelradioButtonReport
            // 
            this.panelradioButtonReport.Controls.Add(this.buttonPathLogo);
            this.panelradioButtonReport.Controls.Add(this.labelPathLogoVal);
            this.panelradioButtonReport.Controls.Add(this.radioButtonReportNoLogo);
            this.panelradioButtonReport.Controls.Add(this.radioButtonReportCustom);
            this.panelradioButtonReport.Controls.Add(this.radioButtonReportDefaultLogo);
            this.panelradioButtonReport.Location = new System.Drawing.Point(149, 3);
            this.panelradioButtonReport.Name = "panelradioButtonReport";
            this.panelradioButtonReport.Size = new System.Drawing.Size(481, 86);
            this.panelradioButtonReport.TabIndex = 26;
            // 
            // buttonPathLogo
            // 
            this.buttonPathLogo.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonPathLogo.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonPathLogo.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonPathLogo.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.buttonPathLogo.Location = new System.Drawing.Point(388, 60);
            this.buttonPathLogo.Name = "buttonPathLogo";
            this.buttonPathLogo.Size = new System.Drawing.Size(90, 16);
            this.buttonPathLogo.TabIndex = 2;
            this.buttonPathLogo.Text = "...";
            this.buttonPathLogo.Click += new System.EventHandler(this.buttonPathLogo_Click);
            // 
            // labelPathLogoVal
            // 
            this.labelPathLogoVal.AutoEllipsis = true;
            this.labelPathLogoVal.Location = new System.Drawing.Point(173, 62);
            this.labelPathLogoVal.Name = "labelPathLogoVal";
            this.labelPathLogoVal.Size = new System.Drawing.Size(209, 14);
            this.labelPathLogoVal.TabIndex = 21;
            this.labelPathLogoVal.Text = "...";
            // 
            // radioButtonReportNoLogo
            // 
            this.radioButtonReportNoLogo.AutoSize = true;
            this.radioButtonReportNoLogo.Location = new System.Drawing.Point(21, 13);
            this.radioButtonReportNoLogo.Name = "radioButtonReportNoLogo";
            this.radioButtonReportNoLogo.Size = new System.Drawing.Size(149, 17);
            this.radioButtonReportNoLogo.TabIndex = 23;
            this.radioButtonReportNoLogo.TabStop = true;
            this.radioButtonReportNoLogo.Text = "radioButtonReportNoLogo";
            this.radioButtonReportNoLogo.UseVisualStyleBackColor = true;
            this.radioButtonReportNoLogo.Click += new System.EventHandler(this.radioButtonReport_Click);
            // 
            // radioButtonReportCustom
            // 
            this.radioButtonReportCustom.AutoSize = true;
            this.radioButtonReportCustom.Location = new System.Drawing.Point(21, 59);
            this.radioButtonReportCustom.Name = "radioButtonReportCustom";
            this.radioButtonReportCustom.Size = new System.Drawing.Size(146, 17);
            this.radioButtonReportCustom.TabIndex = 25;
            this.radioButtonReportCustom.TabStop = true;
            this.radioButtonReportCustom.Text = "radioButtonReportCustom";
            this.radioButtonReportCustom.UseVisualStyleBackColor = true;
            this.radioButtonReportCustom.Click += new System.EventHandler(this.radioButtonReport_Click);
            // 
            // radioButtonReportDefaultLogo
            // 
            this.radioButtonReportDefaultLogo.AutoSize = true;
            this.radioButtonReportDefaultLogo.Location = new System.Drawing.Point(21, 36);
            this.radioButtonReportDefaultLogo.Name = "radioButtonReportDefaultLogo";
            this.radioButtonReportDefaultLogo.Size = new System.Drawing.Size(169, 17);
            this.radioButtonReportDefaultLogo.TabIndex = 24;
            this.radioButtonReportDefaultLogo.TabStop = true;
            this.radioButtonReportDefaultLogo.Text = "radioButtonReportDefaultLogo";
            this.radioButtonReportDefaultLogo.UseVisualStyleBackColor = true;
            this.radioButtonReportDefaultLogo.Click += new System.EventHandler(this.radioButtonReport_Click);
            // 
            // labelPathLogo
            // 
            this.labelPathLogo.AutoSize = true;
            this.labelPathLogo.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelPathLogo.Location = new System.Drawing.Point(5, 7);
            this.labelPathLogo.Name = "labelPathLogo";
            this.labelPathLogo.Size = new System.Drawing.Size(109, 16);
            this.labelPathLogo.TabIndex = 0;
            this.labelPathLogo.Text = "labelPathLogo";
            // 
            // panelElements
            // 
            this.panelElements.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelElements.BackColor = System.Drawing.Color.White;
            this.panelElements.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelElements.Controls.Add(this.buttonReportItemUp);
            this.panelElements.Controls.Add(this.buttonReportItemDown);
            this.panelElements.Controls.Add(this.treeViewReport);
            this.panelElements.Controls.Add(this.labelReportElements);
            this.panelElements.Location = new System.Drawing.Point(12, 15);
            this.panelElements.Name = "panelElements";
            this.panelElements.Size = new System.Drawing.Size(679, 192);
            this.panelElements.TabIndex = 1;
            // 
            // buttonReportItemUp
            // 
            this.buttonReportItemUp.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonReportItemUp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonReportItemUp.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonReportItemUp.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.buttonReportItemUp.Font = new System.Drawing.Font("Webdings", 18F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(2)));
            this.buttonReportItemUp.Location = new System.Drawing.Point(579, 59);
            this.buttonReportItemUp.Name = "buttonReportItemUp";
            this.buttonReportItemUp.Size = new System.Drawing.Size(30, 23);
            this.buttonReportItemUp.TabIndex = 2;
            this.buttonReportItemUp.Text = "5";
            this.buttonReportItemUp.Click += new System.EventHandler(this.buttonReportItemUp_Click);
            // 
            // buttonReportItemDown
            // 
            this.buttonReportItemDown.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonReportItemDown.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonReportItemDown.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonReportItemDown.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.buttonReportItemDown.Font = new System.Drawing.Font("Webdings", 18F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(2)));
            this.buttonReportItemDown.Location = new System.Drawing.Point(579, 98);
            this.buttonReportItemDown.Name = "buttonReportItemDown";
            this.buttonReportItemDown.Size = new System.Drawing.Size(30, 23);
            this.buttonReportItemDown.TabIndex = 3;
            this.buttonReportItemDown.Text = "6";
            this.buttonReportItemDown.Click += new System.EventHandler(this.buttonReportItemDown_Click);
            // 
            // treeViewReport
            // 
            this.treeViewReport.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.treeViewReport.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.treeViewReport.CheckBoxes = true;
            this.treeViewReport.HideSelection = false;
            this.treeViewReport.Location = new System.Drawing.Point(252, 7);
            this.treeViewReport.Name = "treeViewReport";
            this.treeViewReport.Size = new System.Drawing.Size(321, 167);
            this.treeViewReport.TabIndex = 1;
            this.treeViewReport.AfterCheck += new System.Windows.Forms.TreeViewEventHandler(this.treeViewReport_AfterCheck);
            this.treeViewReport.BeforeCheck += new System.Windows.Forms.TreeViewCancelEventHandler(this.treeViewReport_BeforeCheck);
            this.treeViewReport.BeforeSelect += new System.Windows.Forms.TreeViewCancelEventHandler(this.treeViewReport_BeforeSelect);
            // 
            // labelReportElements
            // 
            this.labelReportElements.AutoSize = true;
            this.labelReportElements.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelReportElements.Location = new System.Drawing.Point(5, 7);
            this.labelReportElements.Name = "labelReportElements";
            this.labelReportElements.Size = new System.Drawing.Size(154, 16);
            this.labelReportElements.TabIndex = 0;
            this.labelReportElements.Text = "labelReportElements";
            // 
            // tabItemReport
            // 
            this.tabItemReport.AttachedControl = this.tabControlPanelReport;
            this.tabItemReport.Name = "tabItemReport";
            this.tabItemReport.Text = "tabItemReport";
            // 
            // tabControlPanelMisc
            // 
            this.tabControlPanelMisc.Controls.Add(this.panelProgramStart);
            this.tabControlPanelMisc.Controls.Add(this.panelNextCal);
            this.tabControlPanelMisc.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControlPanelMisc.Location = new System.Drawing.Point(0, 26);
            this.tabControlPanelMisc.Name = "tabControlPanelMisc";
            this.tabControlPanelMisc.Padding = new System.Windows.Forms.Padding(1);
            this.tabControlPanelMisc.Size = new System.Drawing.Size(625, 339);
            this.tabControlPanelMisc.Style.BackColor1.Color = System.Drawing.Color.White;
            this.tabControlPanelMisc.Style.BackColor2.Color = System.Drawing.Color.White;
            this.tabControlPanelMisc.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine;
            this.tabControlPanelMisc.Style.BorderColor.Color = System.Drawing.SystemColors.ControlDark;
            this.tabControlPanelMisc.Style.BorderSide = ((DevComponents.DotNetBar.eBorderSide)(((DevComponents.DotNetBar.eBorderSide.Left | DevComponents.DotNetBar.eBorderSide.Right) 
            | DevComponents.DotNetBar.eBorderSide.Bottom)));
            this.tabControlPanelMisc.Style.GradientAngle = 90;
            this.tabControlPanelMisc.TabIndex = 4;
            this.tabControlPanelMisc.TabItem = this.tabItemMisc;
            // 
            // panelProgramStart
            // 
            this.panelProgramStart.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelProgramStart.BackColor = System.Drawing.Color.White;
            this.panelProgramStart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelProgramStart.Controls.Add(this.checkBoxStartMeas);
            this.panelProgramStart.Controls.Add(this.labelProgramStart);
            this.panelProgramStart.Location = new System.Drawing.Point(12, 15);
            this.panelProgramStart.Name = "panelProgramStart";
            this.panelProgramStart.Size = new System.Drawing.Size(603, 32);
            this.panelProgramStart.TabIndex = 1;
            // 
            // checkBoxStartMeas
            // 
            this.checkBoxStartMeas.AutoSize = true;
            this.checkBoxStartMeas.Location = new System.Drawing.Point(252, 7);
            this.checkBoxStartMeas.Name = "checkBoxStartMeas";
            this.checkBoxStartMeas.Size = new System.Drawing.Size(122, 17);
            this.checkBoxStartMeas.TabIndex = 4;
            this.checkBoxStartMeas.Text = "checkBoxStartMeas";
            this.checkBoxStartMeas.UseVisualStyleBackColor = true;
            // 
            // labelProgramStart
            // 
            this.labelProgramStart.AutoSize = true;
            this.labelProgramStart.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelProgramStart.Location = new System.Drawing.Point(5, 7);
            this.labelProgramStart.Name = "labelProgramStart";
            this.labelProgramStart.Size = new System.Drawing.Size(134, 16);
            this.labelProgramStart.TabIndex = 1;
            this.labelProgramStart.Text = "labelProgramStart";
            // 
            // panelNextCal
            // 
            this.panelNextCal.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelNextCal.BackColor = System.Drawing.Color.White;
            this.panelNextCal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelNextCal.Controls.Add(this.labelBeforeCal);
            this.panelNextCal.Controls.Add(this.numericUpDownBeforeCal);
            this.panelNextCal.Controls.Add(this.checkBoxWarnCal);
            this.panelNextCal.Controls.Add(this.labelNextCal);
            this.panelNextCal.Location = new System.Drawing.Point(12, 62);
            this.panelNextCal.Name = "panelNextCal";
            this.panelNextCal.Size = new System.Drawing.Size(603, 56);
            this.panelNextCal.TabIndex = 2;
            // 
            // labelBeforeCal
            // 
            this.labelBeforeCal.AutoSize = true;
            this.labelBeforeCal.Location = new System.Drawing.Point(313, 34);
            this.labelBeforeCal.Name = "labelBeforeCal";
            this.labelBeforeCal.Size = new System.Drawing.Size(75, 13);
            this.labelBeforeCal.TabIndex = 6;
            this.labelBeforeCal.Text = "labelBeforeCal";
            // 
            // numericUpDownBeforeCal
            // 
            this.numericUpDownBeforeCal.Location = new System.Drawing.Point(252, 30);
            this.numericUpDownBeforeCal.Maximum = new decimal(new int[] {
            99,
            0,
            0,
            0});
            this.numericUpDownBeforeCal.Name = "numericUpDownBeforeCal";
            this.numericUpDownBeforeCal.Size = new System.Drawing.Size(47, 20);
            this.numericUpDownBeforeCal.TabIndex = 5;
            this.numericUpDownBeforeCal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // checkBoxWarnCal
            // 
            this.checkBoxWarnCal.AutoSize = true;
            this.checkBoxWarnCal.Checked = true;
            this.checkBoxWarnCal.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxWarnCal.Location = new System.Drawing.Point(252, 7);
            this.checkBoxWarnCal.Name = "checkBoxWarnCal";
            this.checkBoxWarnCal.Size = new System.Drawing.Size(115, 17);
            this.checkBoxWarnCal.TabIndex = 4;
            this.checkBoxWarnCal.Text = "checkBoxWarnCal";
            this.checkBoxWarnCal.UseVisualStyleBackColor = true;
            this.checkBoxWarnCal.CheckedChanged += new System.EventHandler(this.checkBoxWarnCal_CheckedChanged);
            // 
            // labelNextCal
            // 
            this.labelNextCal.AutoSize = true;
            this.labelNextCal.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelNextCal.Location = new System.Drawing.Point(5, 7);
            this.labelNextCal.Name = "labelNextCal";
            this.labelNextCal.Size = new System.Drawing.Size(97, 16);
            this.labelNextCal.TabIndex = 1;
            this.labelNextCal.Text = "labelNextCal";
            // 
            // tabItemMisc
            // 
            this.tabItemMisc.AttachedControl = this.tabControlPanelMisc;
            this.tabItemMisc.Name = "tabItemMisc";
            this.tabItemMisc.Text = "tabItemMisc";
            // 
            // tabControlPanelGPS
            // 
            this.tabControlPanelGPS.Controls.Add(this.panelGPSSiteData);
            this.tabControlPanelGPS.Controls.Add(this.panelGPSHeight);
            this.tabControlPanelGPS.Controls.Add(this.panelGPSFormat);
            this.tabControlPanelGPS.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControlPanelGPS.Location = new System.Drawing.Point(0, 26);
            this.tabControlPanelGPS.Name = "tabControlPanelGPS";
            this.tabControlPanelGPS.Padding = new System.Windows.Forms.Padding(1);
            this.tabControlPanelGPS.Size = new System.Drawing.Size(625, 339);
            this.tabControlPanelGPS.Style.BackColor1.Color = System.Drawing.Color.White;
            this.tabControlPanelGPS.Style.BackColor2.Color = System.Drawing.Color.White;
            this.tabControlPanelGPS.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine;
            this.tabControlPanelGPS.Style.BorderColor.Color = System.Drawing.SystemColors.ControlDark;
            this.tabControlPanelGPS.Style.BorderSide = ((DevComponents.DotNetBar.eBorderSide)(((DevComponents.DotNetBar.eBorderSide.Left | DevComponents.DotNetBar.eBorderSide.Right) 
            | DevComponents.DotNetBar.eBorderSide.Bottom)));
            this.tabControlPanelGPS.Style.GradientAngle = 90;
            this.tabControlPanelGPS.TabIndex = 5;
            this.tabControlPanelGPS.TabItem = this.tabItemGPS;
            // 
            // panelGPSSiteData
            // 
            this.panelGPSSiteData.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelGPSSiteData.BackColor = System.Drawing.Color.White;
            this.panelGPSSiteData.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelGPSSiteData.Controls.Add(this.buttonEditSitesList);
            this.panelGPSSiteData.Controls.Add(this.comboboxSiteAutoFillRadius);
            this.panelGPSSiteData.Controls.Add(this.labelSiteAutoFillRadius);
            this.panelGPSSiteData.Controls.Add(this.buttonPathSitesFile);
            this.panelGPSSiteData.Controls.Add(this.labelPathSitesFileVal);
            this.panelGPSSiteData.Controls.Add(this.checkBoxSiteAutoFill);
            this.panelGPSSiteData.Controls.Add(this.labelGPSSiteData);
            this.panelGPSSiteData.Location = new System.Drawing.Point(12, 197);
            this.panelGPSSiteData.Name = "panelGPSSiteData";
            this.panelGPSSiteData.Size = new System.Drawing.Size(603, 100);
            this.panelGPSSiteData.TabIndex = 3;
            // 
            // buttonEditSitesList
            // 
            this.buttonEditSitesList.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonEditSitesList.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonEditSitesList.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonEditSitesList.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.buttonEditSitesList.Location = new System.Drawing.Point(498, 74);
            this.buttonEditSitesList.Name = "buttonEditSitesList";
            this.buttonEditSitesList.Size = new System.Drawing.Size(95, 16);
            this.buttonEditSitesList.TabIndex = 4;
            this.buttonEditSitesList.Text = "Edit";
            this.buttonEditSitesList.Click += new System.EventHandler(this.buttonEditSitesList_Click);
            // 
            // comboboxSiteAutoFillRadius
            // 
            this.comboboxSiteAutoFillRadius.BorderBottom = false;
            this.comboboxSiteAutoFillRadius.BorderBottomLineColor = System.Drawing.Color.White;
            this.comboboxSiteAutoFillRadius.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.comboboxSiteAutoFillRadius.Location = new System.Drawing.Point(252, 30);
            this.comboboxSiteAutoFillRadius.Name = "comboboxSiteAutoFillRadius";
            this.comboboxSiteAutoFillRadius.SelectedValue = null;
            this.comboboxSiteAutoFillRadius.Size = new System.Drawing.Size(130, 16);
            this.comboboxSiteAutoFillRadius.TabIndex = 2;
            // 
            // labelSiteAutoFillRadius
            // 
            this.labelSiteAutoFillRadius.AutoSize = true;
            this.labelSiteAutoFillRadius.Location = new System.Drawing.Point(155, 32);
            this.labelSiteAutoFillRadius.Name = "labelSiteAutoFillRadius";
            this.labelSiteAutoFillRadius.Size = new System.Drawing.Size(114, 13);
            this.labelSiteAutoFillRadius.TabIndex = 21;
            this.labelSiteAutoFillRadius.Text = "labelSiteAutoFillRadius";
            // 
            // buttonPathSitesFile
            // 
            this.buttonPathSitesFile.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonPathSitesFile.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonPathSitesFile.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonPathSitesFile.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.buttonPathSitesFile.Location = new System.Drawing.Point(498, 51);
            this.buttonPathSitesFile.Name = "buttonPathSitesFile";
            this.buttonPathSitesFile.Size = new System.Drawing.Size(95, 16);
            this.buttonPathSitesFile.TabIndex = 3;
            this.buttonPathSitesFile.Text = "...";
            this.buttonPathSitesFile.Click += new System.EventHandler(this.buttonPathSitesFile_Click);
            // 
            // labelPathSitesFileVal
            // 
            this.labelPathSitesFileVal.AutoEllipsis = true;
            this.labelPathSitesFileVal.Location = new System.Drawing.Point(155, 53);
            this.labelPathSitesFileVal.Name = "labelPathSitesFileVal";
            this.labelPathSitesFileVal.Size = new System.Drawing.Size(321, 13);
            this.labelPathSitesFileVal.TabIndex = 20;
            this.labelPathSitesFileVal.Text = "labelPathSiteFileVal";
            // 
            // checkBoxSiteAutoFill
            // 
            this.checkBoxSiteAutoFill.AutoSize = true;
            this.checkBoxSiteAutoFill.Checked = true;
            this.checkBoxSiteAutoFill.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxSiteAutoFill.Location = new System.Drawing.Point(252, 7);
            this.checkBoxSiteAutoFill.Name = "checkBoxSiteAutoFill";
            this.checkBoxSiteAutoFill.Size = new System.Drawing.Size(126, 17);
            this.checkBoxSiteAutoFill.TabIndex = 1;
            this.checkBoxSiteAutoFill.Text = "checkBoxSiteAutoFill";
            this.checkBoxSiteAutoFill.UseVisualStyleBackColor = true;
            this.checkBoxSiteAutoFill.CheckedChanged += new System.EventHandler(this.checkBoxSiteAutoFill_CheckedChanged);
            // 
            // labelGPSSiteData
            // 
            this.labelGPSSiteData.AutoSize = true;
            this.labelGPSSiteData.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelGPSSiteData.Location = new System.Drawing.Point(5, 7);
            this.labelGPSSiteData.Name = "labelGPSSiteData";
            this.labelGPSSiteData.Size = new System.Drawing.Size(134, 16);
            this.labelGPSSiteData.TabIndex = 0;
            this.labelGPSSiteData.Text = "labelGPSSiteData";
            // 
            // panelGPSHeight
            // 
            this.panelGPSHeight.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelGPSHeight.BackColor = System.Drawing.Color.White;
            this.panelGPSHeight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelGPSHeight.Controls.Add(this.radioButtonGPSAltYard);
            this.panelGPSHeight.Controls.Add(this.radioButtonGPSAltFeet);
            this.panelGPSHeight.Controls.Add(this.radioButtonGPSAltMeter);
            this.panelGPSHeight.Controls.Add(this.labelGPSAltitude);
            this.panelGPSHeight.Location = new System.Drawing.Point(12, 106);
            this.panelGPSHeight.Name = "panelGPSHeight";
            this.panelGPSHeight.Size = new System.Drawing.Size(603, 76);
            this.panelGPSHeight.TabIndex = 2;
            // 
            // radioButtonGPSAltYard
            // 
            this.radioButtonGPSAltYard.AutoSize = true;
            this.radioButtonGPSAltYard.Location = new System.Drawing.Point(252, 53);
            this.radioButtonGPSAltYard.Name = "radioButtonGPSAltYard";
            this.radioButtonGPSAltYard.Size = new System.Drawing.Size(135, 17);
            this.radioButtonGPSAltYard.TabIndex = 3;
            this.radioButtonGPSAltYard.TabStop = true;
            this.radioButtonGPSAltYard.Tag = "Yard";
            this.radioButtonGPSAltYard.Text = "radioButtonGPSAltYard";
            this.radioButtonGPSAltYard.UseVisualStyleBackColor = true;
            this.radioButtonGPSAltYard.CheckedChanged += new System.EventHandler(this.radioButtonGPSAlt_CheckedChanged);
            // 
            // radioButtonGPSAltFeet
            // 
            this.radioButtonGPSAltFeet.AutoSize = true;
            this.radioButtonGPSAltFeet.Location = new System.Drawing.Point(252, 30);
            this.radioButtonGPSAltFeet.Name = "radioButtonGPSAltFeet";
            this.radioButtonGPSAltFeet.Size = new System.Drawing.Size(134, 17);
            this.radioButtonGPSAltFeet.TabIndex = 2;
            this.radioButtonGPSAltFeet.TabStop = true;
            this.radioButtonGPSAltFeet.Tag = "Feet";
            this.radioButtonGPSAltFeet.Text = "radioButtonGPSAltFeet";
            this.radioButtonGPSAltFeet.UseVisualStyleBackColor = true;
            this.radioButtonGPSAltFeet.CheckedChanged += new System.EventHandler(this.radioButtonGPSAlt_CheckedChanged);
            // 
            // radioButtonGPSAltMeter
            // 
            this.radioButtonGPSAltMeter.AutoSize = true;
            this.radioButtonGPSAltMeter.Location = new System.Drawing.Point(252, 7);
            this.radioButtonGPSAltMeter.Name = "radioButtonGPSAltMeter";
            this.radioButtonGPSAltMeter.Size = new System.Drawing.Size(140, 17);
            this.radioButtonGPSAltMeter.TabIndex = 1;
            this.radioButtonGPSAltMeter.TabStop = true;
            this.radioButtonGPSAltMeter.Tag = "Meter";
            this.radioButtonGPSAltMeter.Text = "radioButtonGPSAltMeter";
            this.radioButtonGPSAltMeter.UseVisualStyleBackColor = true;
            this.radioButtonGPSAltMeter.CheckedChanged += new System.EventHandler(this.radioButtonGPSAlt_CheckedChanged);
            // 
            // labelGPSAltitude
            // 
            this.labelGPSAltitude.AutoSize = true;
            this.labelGPSAltitude.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelGPSAltitude.Location = new System.Drawing.Point(5, 7);
            this.labelGPSAltitude.Name = "labelGPSAltitude";
            this.labelGPSAltitude.Size = new System.Drawing.Size(119, 16);
            this.labelGPSAltitude.TabIndex = 0;
            this.labelGPSAltitude.Text = "labelGPSHeight";
            // 
            // panelGPSFormat
            // 
            this.panelGPSFormat.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelGPSFormat.BackColor = System.Drawing.Color.White;
            this.panelGPSFormat.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelGPSFormat.Controls.Add(this.labelGPSFormatMinDec);
            this.panelGPSFormat.Controls.Add(this.labelGPSFormatDegDec);
            this.panelGPSFormat.Controls.Add(this.labelGPSFormatDMS);
            this.panelGPSFormat.Controls.Add(this.radioButtonGPSFormatDegDec);
            this.panelGPSFormat.Controls.Add(this.radioButtonGPSFormatMinDec);
            this.panelGPSFormat.Controls.Add(this.radioButtonGPSFormatDMS);
            this.panelGPSFormat.Controls.Add(this.labelGPSFormat);
            this.panelGPSFormat.Location = new System.Drawing.Point(12, 15);
            this.panelGPSFormat.Name = "panelGPSFormat";
            this.panelGPSFormat.Size = new System.Drawing.Size(603, 76);
            this.panelGPSFormat.TabIndex = 1;
            // 
            // labelGPSFormatMinDec
            // 
            this.labelGPSFormatMinDec.AutoSize = true;
            this.labelGPSFormatMinDec.Location = new System.Drawing.Point(350, 32);
            this.labelGPSFormatMinDec.Name = "labelGPSFormatMinDec";
            this.labelGPSFormatMinDec.Size = new System.Drawing.Size(120, 13);
            this.labelGPSFormatMinDec.TabIndex = 6;
            this.labelGPSFormatMinDec.Text = "labelGPSFormatMinDec";
            // 
            // labelGPSFormatDegDec
            // 
            this.labelGPSFormatDegDec.AutoSize = true;
            this.labelGPSFormatDegDec.Location = new System.Drawing.Point(350, 55);
            this.labelGPSFormatDegDec.Name = "labelGPSFormatDegDec";
            this.labelGPSFormatDegDec.Size = new System.Drawing.Size(123, 13);
            this.labelGPSFormatDegDec.TabIndex = 5;
            this.labelGPSFormatDegDec.Text = "labelGPSFormatDegDec";
            // 
            // labelGPSFormatDMS
            // 
            this.labelGPSFormatDMS.AutoSize = true;
            this.labelGPSFormatDMS.Location = new System.Drawing.Point(350, 9);
            this.labelGPSFormatDMS.Name = "labelGPSFormatDMS";
            this.labelGPSFormatDMS.Size = new System.Drawing.Size(107, 13);
            this.labelGPSFormatDMS.TabIndex = 4;
            this.labelGPSFormatDMS.Text = "labelGPSFormatDMS";
            // 
            // radioButtonGPSFormatDegDec
            // 
            this.radioButtonGPSFormatDegDec.AutoSize = true;
            this.radioButtonGPSFormatDegDec.Location = new System.Drawing.Point(252, 53);
            this.radioButtonGPSFormatDegDec.Name = "radioButtonGPSFormatDegDec";
            this.radioButtonGPSFormatDegDec.Size = new System.Drawing.Size(173, 17);
            this.radioButtonGPSFormatDegDec.TabIndex = 3;
            this.radioButtonGPSFormatDegDec.TabStop = true;
            this.radioButtonGPSFormatDegDec.Tag = "DEGDEC";
            this.radioButtonGPSFormatDegDec.Text = "radioButtonGPSFormatDegDec";
            this.radioButtonGPSFormatDegDec.UseVisualStyleBackColor = true;
            // 
            // radioButtonGPSFormatMinDec
            // 
            this.radioButtonGPSFormatMinDec.AutoSize = true;
            this.radioButtonGPSFormatMinDec.Location = new System.Drawing.Point(252, 30);
            this.radioButtonGPSFormatMinDec.Name = "radioButtonGPSFormatMinDec";
            this.radioButtonGPSFormatMinDec.Size = new System.Drawing.Size(170, 17);
            this.radioButtonGPSFormatMinDec.TabIndex = 2;
            this.radioButtonGPSFormatMinDec.TabStop = true;
            this.radioButtonGPSFormatMinDec.Tag = "MINDEC";
            this.radioButtonGPSFormatMinDec.Text = "radioButtonGPSFormatMinDec";
            this.radioButtonGPSFormatMinDec.UseVisualStyleBackColor = true;
            // 
            // radioButtonGPSFormatDMS
            // 
            this.radioButtonGPSFormatDMS.AutoSize = true;
            this.radioButtonGPSFormatDMS.Location = new System.Drawing.Point(252, 7);
            this.radioButtonGPSFormatDMS.Name = "radioButtonGPSFormatDMS";
            this.radioButtonGPSFormatDMS.Size = new System.Drawing.Size(157, 17);
            this.radioButtonGPSFormatDMS.TabIndex = 1;
            this.radioButtonGPSFormatDMS.TabStop = true;
            this.radioButtonGPSFormatDMS.Tag = "DMS";
            this.radioButtonGPSFormatDMS.Text = "radioButtonGPSFormatDMS";
            this.radioButtonGPSFormatDMS.UseVisualStyleBackColor = true;
            // 
            // labelGPSFormat
            // 
            this.labelGPSFormat.AutoSize = true;
            this.labelGPSFormat.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelGPSFormat.Location = new System.Drawing.Point(5, 7);
            this.labelGPSFormat.Name = "labelGPSFormat";
            this.labelGPSFormat.Size = new System.Drawing.Size(122, 16);
            this.labelGPSFormat.TabIndex = 0;
            this.labelGPSFormat.Text = "labelGPSFormat";
            // 
            // tabItemGPS
            // 
            this.tabItemGPS.AttachedControl = this.tabControlPanelGPS;
            this.tabItemGPS.Name = "tabItemGPS";
            this.tabItemGPS.Text = "tabItemGPS";
            // 
            // tabControlPanelExport
            // 
            this.tabControlPanelExport.Controls.Add(this.panel3);
            this.tabControlPanelExport.Controls.Add(this.panelExportCSV02);
            this.tabControlPanelExport.Controls.Add(this.panelExportCSV01);
            this.tabControlPanelExport.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControlPanelExport.Location = new System.Drawing.Point(0, 26);
            this.tabControlPanelExport.Name = "tabControlPanelExport";
            this.tabControlPanelExport.Padding = new System.Windows.Forms.Padding(1);
            this.tabControlPanelExport.Size = new System.Drawing.Size(617, 331);
            this.tabControlPanelExport.Style.BackColor1.Color = System.Drawing.Color.White;
            this.tabControlPanelExport.Style.BackColor2.Color = System.Drawing.Color.White;
            this.tabControlPanelExport.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine;
            this.tabControlPanelExport.Style.BorderColor.Color = System.Drawing.SystemColors.ControlDark;
            this.tabControlPanelExport.Style.BorderSide = ((DevComponents.DotNetBar.eBorderSide)(((DevComponents.DotNetBar.eBorderSide.Left | DevComponents.DotNetBar.eBorderSide.Right) 
            | DevComponents.DotNetBar.eBorderSide.Bottom)));
            this.tabControlPanelExport.Style.GradientAngle = 90;
            this.tabControlPanelExport.TabIndex = 3;
            this.tabControlPanelExport.TabItem = this.tabItemPrefExport;
            // 
            // panel3
            // 
            this.panel3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panel3.BackColor = System.Drawing.Color.White;
            this.panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel3.Controls.Add(this.radioButtonCSVOneFile);
            this.panel3.Controls.Add(this.radioButtonCSVSeparateFile);
            this.panel3.Controls.Add(this.labelCSVFileContents);
            this.panel3.Location = new System.Drawing.Point(12, 174);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(595, 53);
            this.panel3.TabIndex = 5;
            // 
            // radioButtonCSVOneFile
            // 
            this.radioButtonCSVOneFile.AutoSize = true;
            this.radioButtonCSVOneFile.Location = new System.Drawing.Point(252, 30);
            this.radioButtonCSVOneFile.Name = "radioButtonCSVOneFile";
            this.radioButtonCSVOneFile.Size = new System.Drawing.Size(136, 17);
            this.radioButtonCSVOneFile.TabIndex = 2;
            this.radioButtonCSVOneFile.TabStop = true;
            this.radioButtonCSVOneFile.Tag = "";
            this.radioButtonCSVOneFile.Text = "radioButtonCSVOneFile";
            this.radioButtonCSVOneFile.UseVisualStyleBackColor = true;
            // 
            // radioButtonCSVSeparateFile
            // 
            this.radioButtonCSVSeparateFile.AutoSize = true;
            this.radioButtonCSVSeparateFile.Location = new System.Drawing.Point(252, 7);
            this.radioButtonCSVSeparateFile.Name = "radioButtonCSVSeparateFile";
            this.radioButtonCSVSeparateFile.Size = new System.Drawing.Size(159, 17);
            this.radioButtonCSVSeparateFile.TabIndex = 1;
            this.radioButtonCSVSeparateFile.TabStop = true;
            this.radioButtonCSVSeparateFile.Tag = "";
            this.radioButtonCSVSeparateFile.Text = "radioButtonCSVSeparateFile";
            this.radioButtonCSVSeparateFile.UseVisualStyleBackColor = true;
            // 
            // labelCSVFileContents
            // 
            this.labelCSVFileContents.AutoSize = true;
            this.labelCSVFileContents.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelCSVFileContents.Location = new System.Drawing.Point(5, 7);
            this.labelCSVFileContents.Name = "labelCSVFileContents";
            this.labelCSVFileContents.Size = new System.Drawing.Size(159, 16);
            this.labelCSVFileContents.TabIndex = 0;
            this.labelCSVFileContents.Text = "labelCSVFileContents";
            // 
            // panelExportCSV02
            // 
            this.panelExportCSV02.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelExportCSV02.BackColor = System.Drawing.Color.White;
            this.panelExportCSV02.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelExportCSV02.Controls.Add(this.radioButtonColSepTab);
            this.panelExportCSV02.Controls.Add(this.radioButtonColSepComma);
            this.panelExportCSV02.Controls.Add(this.radioButtonColSepSemicolon);
            this.panelExportCSV02.Controls.Add(this.labelColoumSeparator);
            this.panelExportCSV02.Location = new System.Drawing.Point(12, 83);
            this.panelExportCSV02.Name = "panelExportCSV02";
            this.panelExportCSV02.Size = new System.Drawing.Size(595, 76);
            this.panelExportCSV02.TabIndex = 4;
            // 
            // radioButtonColSepTab
            // 
            this.radioButtonColSepTab.AutoSize = true;
            this.radioButtonColSepTab.Location = new System.Drawing.Point(252, 53);
            this.radioButtonColSepTab.Name = "radioButtonColSepTab";
            this.radioButtonColSepTab.Size = new System.Drawing.Size(132, 17);
            this.radioButtonColSepTab.TabIndex = 3;
            this.radioButtonColSepTab.TabStop = true;
            this.radioButtonColSepTab.Tag = "\t";
            this.radioButtonColSepTab.Text = "radioButtonColSepTab";
            this.radioButtonColSepTab.UseVisualStyleBackColor = true;
            // 
            // radioButtonColSepComma
            // 
            this.radioButtonColSepComma.AutoSize = true;
            this.radioButtonColSepComma.Location = new System.Drawing.Point(252, 30);
            this.radioButtonColSepComma.Name = "radioButtonColSepComma";
            this.radioButtonColSepComma.Size = new System.Drawing.Size(148, 17);
            this.radioButtonColSepComma.TabIndex = 2;
            this.radioButtonColSepComma.TabStop = true;
            this.radioButtonColSepComma.Tag = ",";
            this.radioButtonColSepComma.Text = "radioButtonColSepComma";
            this.radioButtonColSepComma.UseVisualStyleBackColor = true;
            // 
            // radioButtonColSepSemicolon
            // 
            this.radioButtonColSepSemicolon.AutoSize = true;
            this.radioButtonColSepSemicolon.Location = new System.Drawing.Point(252, 7);
            this.radioButtonColSepSemicolon.Name = "radioButtonColSepSemicolon";
            this.radioButtonColSepSemicolon.Size = new System.Drawing.Size(162, 17);
            this.radioButtonColSepSemicolon.TabIndex = 1;
            this.radioButtonColSepSemicolon.TabStop = true;
            this.radioButtonColSepSemicolon.Tag = ";";
            this.radioButtonColSepSemicolon.Text = "radioButtonColSepSemicolon";
            this.radioButtonColSepSemicolon.UseVisualStyleBackColor = true;
            // 
            // labelColoumSeparator
            // 
            this.labelColoumSeparator.AutoSize = true;
            this.labelColoumSeparator.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelColoumSeparator.Location = new System.Drawing.Point(5, 7);
            this.labelColoumSeparator.Name = "labelColoumSeparator";
            this.labelColoumSeparator.Size = new System.Drawing.Size(164, 16);
            this.labelColoumSeparator.TabIndex = 0;
            this.labelColoumSeparator.Text = "labelColoumSeparator";
            // 
            // panelExportCSV01
            // 
            this.panelExportCSV01.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelExportCSV01.BackColor = System.Drawing.Color.White;
            this.panelExportCSV01.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelExportCSV01.Controls.Add(this.radioButtonDecSepComma);
            this.panelExportCSV01.Controls.Add(this.radioButtonDecSepPoint);
            this.panelExportCSV01.Controls.Add(this.labelDecimalSeparator);
            this.panelExportCSV01.Location = new System.Drawing.Point(12, 15);
            this.panelExportCSV01.Name = "panelExportCSV01";
            this.panelExportCSV01.Size = new System.Drawing.Size(595, 53);
            this.panelExportCSV01.TabIndex = 3;
            // 
            // radioButtonDecSepComma
            // 
            this.radioButtonDecSepComma.AutoSize = true;
            this.radioButtonDecSepComma.Location = new System.Drawing.Point(252, 30);
            this.radioButtonDecSepComma.Name = "radioButtonDecSepComma";
            this.radioButtonDecSepComma.Size = new System.Drawing.Size(153, 17);
            this.radioButtonDecSepComma.TabIndex = 4;
            this.radioButtonDecSepComma.TabStop = true;
            this.radioButtonDecSepComma.Tag = ",";
            this.radioButtonDecSepComma.Text = "radioButtonDecSepComma";
            this.radioButtonDecSepComma.UseVisualStyleBackColor = true;
            // 
            // radioButtonDecSepPoint
            // 
            this.radioButtonDecSepPoint.AutoSize = true;
            this.radioButtonDecSepPoint.Location = new System.Drawing.Point(252, 7);
            this.radioButtonDecSepPoint.Name = "radioButtonDecSepPoint";
            this.radioButtonDecSepPoint.Size = new System.Drawing.Size(142, 17);
            this.radioButtonDecSepPoint.TabIndex = 3;
            this.radioButtonDecSepPoint.TabStop = true;
            this.radioButtonDecSepPoint.Tag = ".";
            this.radioButtonDecSepPoint.Text = "radioButtonDecSepPoint";
            this.radioButtonDecSepPoint.UseVisualStyleBackColor = true;
            // 
            // labelDecimalSeparator
            // 
            this.labelDecimalSeparator.AutoSize = true;
            this.labelDecimalSeparator.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelDecimalSeparator.Location = new System.Drawing.Point(5, 7);
            this.labelDecimalSeparator.Name = "labelDecimalSeparator";
            this.labelDecimalSeparator.Size = new System.Drawing.Size(169, 16);
            this.labelDecimalSeparator.TabIndex = 2;
            this.labelDecimalSeparator.Text = "labelDecimalSeparator";
            // 
            // tabItemPrefExport
            // 
            this.tabItemPrefExport.AttachedControl = this.tabControlPanelExport;
            this.tabItemPrefExport.Name = "tabItemPrefExport";
            this.tabItemPrefExport.Text = "tabItemPrefExport";
            // 
            // tabControlPanelDirectories
            // 
            this.tabControlPanelDirectories.Controls.Add(this.panelDirectories);
            this.tabControlPanelDirectories.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControlPanelDirectories.Location = new System.Drawing.Point(0, 26);
            this.tabControlPanelDirectories.Name = "tabControlPanelDirectories";
            this.tabControlPanelDirectories.Padding = new System.Windows.Forms.Padding(1);
            this.tabControlPanelDirectories.Size = new System.Drawing.Size(617, 331);
            this.tabControlPanelDirectories.Style.BackColor1.Color = System.Drawing.Color.White;
            this.tabControlPanelDirectories.Style.BackColor2.Color = System.Drawing.Color.White;
            this.tabControlPanelDirectories.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine;
            this.tabControlPanelDirectories.Style.BorderColor.Color = System.Drawing.SystemColors.ControlDark;
            this.tabControlPanelDirectories.Style.BorderSide = ((DevComponents.DotNetBar.eBorderSide)(((DevComponents.DotNetBar.eBorderSide.Left | DevComponents.DotNetBar.eBorderSide.Right) 
            | DevComponents.DotNetBar.eBorderSide.Bottom)));
            this.tabControlPanelDirectories.Style.GradientAngle = 90;
            this.tabControlPanelDirectories.TabIndex = 2;
            this.tabControlPanelDirectories.TabItem = this.tabItemPrefDirectories;
            // 
            // panelDirectories
            // 
            this.panelDirectories.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelDirectories.BackColor = System.Drawing.Color.White;
            this.panelDirectories.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelDirectories.Controls.Add(this.buttonPathStandards);
            this.panelDirectories.Controls.Add(this.buttonPathSetups);
            this.panelDirectories.Controls.Add(this.labelPathStandardsVal);
            this.panelDirectories.Controls.Add(this.labelPathSetupsVal);
            this.panelDirectories.Controls.Add(this.labelPathStandards);
            this.panelDirectories.Controls.Add(this.labelPathSetups);
            this.panelDirectories.Controls.Add(this.buttonPathExport);
            this.panelDirectories.Controls.Add(this.buttonPathDatabase);
            this.panelDirectories.Controls.Add(this.labelPathExportVal);
            this.panelDirectories.Controls.Add(this.labelPathDatabaseVal);
            this.panelDirectories.Controls.Add(this.labelPathExport);
            this.panelDirectories.Controls.Add(this.labelPathDatabase);
            this.panelDirectories.Location = new System.Drawing.Point(12, 15);
            this.panelDirectories.Name = "panelDirectories";
            this.panelDirectories.Size = new System.Drawing.Size(595, 104);
            this.panelDirectories.TabIndex = 1;
            // 
            // buttonPathStandards
            // 
            this.buttonPathStandards.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonPathStandards.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonPathStandards.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonPathStandards.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.buttonPathStandards.Location = new System.Drawing.Point(495, 74);
            this.buttonPathStandards.Name = "buttonPathStandards";
            this.buttonPathStandards.Size = new System.Drawing.Size(90, 16);
            this.buttonPathStandards.TabIndex = 11;
            this.buttonPathStandards.Text = "...";
            this.buttonPathStandards.Click += new System.EventHandler(this.buttonChangeDirectory_Click);
            // 
            // buttonPathSetups
            // 
            this.buttonPathSetups.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonPathSetups.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonPathSetups.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonPathSetups.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.buttonPathSetups.Location = new System.Drawing.Point(495, 51);
            this.buttonPathSetups.Name = "buttonPathSetups";
            this.buttonPathSetups.Size = new System.Drawing.Size(90, 16);
            this.buttonPathSetups.TabIndex = 10;
            this.buttonPathSetups.Text = "...";
            this.buttonPathSetups.Click += new System.EventHandler(this.buttonChangeDirectory_Click);
            // 
            // labelPathStandardsVal
            // 
            this.labelPathStandardsVal.AutoEllipsis = true;
            this.labelPathStandardsVal.Location = new System.Drawing.Point(155, 76);
            this.labelPathStandardsVal.Name = "labelPathStandardsVal";
            this.labelPathStandardsVal.Size = new System.Drawing.Size(326, 13);
            this.labelPathStandardsVal.TabIndex = 9;
            this.labelPathStandardsVal.Text = "labelPathStandardsVal";
            // 
            // labelPathSetupsVal
            // 
            this.labelPathSetupsVal.AutoEllipsis = true;
            this.labelPathSetupsVal.Location = new System.Drawing.Point(155, 53);
            this.labelPathSetupsVal.Name = "labelPathSetupsVal";
            this.labelPathSetupsVal.Size = new System.Drawing.Size(326, 13);
            this.labelPathSetupsVal.TabIndex = 8;
            this.labelPathSetupsVal.Text = "labelPathSetupsVal";
            // 
            // labelPathStandards
            // 
            this.labelPathStandards.AutoSize = true;
            this.labelPathStandards.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelPathStandards.Location = new System.Drawing.Point(5, 76);
            this.labelPathStandards.Name = "labelPathStandards";
            this.labelPathStandards.Size = new System.Drawing.Size(117, 13);
            this.labelPathStandards.TabIndex = 7;
            this.labelPathStandards.Text = "labelPathStandards";
            // 
            // labelPathSetups
            // 
            this.labelPathSetups.AutoSize = true;
            this.labelPathSetups.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelPathSetups.Location = new System.Drawing.Point(5, 53);
            this.labelPathSetups.Name = "labelPathSetups";
            this.labelPathSetups.Size = new System.Drawing.Size(99, 13);
            this.labelPathSetups.TabIndex = 6;
            this.labelPathSetups.Text = "labelPathSetups";
            // 
            // buttonPathExport
            // 
            this.buttonPathExport.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonPathExport.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonPathExport.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonPathExport.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.buttonPathExport.Location = new System.Drawing.Point(495, 28);
            this.buttonPathExport.Name = "buttonPathExport";
            this.buttonPathExport.Size = new System.Drawing.Size(90, 16);
            this.buttonPathExport.TabIndex = 5;
            this.buttonPathExport.Text = "...";
            this.buttonPathExport.Click += new System.EventHandler(this.buttonChangeDirectory_Click);
            // 
            // buttonPathDatabase
            // 
            this.buttonPathDatabase.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonPathDatabase.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonPathDatabase.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonPathDatabase.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.buttonPathDatabase.Location = new System.Drawing.Point(495, 6);
            this.buttonPathDatabase.Name = "buttonPathDatabase";
            this.buttonPathDatabase.Size = new System.Drawing.Size(90, 16);
            this.buttonPathDatabase.TabIndex = 4;
            this.buttonPathDatabase.Text = "...";
            this.buttonPathDatabase.Click += new System.EventHandler(this.buttonChangeDirectory_Click);
            // 
            // labelPathExportVal
            // 
            this.labelPathExportVal.AutoEllipsis = true;
            this.labelPathExportVal.Location = new System.Drawing.Point(155, 30);
            this.labelPathExportVal.Name = "labelPathExportVal";
            this.labelPathExportVal.Size = new System.Drawing.Size(326, 13);
            this.labelPathExportVal.TabIndex = 3;
            this.labelPathExportVal.Text = "labelPathExportVal";
            // 
            // labelPathDatabaseVal
            // 
            this.labelPathDatabaseVal.AutoEllipsis = true;
            this.labelPathDatabaseVal.Location = new System.Drawing.Point(155, 7);
            this.labelPathDatabaseVal.Name = "labelPathDatabaseVal";
            this.labelPathDatabaseVal.Size = new System.Drawing.Size(326, 15);
            this.labelPathDatabaseVal.TabIndex = 2;
            this.labelPathDatabaseVal.Text = "labelPathDatabaseVal";
            // 
            // labelPathExport
            // 
            this.labelPathExport.AutoSize = true;
            this.labelPathExport.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelPathExport.Location = new System.Drawing.Point(5, 30);
            this.labelPathExport.Name = "labelPathExport";
            this.labelPathExport.Size = new System.Drawing.Size(96, 13);
            this.labelPathExport.TabIndex = 1;
            this.labelPathExport.Text = "labelPathExport";
            // 
            // labelPathDatabase
            // 
            this.labelPathDatabase.AutoSize = true;
            this.labelPathDatabase.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelPathDatabase.Location = new System.Drawing.Point(5, 7);
            this.labelPathDatabase.Name = "labelPathDatabase";
            this.labelPathDatabase.Size = new System.Drawing.Size(114, 13);
            this.labelPathDatabase.TabIndex = 0;
            this.labelPathDatabase.Text = "labelPathDatabase";
            // 
            // tabItemPrefDirectories
            // 
            this.tabItemPrefDirectories.AttachedControl = this.tabControlPanelDirectories;
            this.tabItemPrefDirectories.Name = "tabItemPrefDirectories";
            this.tabItemPrefDirectories.Text = "tabItemPrefDirectories";
            // 
            // buttonOK
            // 
            this.buttonOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonOK.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonOK.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.buttonOK.Location = new System.Drawing.Point(568, 13);
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.Size = new System.Drawing.Size(75, 23);
            this.buttonOK.TabIndex = 3;
            this.buttonOK.Text = "buttonOK";
            this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
            // 
            // buttonCancel
            // 
            this.buttonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
            this.buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonCancel.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.buttonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground;
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Location = new System.Drawing.Point(649, 13);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(75, 23);
            this.buttonCancel.TabIndex = 2;
            this.buttonCancel.Text = "buttonCancel";
            // 
            // panelButtons
            // 
            this.panelButtons.CanvasColor = System.Drawing.SystemColors.Control;
            this.panelButtons.ColorScheme.DockSiteBackColorGradientAngle = 0;
            this.panelButtons.ColorScheme.ItemDesignTimeBorder = System.Drawing.Color.Black;
            this.panelButtons.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
            this.panelButtons.Controls.Add(this.buttonOK);
            this.panelButtons.Controls.Add(this.buttonCancel);
            this.panelButtons.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelButtons.Location = new System.Drawing.Point(0, 473);
            this.panelButtons.Name = "panelButtons";
            this.panelButtons.Size = new System.Drawing.Size(733, 47);
            this.panelButtons.Style.Alignment = System.Drawing.StringAlignment.Center;
            this.panelButtons.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground;
            this.panelButtons.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2;
            this.panelButtons.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine;
            this.panelButtons.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder;
            this.panelButtons.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText;
            this.panelButtons.Style.GradientAngle = 90;
            this.panelButtons.TabIndex = 3;
            // 
            // ApplicationSettingsForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.LightGray;
            this.ClientSize = new System.Drawing.Size(733, 520);
            this.Controls.Add(this.tabControl);
            this.Controls.Add(this.panelButtons);
            this.ForeColor = System.Drawing.Color.Black;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ApplicationSettingsForm";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "ApplicationSettingsForm";
            this.Load += new System.EventHandler(this.ApplicationSettingsForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.tabControl)).EndInit();
            this.tabControl.ResumeLayout(false);
            this.tabControlPanelDateTime.ResumeLayout(false);
            this.panelSync.ResumeLayout(false);
            this.panelSync.PerformLayout();
            this.panelTimeFormat.ResumeLayout(false);
            this.panelTimeFormat.PerformLayout();
            this.panelDateFormat.ResumeLayout(false);
            this.panelDateFormat.PerformLayout();
            this.tabControlPanelReport.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.panelradioButtonReport.ResumeLayout(false);
            this.panelradioButtonReport.PerformLayout();
            this.panelElements.ResumeLayout(false);
            this.panelElements.PerformLayout();
            this.tabControlPanelMisc.ResumeLayout(false);
            this.panelProgramStart.ResumeLayout(false);
            this.panelProgramStart.PerformLayout();
            this.panelNextCal.ResumeLayout(false);
            this.panelNextCal.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownBeforeCal)).EndInit();
            this.tabControlPanelGPS.ResumeLayout(false);
            this.panelGPSSiteData.ResumeLayout(false);
            this.panelGPSSiteData.PerformLayout();
            this.panelGPSHeight.ResumeLayout(false);
            this.panelGPSHeight.PerformLayout();
            this.panelGPSFormat.ResumeLayout(false);
            this.panelGPSFormat.PerformLayout();
            this.tabControlPanelExport.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            this.panelExportCSV02.ResumeLayout(false);
            this.panelExportCSV02.PerformLayout();
            this.panelExportCSV01.ResumeLayout(false);
            this.panelExportCSV01.PerformLayout();
            this.tabControlPanelDirectories.ResumeLayout(false);
            this.panelDirectories.ResumeLayout(false);
            this.panelDirectories.PerformLayout();
            this.panelButtons.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }

}
