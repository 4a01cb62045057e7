using System;
using System.Xml;
using System.Reflection;
using Jalvanor.Constants.NBM;


namespace Jalvanor.Setup.NBM {

    /// <summary>
    /// This class holds the configuration values for a 520 channel device.
    /// </summary>
    public class CSetup520 : CSetup {

        public CSetup520 () {
            // Set the SU assignment that is valid for this setup class
            this.SetupAssignment = teNBM.ON;
            // Array with all supported properties for the base class
            m_astrProperties = new string[] { "AveragingTime", "Unit", "AlarmFunction", "AlarmThresholdNormal", "AlarmThresholdShaped", "AutoLightOff", "AutoPowerOff", "AutoZeroInterval", "SpatialAvgMode" };
        }

        /// <summary>
        /// The averaging time.
        /// </summary>
        public int AveragingTime {
            get {
                return this.m_nAveragingTime;
            }
            set {
                this.m_nAveragingTime = value;
            }
        }

        /// <summary>
        /// The relevant units to calculate the values to display.
        /// </summary>
        public teNBM Unit {
            get {
                return this.m_eUnit;
            }
            set {
                this.m_eUnit = value;
            }
        }

        /// <summary>
        /// The alarm function.
        /// </summary>
        public teNBM AlarmFunction {
            get {
                return this.m_eAlarmFunction;
            }
            set {
                this.m_eAlarmFunction = value;
            }
        }

        /// <summary>
        /// The alarm threshold for normal signals
        /// </summary>
        public int AlarmThresholdNormal {
            get {  
                return this.m_nAlarmThrNormal;
            }
            set {
                 this.m_nAlarmThrNormal = value;
            }
        }

        /// <summary>
        /// The alarm threshold for shaped signals
        /// </summary>
        public int AlarmThresholdShaped {
            get {
                return this.m_nAlarmThrShaped;
            }
            set {
                this.m_nAlarmThrShaped = value;
            }
        }

        /// <summary>
        /// The delay before the backlight turns off automatically
        /// </summary>
        public int AutoLightOff {
            get {
                return this.m_nAutoLightOff;
            }
            set {
                this.m_nAutoLightOff = value;
            }
        }

        /// <summary>
        /// The delay before the device turns off automatically
        /// </summary>
        public int AutoPowerOff {
            get {
                return this.m_nAutoPowerOff;
            }
            set {
                this.m_nAutoPowerOff = value;
            }
        }

        /// <summary>
        /// The interval between two automatic zero adjustments
        /// </summary>
        public int AutoZeroInterval {
            get {
                return this.m_nAutoZeroInterval;
            }
            set {
                this.m_nAutoZeroInterval = value;
            }
        }

        /// <summary>
        /// The spatial averaging mode
        /// </summary>
        public teNBM SpatialAvgMode {
            get {
                return this.m_eSpatialAvgMode;
            }
            set {
                this.m_eSpatialAvgMode = value;
            }
        }

        // Names of the properties that are serialized
        private string[] m_astrProperties;
        private int m_nAveragingTime;         // Averaging time
        private teNBM     m_eUnit;                // Unit mode
        private teNBM     m_eAlarmFunction;       // Alarm function
        private int m_nAlarmThrNormal;        // Alarm threshold for normal signals
        private int m_nAlarmThrShaped;        // Alarm threshold for shaped signals
        private int m_nAutoLightOff;          // Delay time to light off the background LED
        private int m_nAutoPowerOff;          // Delay time to power off the device
        private int m_nAutoZeroInterval;      // Interval between two offset generatings
        private teNBM     m_eSpatialAvgMode;      // Spatial averaging mode


        // The save method for the setup. This method must be implemented on
        // all derivations.
        /// <summary>
        /// Save the setup record to the XML setup element.
        /// </summary>
        /// <param name="doc">The XML document</param>
        /// <param name="SetupElement">The element that receives the setup values</param>
        /// <param name="eVersReadWritePos">The version dependent write position</param>
        public override void SaveToXML(XmlDocument doc, XmlElement SetupElement, CSetup550Version.teReadWritePos eVersReadWritePos)
        {
            // Iterate through all entries for elemental serialization
            foreach (string strProperty in m_astrProperties) {
                PropertyInfo PropI = GetType().GetProperty(strProperty, BindingFlags.Public | BindingFlags.Instance);
                if (PropI != null) {            // Null pointer danger eleminated
                    string strCont;             // The serialized content
                    if (PropI.PropertyType == typeof(int)) {
                        strCont = ((int) PropI.GetValue (this, null)).ToString();
                    } else if (PropI.PropertyType == typeof(teNBM)) {
                        strCont = ((teNBM) PropI.GetValue (this, null)).ToString();
                    } else {
                        continue;               // Nothing to do for content element, ignore it
                    }

                    // Create an element and serialize the content
                    XmlElement xmlElem = doc.CreateElement(strProperty);
                    XmlText xmlTxt = doc.CreateTextNode(strCont);
                    xmlElem.AppendChild(xmlTxt);

                    SetupElement.AppendChild (xmlElem);
                }
            }
        }

        // The load method for the setup. This method must be implemented on
        // all derivations.
        /// <summary>
        /// Read the XML setup element and deserialize it into the setup record class. 
        /// </summary>
        /// <param name="SetupElement">The element that holds the setup values</param>
        /// <param name="FirmwareVersion">The firmware version</param>
        public override void LoadFromXML(XmlNode SetupElement, Version FirmwareVersion) {

            // Iterate through all entries
            foreach (string strProperty in m_astrProperties) {
                XmlNode nodeCont = SetupElement.SelectSingleNode ("./" + strProperty);
                if (nodeCont != null && nodeCont.HasChildNodes) {       // Both are required for wellknown properties
                    PropertyInfo PropI = GetType().GetProperty(strProperty, BindingFlags.Public | BindingFlags.Instance);
                    if (PropI != null) {                                // Null pointer danger eleminated
                        string strContVal = nodeCont.FirstChild.Value;  // The string serialized value
                        if (PropI.PropertyType == typeof(int)) {        // is it an interger type value?
                            PropI.SetValue (this, int.Parse (strContVal), null);
                        } else if (PropI.PropertyType == typeof(teNBM)) {
                            PropI.SetValue (this, (teNBM) Enum.Parse (typeof(teNBM), strContVal), null);
                        }
                    }
                }
            }

        }
    }
}
