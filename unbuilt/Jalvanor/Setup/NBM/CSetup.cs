namespace Jalvanor.Setup.NBM
{
	using System;
	using System.Xml;
	using System.Windows.Forms;
    using Jalvanor.Constants.NBM;

    public abstract class CSetup
	{
        #region Constants & Settings

        private teNBM m_eSUAssignment = teNBM.SU_occupied;

        #endregion

		#region Functions
		public abstract void SaveToXML(XmlDocument doc, XmlElement SetupElement);
		public abstract void LoadFromXML(XmlNode SetupElement, Version FirmwareVersion);
		#endregion

		#region Public properties
        /// <summary>
        /// returns if setup is to be written to instrument or not
        /// </summary>
        public teNBM SetupAssignment
        {
            get { return m_eSUAssignment; }
            set { m_eSUAssignment = value; }
        }
		#endregion

	} // end CSetup

} // end namespace
