/*
 * Lets the user pick the report printer from the installed printers, shows that printer's status
 * and opens the driver's own settings dialog. One lazily created instance is reused by
 * ShowDialogStatic, and its Load handler fills the combo box from
 * PrinterSettings.InstalledPrinters. It also records the shared printer name at that moment in
 * m_strCurrentPrinter. The combo selection, the properties button and OK all write the chosen name
 * into CSharedObjects.PrinterSettings. OK reverts an invalid new choice to the recorded name, and
 * Cancel always restores it. Printer status is read through WMI each time the selection changes.
 */
using System;
using System.Diagnostics;
using System.Drawing.Printing;
using System.Management;    // needed for printer status query: add reference to System.Management
using System.Runtime.InteropServices;   // needed for opening printer dialog, see below
using System.Windows.Forms;

namespace Jalvanor.NBM_TS {
    /// <summary>
    /// Dialog for selecting the printer and editing its settings.
    /// </summary>
    public partial class PrinterSettingsForm : Office2007FormCustom {
        #region static variables    
        /// <summary>
        /// The single instance handed out by ShowDialogStatic; because it is reused, its fields and
        /// controls keep their state from one showing to the next.
        /// </summary>
        private static PrinterSettingsForm m_PrinterSettForm;
        #endregion

        #region member variables
        /// <summary>
        /// display pairs in combo box
        /// </summary>
        private CValueDisplayPair[] m_Printers;

        /// <summary>
        /// current printer
        /// </summary>
        private string m_strCurrentPrinter;

        // the following variables are filled with dictionary entries for the 
        // different printer status messages
        /// <summary>
        /// Printer status unknown message
        /// </summary> 
        private string m_strPrinterUnknown;

        /// <summary>
        /// Printer status idle message
        /// </summary> 
        private string m_strPrinterIdle;

        /// <summary>
        /// Printer status printing message
        /// </summary>
        private string m_strPrinterPrinting;

        /// <summary>
        /// Printer status warming up message
        /// </summary>
        private string m_strPrinterWarmingUp;
        #endregion

        #region private methods and functions
        /// <summary>
        /// The constructor is private, so ShowDialogStatic is the only way to create the form.
        /// Texts are read from the dictionary once per instance, here, not on every showing.
        /// </summary>
        private PrinterSettingsForm() {
            InitializeComponent();

            // load the texts according to the current language
            AssignMultilingualTexts();
        }

        #region functions needed for opening printer settings dialog
        /// <summary>
        /// Turns the movable memory handle returned by PrinterSettings.GetHdevmode into a pointer
        /// that DocumentProperties can read and write.
        /// </summary>
        [DllImport("kernel32.dll")]
        private static extern IntPtr GlobalLock(IntPtr hMem);

        [DllImport("kernel32.dll")]
        private static extern IntPtr GlobalUnlock(IntPtr hMem);

        /// <summary>
        /// Releases the handle from GetHdevmode; the caller owns that memory, and PrinterSettings
        /// does not free it.
        /// </summary>
        [DllImport("kernel32.dll")]
        private static extern IntPtr GlobalFree(IntPtr hMem);

        /// <summary>
        /// Bound to the Unicode entry point, which is why the device name is marshalled as LPWStr.
        /// </summary>
        [DllImport("winspool.Drv", EntryPoint = "DocumentPropertiesW", SetLastError = true,
            ExactSpelling = true,
            CallingConvention = CallingConvention.StdCall)]
        private static extern int DocumentProperties(
            IntPtr hwnd,
            IntPtr hPrinter,
            [MarshalAs(UnmanagedType.LPWStr)] string pDeviceName,
            IntPtr pDevModeOutput,
            IntPtr pDevModeInput,
            int fMode);
        #endregion
        #endregion

        #region static functions

        //*********************************************************************
        /// <summary>
        /// Show the printer setting dialog modal.
        /// </summary>
        /// <returns>Dialog result</returns>
        //*********************************************************************
        public static DialogResult ShowDialogStatic() {
            // Created on first use only; later calls show the same form again.
            if (m_PrinterSettForm == null) {
                m_PrinterSettForm = new PrinterSettingsForm();
            }

            // Blocks until OK or Cancel closes the dialog; both buttons carry a DialogResult, so
            // their Click handlers run first and the form closes afterwards.
            return m_PrinterSettForm.ShowDialog();
        }
        #endregion

        #region events

        #region event handlers

        //*********************************************************************
        /// <summary>
        /// Assigns the texts of the Form window title, buttons, and labels 
        /// according to the current language.
        /// </summary>
        //*********************************************************************
        private void AssignMultilingualTexts() {
            // The title uses a fixed key, while the lines below use each control's Name as the
            // dictionary key, so renaming a control in the designer changes which entry it shows.
            this.Text = CDictionary.GetDictionaryEntry("PrinterSettingsFormTitle");
            groupBoxPrinter.Text = CDictionary.GetDictionaryEntry(groupBoxPrinter.Name);
            buttonOK.Text = CDictionary.GetDictionaryEntry(buttonOK.Name);
            buttonCancel.Text = CDictionary.GetDictionaryEntry(buttonCancel.Name);
            buttonPrinterProperties.Text = CDictionary.GetDictionaryEntry(buttonPrinterProperties.Name);
            labelPrinterName.Text = CDictionary.GetDictionaryEntry(labelPrinterName.Name);

            // the printer status label is filled with the respective dictionary entries later
            m_strPrinterUnknown = CDictionary.GetDictionaryEntry("PrinterStatusUnknown");
            // These status strings are cached for DisplayPrinterInfos, which picks one per status
            // code.
            m_strPrinterIdle = CDictionary.GetDictionaryEntry("PrinterStatusIdle");
            m_strPrinterPrinting = CDictionary.GetDictionaryEntry("PrinterStatusPrinting");
            m_strPrinterWarmingUp = CDictionary.GetDictionaryEntry("PrinterStatusWarmingUp");
        }//AssignMultilingualTexts

        //*********************************************************************
        /// <summary>
        /// Reads the available printers and sets the selected printer with the items in a combo box.
        /// </summary>
        //*********************************************************************
        private void GetAvailablePrinters() {
            // Cleared first so the list is rebuilt from scratch on every load.
            comboboxPrinters.Clear();
            PrinterSettings.StringCollection AvailablePrinters = PrinterSettings.InstalledPrinters;
            // Each pair's value is its own index in m_Printers, so the combo's SelectedValue
            // serves directly as an index into m_Printers in the handlers below.
            m_Printers = new CValueDisplayPair[AvailablePrinters.Count];
            for (int i = 0; i < AvailablePrinters.Count; i++) {
                m_Printers[i] = new CValueDisplayPair(i, AvailablePrinters[i]);
            }
            comboboxPrinters.DataSource = m_Printers;
            // Falls back to the first printer when the shared name matches no installed printer.
            comboboxPrinters.SelectedValue = 0;
            // Recorded before any change, as the name OK falls back to and Cancel restores.
            m_strCurrentPrinter = CSharedObjects.PrinterSettings.PrinterName;
            for (int i = 0; i < m_Printers.Length; i++) {
                // Example: installed printers ["PDF", "Lab"] with shared name "Lab" give the pairs
                // (0,"PDF") and (1,"Lab"), so the selection becomes 1.
                if (m_Printers[i].DisplayString == CSharedObjects.PrinterSettings.PrinterName) {
                    comboboxPrinters.SelectedValue = i;
                    break;
                }
            }
            // Shows the status for whatever selection was just set.
            DisplayPrinterInfos();
        }//GetAvailablePrinters

        //*********************************************************************
        /// <summary>
        /// Load the form. Get the available printers and display the status of the selected printer.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">A <see cref="System.EventArgs">EventArgs</see> that 
        /// contains the event data.</param>
        //*********************************************************************
        private void PrinterSettingsForm_Load(object sender, EventArgs e) {
            // Rebuilds the list and the recorded current printer from the live shared settings.
            this.GetAvailablePrinters();
        }//PrinterSettingsForm_Load

        //*********************************************************************
        /// <summary>
        /// Open the printer settings dialog.
        /// </summary>
        /// <param name="Settings">The windows printer dialog settings.</param>
        //*********************************************************************
        private void OpenPrinterDialog(PrinterSettings Settings) {
            // Open printer dialog
            IntPtr ptrCurrentDevMode = Settings.GetHdevmode(Settings.DefaultPageSettings);

            //get pointer 
            IntPtr ptrSetupDevMode = GlobalLock(ptrCurrentDevMode);
            // display dialog to setup printer
            // IntPtr.Zero -> This parameter can be zero, IntPtr is referencing null
            DocumentProperties(this.Handle, IntPtr.Zero, Settings.PrinterName, ptrSetupDevMode, ptrSetupDevMode, 14);

            // unlock mem
            GlobalUnlock(ptrCurrentDevMode);
            // Copies the DEVMODE, as edited by the driver dialog, back into Settings; this must
            // happen after the unlock and before the free.
            Settings.SetHdevmode(ptrCurrentDevMode);
            // Safe to free here because SetHdevmode has already taken its own copy of the data.
            GlobalFree(ptrCurrentDevMode);

        }//OpenPrinterDialog

        //*********************************************************************
        /// <summary>
        /// Open the printer properties dialog. Reads and writes the settings for a printer.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">A <see cref="System.EventArgs">EventArgs</see> that 
        /// contains the event data.</param>
        //*********************************************************************
        private void buttonPrinterProperties_Click(object sender, EventArgs e) {
            // take printer according to comboboxPrinters.SelectedValue
            if (comboboxPrinters.SelectedValue == null) {
                return;
            }
            int iIndex = (int)comboboxPrinters.SelectedValue;
            // Switches the shared settings to the selected printer before the dialog opens, so the
            // driver dialog edits that printer. This name change stays in effect unless Cancel
            // later restores m_strCurrentPrinter.
            if (m_Printers[iIndex].DisplayString != CSharedObjects.PrinterSettings.PrinterName) {
                    CSharedObjects.PrinterSettings.PrinterName = m_Printers[iIndex].DisplayString;
                }
            // IsValid is false when the name does not belong to an installed printer; in that case
            // no dialog opens and only a trace line is written.
            if (CSharedObjects.PrinterSettings.IsValid) {
                try {
                    OpenPrinterDialog(CSharedObjects.PrinterSettings);
                }
                catch (NotImplementedException) {
                    // Mono has no DEVMODE nor driver dialog: its page setup dialog edits the same settings
                    PageSetupDialog PageSetup = new PageSetupDialog();
                    PageSetup.PrinterSettings = CSharedObjects.PrinterSettings;
                    PageSetup.PageSettings = CSharedObjects.PrinterSettings.DefaultPageSettings;
                    PageSetup.ShowDialog(this);
                }
            }
            else {
                Trace.WriteLine("0018");
                Trace.Flush();
            }
        }//buttonPrinterProperties_Click

        /// <summary>
        /// Display the status of the selected printer.
        /// </summary>
        private void DisplayPrinterInfos() {
            // display status of printer
            ManagementObjectCollection printerInstances = null;
            ManagementClass printerClass = null;
            try {
                // Queries every WMI Win32_Printer instance; the matching is done by name in the
                // loop below.
                printerClass = new ManagementClass("Win32_Printer");
                printerInstances = printerClass.GetInstances();
                // loop over Instances to find the corresponding device
                //  take printer according to comboboxPrinters.SelectedValue
                int iIndex = (int)comboboxPrinters.SelectedValue;
                // If no instance has the selected name, the loop ends without a match and the
                // label keeps its previous text.
                foreach (ManagementObject printer in printerInstances) {
                    // Matches the WMI Name property against the printer name shown in the combo
                    // box.
                    if ((string)printer["Name"] == m_Printers[iIndex].DisplayString) {
                        // use printer object here
                        switch ((UInt16)printer["PrinterStatus"]) {
                            // PrinterStatus 3, 4 and 5 map to the idle, printing and warming-up
                            // texts; any other value shows the unknown text.
                            case 3:
                                labelPrinterStatusVal.Text = m_strPrinterIdle;
                                break;
                            case 4:
                                labelPrinterStatusVal.Text = m_strPrinterPrinting;
                                break;
                            case 5:
                                labelPrinterStatusVal.Text = m_strPrinterWarmingUp;
                                break;
                            default:
                                labelPrinterStatusVal.Text = m_strPrinterUnknown;
                                break;
                        }//switch
                        // Only the first instance with a matching name is used.
                        printer.Dispose();
                        break;          // we leave the loop, as this is sufficient
                    }//if
                    printer.Dispose();
                }//foreach  
            }//try
            catch {
                // Any failure lands here, whether in the WMI query, in the casts of SelectedValue
                // or PrinterStatus, or in the array index, and the status then reads unknown.
                labelPrinterStatusVal.Text = m_strPrinterUnknown;
                Trace.WriteLine("0017");
                Trace.Flush();
            }//catch
            finally {
                // The null check covers a failure before GetInstances returned.
                if (printerInstances != null) {
                    printerInstances.Dispose();
                }
                if (printerClass != null) {
                    printerClass.Dispose();
                }
            }//finally
        }//DisplayPrinterInfos

        //*********************************************************************
        /// <summary>
        /// Calls the function to display the status of a printer
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">A <see cref="System.EventArgs">EventArgs</see> that 
        /// contains the event data.</param>
        //*********************************************************************
        private void comboboxPrinters_SelectedComboboxItemChanged(object sender, EventArgs e) {
            // Refreshes the status on every change of selection.
            DisplayPrinterInfos();
        }

        //*********************************************************************
        /// <summary>
        /// Sets the printer name to the selected value.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">A <see cref="System.EventArgs">EventArgs</see> that 
        /// contains the event data.</param>
        //*********************************************************************
        private void buttonOK_Click(object sender, EventArgs e) {
            // Valid as an index because each pair's value equals its position in m_Printers.
            if (comboboxPrinters.SelectedValue == null) {
                return;
            }
            int iIndex = (int)comboboxPrinters.SelectedValue;
            if (m_Printers[iIndex].DisplayString != CSharedObjects.PrinterSettings.PrinterName) {
                CSharedObjects.PrinterSettings.PrinterName = m_Printers[iIndex].DisplayString;
            }
            // A change is reverted only when the new name differs from the recorded one and is
            // invalid. Example: recorded "Lab", user picks "PDF", and IsValid is false, so the
            // name goes back to "Lab". A valid choice is kept.
            if ((m_Printers[iIndex].DisplayString != m_strCurrentPrinter) && (!CSharedObjects.PrinterSettings.IsValid)) {
                // invalid settings: fall back to the previous printer
                Trace.WriteLine("0019");
                Trace.Flush();
                // Restores the printer that was active when the dialog loaded.
                CSharedObjects.PrinterSettings.PrinterName = m_strCurrentPrinter;
            }
        }//buttonOK_Click

        //*********************************************************************
        /// <summary>
        /// Resets the printer name to its initial value, cancels the dialog form.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">A <see cref="System.EventArgs">EventArgs</see> that 
        /// contains the event data.</param>
        //*********************************************************************
        private void buttonCancel_Click(object sender, EventArgs e) {
            // Also undoes a name change made by the properties button during this showing.
            if (CSharedObjects.PrinterSettings.PrinterName != m_strCurrentPrinter) {
                CSharedObjects.PrinterSettings.PrinterName = m_strCurrentPrinter;
            }
        }//buttonCancel_Click
        #endregion
        #endregion

    }//class PrinterSettingsForm

}//namespace Jalvanor.NBM_TS
