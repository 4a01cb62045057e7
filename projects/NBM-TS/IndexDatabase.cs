/*
 * Shows a database's file name, directory, size and free memory in the inherited B text slots of
 * an IndexBase panel, and uses slot B5 and its button for a device filter. Assigning DeviceFilter
 * stores the array, shows the checked devices as a semicolon list and sets a SerialNumber row
 * filter on m_AssignedDataView. Clicking B5 hands the stored array to DeviceFilterBox and
 * reassigns whatever non-null array comes back.
 */
namespace Jalvanor.NBM_TS
{
    using System;
    using System.Collections.Generic;
    using System.Windows.Forms;

    /// <summary>
    /// IndexDatabase control class.
    /// </summary>
    public class IndexDatabase : IndexBase
    {
        /// <summary>
        /// Last array given to DeviceFilter, unchecked entries included, so the dialog can open
        /// with the previous selection.
        /// </summary>
        private CDeviceFilter[] m_aDeviceFilter;
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// CDeviceFilter class.
        /// </summary>
        public class CDeviceFilter
        {
            /// <summary>
            /// Device string.
            /// </summary>
            public string Device;

            /// <summary>
            /// Checkbox status.
            /// </summary>
            public bool Checked;

            /// <summary>
            /// Constructor.
            /// </summary>
            /// <param name="_Device">Device.</param>
            /// <param name="_Checked">Checkbox status.</param>
            public CDeviceFilter(string _Device, bool _Checked)
            {
                Device = _Device;
                Checked = _Checked;
            }
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        public IndexDatabase()
        {
            // Unlike the datalogger panel, this one shows the B5 filter button and the serial
            // number column.
            InitializeComponent();
            ButtonB5Visible = true;
            ColumnSNVisible = true;
        }

        /// <summary>
        /// File name.
        /// </summary>
        public string FileNameOfDB { set { TextB1 = value; } }

        /// <summary>
        /// Directory.
        /// </summary>
        public string DirectoryOfDB { set { TextB2 = value; } }

        /// <summary>
        /// Database size.
        /// </summary>
        public string SizeOfDB { set { TextB3 = value; } }

        /// <summary>
        /// Free memory.
        /// </summary>
        public string FreeMemory { set { TextB4 = value; } }

        /// <summary>
        /// Device filter.
        /// </summary>
        public CDeviceFilter[] DeviceFilter
        {
            set
            {
                string sDevice = string.Empty;
                string sRowFilter = string.Empty;
                m_aDeviceFilter = value;
                // A null or empty array clears the text and disables the button, but leaves the
                // current row filter as it was.
                if (value != null && value.Length != 0)
                {
                    foreach (CDeviceFilter DeviceFilter in value)
                    {
                        if (DeviceFilter.Checked)
                        {
                            sDevice = sDevice + DeviceFilter.Device + ";";
                            // Doubling single quotes escapes them inside the quoted filter
                            // literal; a null device becomes an empty string here.
                            sRowFilter = sRowFilter + " OR SerialNumber='" + (DeviceFilter.Device ?? string.Empty).Replace("'", "''") + "'";
                        }
                    }
                    try
                    {
                        // If nothing is checked, the filter "1=0" matches no row, so the view
                        // shows nothing.
                        if (sDevice.Length == 0)
                        {
                            TextB5 = string.Empty;
                            m_AssignedDataView.RowFilter = "1=0";
                        }
                        else
                        {
                            // With "A" and "B" checked, "A;B;" loses its trailing semicolon and
                            // shows "A;B".
                            TextB5 = sDevice.Remove(sDevice.Length - 1, 1);
                            // Dropping the first four characters removes the leading " OR ",
                            // giving "SerialNumber='A' OR SerialNumber='B'".
                            m_AssignedDataView.RowFilter = sRowFilter.Remove(0, 4);
                        }
                        ButtonB5Enabled = true;
                    }
                    catch
                    {
                        // If setting the text or the row filter throws, the button is disabled,
                        // but m_aDeviceFilter still holds the new array.
                        TextB5 = string.Empty;
                        ButtonB5Enabled = false;
                    }
                }
                else
                {
                    TextB5 = string.Empty;
                    ButtonB5Enabled = false;
                }
            }
        }

        /// <summary>
        /// Assigns the multilingual texts on initializing the operator interface.
        /// </summary>
        protected override void AssignMultilingualTexts()
        {
            // The base texts are assigned first, and then the five A labels get their
            // database-specific dictionary entries.
            base.AssignMultilingualTexts();
            TextA1 = CDictionary.GetDictionaryEntry("labelIndexInfoA1DB");
            TextA2 = CDictionary.GetDictionaryEntry("labelIndexInfoA2DB");
            TextA3 = CDictionary.GetDictionaryEntry("labelIndexInfoA3DB");
            TextA4 = CDictionary.GetDictionaryEntry("labelIndexInfoA4DB");
            TextA5 = CDictionary.GetDictionaryEntry("labelIndexInfoA5DB");
        }

        /// <summary>
        /// Opens the device filter form.
        /// </summary>
        protected override void OnButtonB5Clicked()
        {
            // A null result leaves the stored filter, the text and the view unchanged.
            CDeviceFilter[] DeviceFilter = DeviceFilterBox.ShowDialog(m_aDeviceFilter);
            if (DeviceFilter != null)
                this.DeviceFilter = DeviceFilter;
        }

        /// <summary>
        /// Releases the used resources.
        /// </summary>
        /// <param name="disposing">True to release managed resources.</param>
        protected override void Dispose(bool disposing)
        {
            // Components are released only on an explicit dispose, not when called from a
            // finalizer.
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.SuspendLayout();
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Name = "IndexDatabase";
            this.ResumeLayout(false);
        }
    }
}
