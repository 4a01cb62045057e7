/*
 * Shows device setups for two device families by hosting a 550 control and a 520 control in one
 * panel, with DisplayingSetup leaving at most the control named as sender visible. Setups come
 * either from the connected device, where ReadFromDevice picks a control by
 * CSharedObjects.ConnectedDeviceIs550, or from a .nbc file through OpenHelper, which picks a
 * control by the runtime array type that CSetupSet.LoadSetups returns. Communication-manager
 * events feed OnConnecting, OnConnected and OnDisconnected, which change buttons and messages only
 * while m_fActive is set between BecomeActive and BecomeInactive. m_strDeviceTypeFromActSetup
 * holds the device type of the current setup, and SendToDevice uses it to refuse a 520 setup whose
 * type does not match the connected product.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.Setup.NBM;

namespace Jalvanor.NBM_TS
{
    /// <summary>
    /// Task view setups
    /// </summary>
    public class TaskViewSetups : TaskViewConfigBase
    {
        /// <summary>
        /// Enum for state of the Setup displaying
        /// </summary>
        public enum teSetupsDisplayState
        {
            /// <summary>
            /// NO_SETUP means a control holds nothing; any other value counts as having a setup,
            /// which is enough to enable Save and Send. Only READ_OUT_SETUP is handled differently,
            /// by OnDisconnected.
            /// </summary>
            NO_SETUP,
            READ_OUT_SETUP,
            LOADED_SETUP
        }


        /// <summary>
        /// Both controls fill panelMain, and Save, SendToDevice and OnDisconnected each branch on
        /// whichever one is visible.
        /// </summary>
        private Setups550Control m_550Control = new Setups550Control();
        private Setups520Control m_520Control = new Setups520Control();
        /// <summary>
        /// Set by BecomeActive and cleared by BecomeInactive. The connection handlers skip their
        /// button and message work while it is false, but OnDisconnected still clears the read-out
        /// setups either way.
        /// </summary>
        private bool m_fActive;
        /// <summary>
        /// Set from the connected product name after a 520 read-out, and through LoadSetups' out
        /// parameter whenever a file is opened, even if the load then fails. SendToDevice requires
        /// the connected product name to contain it before sending a 520 setup.
        /// </summary>
        private string m_strDeviceTypeFromActSetup;

        /// <summary>
        /// Makes the factory-setup copy in BecomeActive run only on the first activation of this
        /// instance.
        /// </summary>
        private bool m_f520SetupCopied;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Panel panelMain;
        private LabelWithBorders labelReadOutSetups;
        private System.Windows.Forms.SaveFileDialog saveFileDialog;
        private System.Windows.Forms.OpenFileDialog openFileDialog;



        /// <summary>
        /// Constructor
        /// </summary>
        public TaskViewSetups()
        {
            InitializeComponent();


            
            m_550Control.Owner             = this;
            m_550Control.Dock              = System.Windows.Forms.DockStyle.Fill;
            m_550Control.Visible           = false;


            
            m_520Control.Owner      = this;
            m_520Control.Dock       = System.Windows.Forms.DockStyle.Fill;
            m_520Control.Visible    = false;


            // Removing and re-adding the label puts it after both controls in the collection, so
            // WinForms docks it first into the top strip and the Fill-docked controls take the
            // space below; left at its designer position, it would be docked last and the Fill
            // controls could cover it.
            panelMain.Controls.Remove(labelReadOutSetups);
            panelMain.Controls.Add(m_550Control);
            panelMain.Controls.Add(m_520Control);
            panelMain.Controls.Add(labelReadOutSetups);

        }


        /// <summary>
        /// Caption
        /// </summary>
        public override string Caption
        {
            get 
            {
                return CDictionary.GetDictionaryEntry("TVSetupsCaption");
            }
        }


        /// <summary>
        /// Tab item color
        /// </summary>
        public override DevComponents.DotNetBar.eTabItemColor TabItemColor
        {
            get
            {
                return DevComponents.DotNetBar.eTabItemColor.Teal;
            }
        }


        /// <summary>
        /// Assigns multilingual texts
        /// </summary>
        private void AssignMultilingualTexts()
        {
            saveFileDialog.Title     = CDictionary.GetDictionaryEntry("SFDSetups");
            saveFileDialog.Filter    = CDictionary.GetDictionaryEntry("SFDSetupsFilter");

            openFileDialog.Title     = CDictionary.GetDictionaryEntry("OFDSetups");
            openFileDialog.Filter    = CDictionary.GetDictionaryEntry("OFDSetupsFilter");

            // Clears the designer placeholder text; ReadFromDevice and OpenHelper fill the label
            // later.
            labelReadOutSetups.Text = string.Empty;
        }


        /// <summary>
        /// Will be called when the task view appears
        /// </summary>
        public override void BecomeActive()
        {

            m_fActive = true;

            if( ! m_f520SetupCopied )
            {
                m_f520SetupCopied = true;

                // Copy the static 520 and 510 factory setups into the device setups directory.
                try
                {
                    string strStaticSetupPath = System.Windows.Forms.Application.StartupPath + "\\" + "520_FactorySetup.nbc";
                    string strSetupPath       = CApplicationSettings.DirectoryDeviceSetups;
                    strSetupPath             += "\\" + "520_FactorySetup.nbc";
                    // A missing source file is skipped, and an existing target of the same name is
                    // overwritten.
                    if( System.IO.File.Exists(strStaticSetupPath) )
                    {
                        System.IO.File.Copy(strStaticSetupPath, strSetupPath, true);
                    }
                    // The 510 copy shares the 520 copy's try block, so if copying the 520 file
                    // throws, the 510 copy is skipped too and the empty catch lets activation go
                    // on.
                    strStaticSetupPath       = System.Windows.Forms.Application.StartupPath + "\\" + "510_FactorySetup.nbc";
                    strSetupPath             = CApplicationSettings.DirectoryDeviceSetups;
                    strSetupPath            += "\\" + "510_FactorySetup.nbc";
                    if( System.IO.File.Exists(strStaticSetupPath) )
                    {
                        System.IO.File.Copy(strStaticSetupPath, strSetupPath, true);
                    }
                }
                catch 
                {                 
                }
            }


            // Open is always available, while Save needs at least one control to hold a setup.
            this.OpenControlEnabled = true;


            this.SaveControlEnabled = ( TaskViewSetups.teSetupsDisplayState.NO_SETUP != m_550Control.SetupsDisplayState ) || 
                                      ( TaskViewSetups.teSetupsDisplayState.NO_SETUP != m_520Control.SetupsDisplayState );


            // Applies the current connection state directly, because events that arrived while the
            // view was inactive were ignored by the m_fActive checks.
            if (CSharedObjects.CommManager.IsConnecting)
            {
                this.OnConnecting();
            }
            else
            {
                if (CSharedObjects.CommManager.IsConnected)
                {
                    this.OnConnected();
                }
                else
                {
                    this.OnDisconnected();
                }
            }
        }


        /// <summary>
        /// Will be called when the task view will be hidden
        /// </summary>
        public override bool BecomeInactive()
        {
            m_fActive = false;

            return true;
        }


        /// <summary>
        /// Process a start parameter
        /// </summary>
        /// <param name="StartArg"></param>
        /// <returns></returns>
        public override bool ProcessStartArg(string StartArg)
        {
            // EndsWith here is case-sensitive, so "a.NBC" is rejected; files that do not exist
            // also return false.
            if (StartArg.EndsWith(".nbc"))       
            {            
                if (System.IO.File.Exists(StartArg))
                {
                    return (OpenHelper(StartArg));
                }
            }

            return false;
        }


        /// <summary>
        /// Read from device
        /// </summary>
        public override void ReadFromDevice()
        {
            // The enabled flag doubles as a guard, so nothing happens while connecting or
            // disconnected.
            if (this.ReadFromDeviceControlEnabled)
            {
                // The label's own name is used as the dictionary key for its text.
                this.labelReadOutSetups.Text = CDictionary.GetDictionaryEntry(this.labelReadOutSetups.Name);

                if (CSharedObjects.ConnectedDeviceIs550)
                {
                    m_550Control.ReadFromDevice();
                }
                else
                {
                    m_520Control.ReadFromDevice();

                    // Only the 520 path records the product name; a 550 send is checked with
                    // ConnectedDeviceIs550 instead.
                    m_strDeviceTypeFromActSetup = CSharedObjects.ConnectedDeviceProductName;
                }
            }
        }


        /// <summary>
        /// Send to device
        /// </summary>
        public override void SendToDevice()
        {
            if (this.SendToDeviceControlEnabled)
            {
                bool fShowMismatchMsg = false;

                // The send target follows the visible control, not the device type. On a mismatch
                // nothing is sent and an information box appears.
                if (m_550Control.Visible)
                {
                    if (CSharedObjects.ConnectedDeviceIs550)
                    {
                        // 550 device and 550 setup
                        m_550Control.SendToDevice();
                    }
                    else
                    {
                        fShowMismatchMsg = true;
                    }
                }
                else if (m_520Control.Visible)
                {
                    // This is a substring test, so any connected product name that contains the
                    // recorded type passes.
                    if ( CSharedObjects.ConnectedDeviceProductName.Contains(m_strDeviceTypeFromActSetup) )
                    {
                        // Connected device matches the device type of the setup
                        m_520Control.SendToDevice();
                    }
                    else
                    {
                        fShowMismatchMsg = true;
                    }
                }

                if (fShowMismatchMsg)
                {
                    OKBox.ShowDialog(CDictionary.GetDictionaryEntry("SetupNotForDeviceText"), CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.Information);
                }
            }
        }


        /// <summary>
        /// Save
        /// </summary>
        public override void Save()
        {
            // Does nothing unless the panel and one of the controls are shown. If both controls
            // were visible the 550 control would win, but DisplayingSetup keeps only one visible.
            if (panelMain.Visible)
            {
                if ( m_550Control.Visible  ||  m_520Control.Visible )
                {
                    // Clearing FileName stops the dialog from proposing the previously chosen
                    // file.
                    saveFileDialog.FileName         = string.Empty;
                    saveFileDialog.InitialDirectory = CApplicationSettings.DirectoryDeviceSetups;

                    if (saveFileDialog.ShowDialog() == DialogResult.OK)
                    {
                        try
                        {
                            if ( m_550Control.Visible )
                            {
                                m_550Control.Save(saveFileDialog.FileName);
                            }
                            else
                            {
                                m_520Control.Save(saveFileDialog.FileName);
                            }
                        }
                        catch (Exception e)
                        {
                            // Save errors are shown to the user rather than thrown to the caller.
                            OKBox.ShowDialog(e.Message, CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.ERROR);
                        }
                    }
                }
            }
        }


        /// <summary>
        /// Returns true only when LoadSetups returns an array whose exact type is CSetup550[] or
        /// CSetup520[]. A null result or any other array type, such as a plain CSetup[], returns
        /// false and leaves both controls and the label unchanged.
        /// </summary>
        private bool OpenHelper(string FileName)
        {
            System.Version versionSetupFile;
            CSetup[] aSetups = CSetupSet.LoadSetups(FileName, out versionSetupFile, out m_strDeviceTypeFromActSetup);

            if (aSetups != null)
            {
                if (aSetups.GetType() == typeof(CSetup550[]))
                {
                    m_550Control.Open((CSetup550[])aSetups, versionSetupFile);
                }
                else if (aSetups.GetType() == typeof(CSetup520[]))
                {
                    m_520Control.Open((CSetup520[])aSetups, versionSetupFile);
                }
                else 
                {
                    return false;
                }
                // The label shows the file path as the source of the displayed setups.
                this.labelReadOutSetups.Text = FileName;

                return true;
            }              

            return false;
        }


        /// <summary>
        /// Open
        /// </summary>
        public override void Open()
        {
            openFileDialog.FileName         = string.Empty;
            openFileDialog.InitialDirectory = CApplicationSettings.DirectoryDeviceSetups;

            if (openFileDialog.ShowDialog() == DialogResult.OK)
            {
                // The result is ignored, so an unreadable or unsupported file just leaves the view
                // as it was.
                this.OpenHelper(openFileDialog.FileName);
            }
        }
        

        /// <summary>
        /// Displaying setup
        /// </summary>
        /// <param name="sender"></param>
        public void DisplayingSetup(object sender)
        {
            // Send is enabled whenever a connection exists, whatever the device type; the
            // setup-to-device match is checked later in SendToDevice.
            this.SaveControlEnabled = true;

            this.SendToDeviceControlEnabled = CSharedObjects.CommManager.IsConnected;

            this.panelMain.Visible = true;

            // Both controls are hidden first, so a sender that is neither control leaves the panel
            // visible but empty.
            m_550Control.Visible = false;
            m_520Control.Visible = false;

            if (sender == m_550Control)
            {
                m_550Control.Visible = true;
                return;
            }
            if (sender == m_520Control)
            {
                m_520Control.Visible = true;
            }
        }


        #region e v e n t     h a n d l i n g


        /// <summary>
        /// Registers to events
        /// </summary>
        private void RegisterToEvents()
        {
            // There is no Connected subscription; OnConnected is reached through
            // MainFormInitialCmdsFinished or through BecomeActive.
            CSharedObjects.MainFormInitialCmdsFinished  += new MainFormInitialCmdsFinishedDelegate(MainForm_InitialCmdsFinished);
            CSharedObjects.CommManager.Disconnected     += new DisconnectedDelegate(CommManager_Disconnected);
            CSharedObjects.CommManager.Connecting       += new ConnectingDelegate(CommManager_Connecting);
        }


        /// <summary>
        /// Will be raised after main form initial handling did finish
        /// </summary>
        /// <param name="e"></param>
        private void MainForm_InitialCmdsFinished(EventArgs e)
        {
            // OnConnected does nothing unless the view is active.
            this.OnConnected();
        }


        /// <summary>
        /// Will be raised when disconnected
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CommManager_Disconnected(CCommunicationManager sender, EventArgs e)
        {
            OnDisconnected();
        }


        /// <summary>
        /// Will be raised when connecting to a device
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CommManager_Connecting(CCommunicationManager sender, EventArgs e)
        {
            OnConnecting();
        }


        /// <summary>
        /// Connecting to a device
        /// </summary>
        private void OnConnecting()
        {
            if (m_fActive)
            {
                this.ReadFromDeviceControlEnabled    = false;
                this.SendToDeviceControlEnabled      = false;

                this.LabelMsgsText    = CDictionary.GetDictionaryEntry("labelMsgsConnecting");
                this.LabelMsgsVisible = true;
            }
        }


        /// <summary>
        /// Connected to a device
        /// </summary>
        private void OnConnected()
        {
            if (m_fActive)
            {
                this.ReadFromDeviceControlEnabled    = true;
                // Send is re-enabled only when a control already holds a setup.
                this.SendToDeviceControlEnabled      = ( TaskViewSetups.teSetupsDisplayState.NO_SETUP != m_550Control.SetupsDisplayState ) || 
                                                       ( TaskViewSetups.teSetupsDisplayState.NO_SETUP != m_520Control.SetupsDisplayState );

                this.LabelMsgsVisible = false;

                // With no setup in either control, the panel is hidden and a read-out starts
                // automatically. This works only because ReadFromDeviceControlEnabled was set true
                // above, which ReadFromDevice checks first.
                if ( ( TaskViewSetups.teSetupsDisplayState.NO_SETUP == m_550Control.SetupsDisplayState )  &&
                     ( TaskViewSetups.teSetupsDisplayState.NO_SETUP == m_520Control.SetupsDisplayState ) )
                {
                    this.panelMain.Visible = false;
                    this.ReadFromDevice();
                }
                else
                {                    
                    this.panelMain.Visible = true;
                }
            }
        }
        

        /// <summary>
        /// Disconnected from a device
        /// </summary>
        private void OnDisconnected()
        {
            if (m_fActive)
            {
                this.ReadFromDeviceControlEnabled    = false;
                this.SendToDeviceControlEnabled      = false;
                
                // Only a setup read from the device is hidden and made unsaveable, because it
                // described the device that is now gone; a setup loaded from a file stays visible
                // and saveable.
                if ( m_550Control.Visible )
                {
                    if ( TaskViewSetups.teSetupsDisplayState.READ_OUT_SETUP == m_550Control.SetupsDisplayState )
                    {
                        this.SaveControlEnabled = false;
                
                        this.panelMain.Visible  = false;
                    }
                }
                else
                {
                    if ( m_520Control.Visible )
                    {
                        if ( TaskViewSetups.teSetupsDisplayState.READ_OUT_SETUP == m_520Control.SetupsDisplayState )
                        {
                            this.SaveControlEnabled = false;
                
                            this.panelMain.Visible  = false;
                        }
                    }
                }

                this.LabelMsgsText    = CDictionary.GetDictionaryEntry("labelMsgsDisconnected");
                this.LabelMsgsVisible = true;
            }

            // Runs even while inactive, so read-out data is dropped on every disconnect. The
            // SetupsDisplayState values read above were taken before this clearing.
            m_550Control.ClearReadOutSetups();
            m_520Control.ClearReadOutSetups();
        }


        /// <summary>
        /// TaskViewSetups has loaded
        /// </summary>
        private void TaskViewSetups_Load(object sender, EventArgs e)
        {
            // Texts are assigned and events subscribed once the control loads, not in the
            // constructor.
            AssignMultilingualTexts();

            RegisterToEvents();
        }


        #endregion e v e n t     h a n d l i n g


        #region Component Designer generated code


        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Disposes only designer-created components; the dialogs and hosted controls are not
            // added to this container in the code shown here.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }


        /// <summary>
        /// Required method for Designer support
        /// </summary>
        private void InitializeComponent()
        {
            this.panelMain = new System.Windows.Forms.Panel();
            this.labelReadOutSetups = new LabelWithBorders();
            this.saveFileDialog = new System.Windows.Forms.SaveFileDialog();
            this.openFileDialog = new System.Windows.Forms.OpenFileDialog();
            this.panelWhiteBG.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelWhiteBG
            // 
            this.panelWhiteBG.Controls.Add(this.panelMain);
            this.panelWhiteBG.Controls.SetChildIndex(this.panelMain, 0);
            // 
            // panelMain
            // 
            this.panelMain.AutoScroll = true;
            this.panelMain.AutoScrollMinSize = new System.Drawing.Size(500, 0);
            this.panelMain.BackColor = System.Drawing.Color.White;
            this.panelMain.Controls.Add(this.labelReadOutSetups);
            this.panelMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelMain.Location = new System.Drawing.Point(0, 23);
            this.panelMain.Name = "panelMain";
            this.panelMain.Size = new System.Drawing.Size(770, 457);
            this.panelMain.TabIndex = 1;
            this.panelMain.Visible = false;
            // 
            // labelReadOutSetups
            // 
            this.labelReadOutSetups.BorderBottom = true;
            this.labelReadOutSetups.BorderBottomLineColor = System.Drawing.Color.Gray;
            this.labelReadOutSetups.BorderRight = false;
            this.labelReadOutSetups.BorderRightLineColor = System.Drawing.Color.White;
            this.labelReadOutSetups.Dock = System.Windows.Forms.DockStyle.Top;
            this.labelReadOutSetups.Location = new System.Drawing.Point(0, 0);
            this.labelReadOutSetups.Margin = new System.Windows.Forms.Padding(0);
            this.labelReadOutSetups.Name = "labelReadOutSetups";
            this.labelReadOutSetups.Padding = new System.Windows.Forms.Padding(10, 10, 0, 0);
            this.labelReadOutSetups.Size = new System.Drawing.Size(770, 30);
            this.labelReadOutSetups.TabIndex = 0;
            this.labelReadOutSetups.Text = "labelReadOutSetups";
            // 
            // TaskViewSetups
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Name = "TaskViewSetups";
            this.Load += new System.EventHandler(this.TaskViewSetups_Load);
            this.panelWhiteBG.ResumeLayout(false);
            this.panelWhiteBG.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.ResumeLayout(false);

        }


        #endregion
    }
}
