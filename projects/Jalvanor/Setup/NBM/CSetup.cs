using System;
using System.Xml;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Setup.NBM {

    public abstract class CSetup {
        public teNBM SetupAssignment {
            get {
                return this.m_eSUAssignment;
            }
            set {
                this.m_eSUAssignment = value;
            }
        }
        // The SU assignment that is valid for the setup class
        private teNBM m_eSUAssignment = teNBM.eSEMIAUTOUNIT1;

        // The load and save methods must be implemented in the derivates
        // Save the setup to the XML setup file. 
        public abstract void SaveToXML(XmlDocument doc, XmlElement SetupElement, CSetup550Version.teReadWritePos VersReadWritePos);
        // Load the setup from the XML setup file
        public abstract void LoadFromXML(XmlNode SetupElement, Version FirmwareVersion);
    }
}
