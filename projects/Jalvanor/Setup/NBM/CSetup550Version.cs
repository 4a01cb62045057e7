/*
 * Maps a firmware version to a teReadWritePos level, which tells the setup code how much data to
 * read or write. The read and write methods both start at eREAD_WRITE_DATA and raise the level in
 * nested steps: to data-and-name from 2.0.0, to the 50F block-command level from 2.1.8, and to the
 * HP block-command level once the version also reaches
 * VersionFW_Support.Version_DeviceFW_SUPPORT_HP01. Check_WriteEHPDataVersionToDevice chooses the
 * level from the displayed setup's version and flags a message when the device is older.
 * CArrayForSetupParam pairs an XML element name with a firmware name, the level it needs and a
 * send-as-string flag, and it sorts by XML name.
 */
using System;

using Jalvanor.Constants.NBM;
using Jalvanor.VersionDeviceFWSupport.NBM;

namespace Jalvanor.Setup.NBM
{
	public class CSetup550Version
    {
        /// <summary>
        /// Threshold for setup names: from 2.0.0 the name can be edited and is read and written
        /// with the data.
        /// </summary>
        private System.Version m_refVersionForSetupLabel = new System.Version(2, 0, 0);
        /// <summary>
        /// Threshold for the block-command levels.
        /// </summary>
        private System.Version m_refVersionBlockCmdForEHP_50F = new System.Version(2, 1, 8);
        
        public CSetup550Version()
		{
        }

        //Version for Setup supported
        public bool EditSetupName(System.Version DisplayedSetupsFWVersion)
        {
            // System.Version compares component by component, and an unset build counts as -1, so
            // a version created as 2.0 is below 2.0.0 and returns false.
            if (DisplayedSetupsFWVersion >= m_refVersionForSetupLabel)
                return true;
            return false;
        }


        #region Function GetReadVersionForSetup_Ini
        /// <summary>
        /// Ignores the version and always asks for the plain data level.
        /// </summary>
        public void GetReadVersionForSetup_Ini(out CSetup550Version.teReadWritePos eReadVersionfromDevice)
        {
            //No version check: Read all the data and save it
            eReadVersionfromDevice = CSetup550Version.teReadWritePos.eREAD_WRITE_DATA;
        }
        #endregion

        #region Function GetReadVersionForSetup
        public void GetReadVersionForSetup(System.Version ConnectedDeviceFWVersion, out CSetup550Version.teReadWritePos eReadVersionfromDevice)
        {
            //Read the version
            eReadVersionfromDevice = CSetup550Version.teReadWritePos.eREAD_WRITE_DATA;

            // Example: 1.9.0 stays at eREAD_WRITE_DATA, 2.1.5 gives the data-and-name level, and
            // 2.1.8 gives the 50F block-command level. The HP check is nested, so it is only
            // reached from 2.1.8 upwards.
            if (ConnectedDeviceFWVersion >= m_refVersionForSetupLabel)
            {
                //Read all the data and save it
                eReadVersionfromDevice = CSetup550Version.teReadWritePos.eREAD_WRITE_EHP_DATA_ANDNAME;
                if (ConnectedDeviceFWVersion >= m_refVersionBlockCmdForEHP_50F)
                {
                    eReadVersionfromDevice = CSetup550Version.teReadWritePos.eREAD_WRITE_BLOCKCOMMAND_EHP_50F_DATA_ANDNAME;
                    if (ConnectedDeviceFWVersion >= VersionFW_Support.Version_DeviceFW_SUPPORT_HP01)
                    {
                        eReadVersionfromDevice = CSetup550Version.teReadWritePos.eREAD_WRITE_BLOCKCOMMAND_HP_DATA_ANDNAME;
                    }
                }
            }
        }
        #endregion

        #region Function GetWriteVersionForSetup
        /// <summary>
        /// Uses the same thresholds in the same order as GetReadVersionForSetup, so a device reads
        /// and writes at the same level.
        /// </summary>
        public void GetWriteVersionForSetup(System.Version ConnectedDeviceFWVersion, out CSetup550Version.teReadWritePos eWriteVersiontoDevice)
        {
            //Check the version
            eWriteVersiontoDevice = CSetup550Version.teReadWritePos.eREAD_WRITE_DATA;
            if (ConnectedDeviceFWVersion >= m_refVersionForSetupLabel)
            {
                //Write all the data and the name
                eWriteVersiontoDevice = CSetup550Version.teReadWritePos.eREAD_WRITE_EHP_DATA_ANDNAME;
                if (ConnectedDeviceFWVersion >= m_refVersionBlockCmdForEHP_50F)
                {
                    eWriteVersiontoDevice = CSetup550Version.teReadWritePos.eREAD_WRITE_BLOCKCOMMAND_EHP_50F_DATA_ANDNAME;
                    if (ConnectedDeviceFWVersion >= VersionFW_Support.Version_DeviceFW_SUPPORT_HP01)
                    {
                        eWriteVersiontoDevice = CSetup550Version.teReadWritePos.eREAD_WRITE_BLOCKCOMMAND_HP_DATA_ANDNAME;
                    }
                }
            }
        }
        #endregion

        #region Function Check_WriteEHPDataVersionToDevice
        public void Check_WriteEHPDataVersionToDevice(System.Version VersDisplay , System.Version VersDevice, out CSetup550Version.teReadWritePos eWriteEHPData, out Boolean fSendMsgWindow)
        {
            //Check
            int Version_Revision_Device = VersDevice.Revision;
            int Version_Revision_Display = VersDisplay.Revision;
            // Defaults that hold when the displayed setup is older than 2.0.0.
            eWriteEHPData = CSetup550Version.teReadWritePos.eREAD_WRITE_DATA;
            // The flag is set only when the device is older than the displayed setup and that
            // setup is at least 2.0.0. In that case the level stays at eREAD_WRITE_DATA. Example:
            // display 2.1.8 and device 2.0.5 give true and plain data.
            fSendMsgWindow = false;

            //Check the edit name Setup Version version
            if ((VersDevice < VersDisplay) && (VersDisplay >= m_refVersionForSetupLabel))
            {
                //The device doesn't support the displayed setup version:
                //tell the main window to show a message
                fSendMsgWindow = true;
            }
            else
            {
                //Try to read and save EHP50F or EHP50E
                if (VersDisplay >= m_refVersionForSetupLabel)
                {
                    // The level is taken from the displayed setup's version, not the device's.
                    // Example: display 2.1.0 and device 2.1.0 give the data-and-name level and no
                    // message.
                    if (VersDisplay >= m_refVersionBlockCmdForEHP_50F)
                    {
                        //Do the block commend function
                        eWriteEHPData = CSetup550Version.teReadWritePos.eREAD_WRITE_BLOCKCOMMAND_EHP_50F_DATA_ANDNAME;
                        if (VersDisplay >= VersionFW_Support.Version_DeviceFW_SUPPORT_HP01)
                        {
                            eWriteEHPData = CSetup550Version.teReadWritePos.eREAD_WRITE_BLOCKCOMMAND_HP_DATA_ANDNAME;
                        }
                        fSendMsgWindow = false;
                    }
                    else
                    {
                        //Only 50E to handling
                        eWriteEHPData = CSetup550Version.teReadWritePos.eREAD_WRITE_EHP_DATA_ANDNAME;
                        fSendMsgWindow = false;
                    }
                }
                else
                {
                    //Do nothing
                    eWriteEHPData = CSetup550Version.teReadWritePos.eREAD_WRITE_DATA;
                    fSendMsgWindow = false;
                }
            }
        }
        #endregion


        /// <summary>
        /// The first five members get the values 0 to 4 in order. Each later member is an alias for
        /// one of them, so ToString on a shared value may return either name.
        /// </summary>
        public enum teReadWritePos
        {
            eREAD_WRITE_DATA,
            eREAD_WRITE_EHP_DATA_ANDNAME,
            eREAD_WRITE_EHP_50F_DATA_ANDNAME,
            eREAD_WRITE_BLOCKCOMMAND_EHP_50F_DATA_ANDNAME,
            eREAD_WRITE_BLOCKCOMMAND_HP_DATA_ANDNAME,
            /// <summary>
            /// Alias names for the same five levels.
            /// </summary>
            NOT_AVAILABLE = eREAD_WRITE_DATA,
            IN_SETUP_TRMS = eREAD_WRITE_EHP_DATA_ANDNAME,
            IN_SETUP_EHP = eREAD_WRITE_EHP_50F_DATA_ANDNAME,
            IN_SETUP_BLOCK_TRMS = eREAD_WRITE_BLOCKCOMMAND_EHP_50F_DATA_ANDNAME,
            IN_SETUP_BLOCK_EHP = eREAD_WRITE_BLOCKCOMMAND_HP_DATA_ANDNAME
        };
	}

    /// <summary>
    /// One entry in a table of setup parameters. It names the XML element, names the firmware
    /// parameter and gives the teReadWritePos a device must reach for that parameter.
    /// </summary>
    public class CArrayForSetupParam : IComparable
    {
        private string m_strXML_name;
        private string m_strFW_name;
        private CSetup550Version.teReadWritePos m_eReadWritePos;
        private Boolean m_fString;

        /// <summary>
        /// This overload leaves SendString false.
        /// </summary>
        public CArrayForSetupParam(string strXML_name, string strFW_name, CSetup550Version.teReadWritePos eReadWritePos)
        {
            this.XML_name = strXML_name;
            this.FW_name = strFW_name;
            this.VersionReadWritePos = eReadWritePos;
            this.SendString = false;
        }

        public CArrayForSetupParam(string strXML_name, string strFW_name, CSetup550Version.teReadWritePos eReadWritePos, Boolean fString)
        {
            this.XML_name = strXML_name;
            this.FW_name = strFW_name;
            this.VersionReadWritePos = eReadWritePos;
            this.SendString = fString;
        }
        #region Functions for IComparable
        public int CompareTo(object obj)
        {
            // Orders entries by culture-sensitive comparison of their XML names, so sorting an
            // array of entries sorts it by XML name. The argument is cast with as and must be a
            // CArrayForSetupParam.
            return this.m_strXML_name.CompareTo((obj as CArrayForSetupParam).m_strXML_name);
        }
        #endregion

        #region Properties
        //XML Name
        public string XML_name
        {
            get
            {
                return this.m_strXML_name;
            }
            set
            {
                this.m_strXML_name = value;
            }
        }

        //FW Name
        public string FW_name
        {
            get
            {
                return this.m_strFW_name;
            }
            set
            {
                this.m_strFW_name = value;
            }
        }

        /// <summary>
        /// The read/write level this parameter belongs to, compared against the level chosen for
        /// the device.
        /// </summary>
        public CSetup550Version.teReadWritePos VersionReadWritePos
        {
            get
            {
                return this.m_eReadWritePos;
            }
            set
            {
                this.m_eReadWritePos = value;
            }
        }

        /// <summary>
        /// Whether the parameter value is sent as a string.
        /// </summary>
        public Boolean SendString
        {
            get
            {
                return this.m_fString;
            }
            set
            {
                this.m_fString = value;
            }
        }
        #endregion
    }
}
