/*
 * Holds a fixed set of instrument settings as int and teNBM properties and copies them to and from
 * child elements of a setup XML element by reflection. The name list m_astrProperties drives both
 * directions. On save, each name is looked up as a public instance property and its value becomes
 * the text of an element with the same name. On load, the text of that element is parsed back into
 * the property. Properties of any other type are skipped, and the constructor marks the setup as
 * available in SetupAssignment.
 */
#region Using directives

using System;
using System.Xml;
using System.Reflection;
using Jalvanor.Constants.NBM;
using DevComponents.DotNetBar;

#endregion

namespace Jalvanor.Setup.NBM
{
    public class CSetup520 : CSetup
    {
        #region Construction
        /// <summary>
        /// Initializes a new instance of the CSetup520 class.
        /// </summary>
        public CSetup520()
        {
            // Overrides the base initial value SU_occupied, so a freshly built setup reports
            // SU_available.
            SetupAssignment = teNBM.SU_available;
        }
        #endregion

        #region Public Methods
        public override void SaveToXML(XmlDocument doc, XmlElement SetupElement)
        {
            XmlElement e;
            XmlText tn;
            PropertyInfo pi;
            Type t = this.GetType();
            string strValue;

            // Elements are appended in list order; a name with no matching public instance
            // property is skipped silently.
            foreach (string strName in m_astrProperties)
            {
                pi = t.GetProperty(strName, BindingFlags.Instance | BindingFlags.Public);
                if (pi != null)
                {
                    if (pi.PropertyType == typeof(int))
                    {
                        // Int values are written as decimal text, so AveragingTime = 6 becomes
                        // <AveragingTime>6</AveragingTime>.
                        strValue = ((int)pi.GetValue(this, null)).ToString();
                    }
                    else if (pi.PropertyType == typeof(teNBM))
                    {
                        // Enum values are written as the member name, which Enum.Parse in
                        // LoadFromXML turns back into the same value.
                        strValue = ((teNBM)pi.GetValue(this, null)).ToString();
                    }
                    else
                        continue;

                    e = doc.CreateElement(strName);
                    tn = doc.CreateTextNode(strValue);
                    e.AppendChild(tn);
          
                    SetupElement.AppendChild(e);
                }
             }
        }

		public override void LoadFromXML(XmlNode SetupElement, Version FirmwareVersion)
		{
            XmlNode NamedItem;
            PropertyInfo pi;
            string strValue;
            Type t = this.GetType();

            foreach (string strName in m_astrProperties)
            {
                // The "./" path matches only direct children of SetupElement; if several children
                // share the name, the first in document order is used.
                NamedItem = SetupElement.SelectSingleNode("./" + strName);
                // An absent or empty element such as <Unit/> is skipped and leaves the property at
                // its current value; the HasChildNodes check also guarantees that FirstChild below
                // is not null.
                if (NamedItem != null && NamedItem.HasChildNodes)
                {
                    pi = t.GetProperty(strName, BindingFlags.Instance | BindingFlags.Public);
                    if (pi != null)
                    {
                        strValue = NamedItem.FirstChild.Value;

                        if (pi.PropertyType == typeof(int))
                        {
                            // Non-numeric text makes int.Parse throw, and properties handled
                            // earlier in the loop stay already assigned.
                            pi.SetValue(this, int.Parse(strValue), null);
                        }
                        else if (pi.PropertyType == typeof(teNBM))
                        {
                            // Enum.Parse here is case-sensitive and throws for text that is not a
                            // teNBM member name.
                            pi.SetValue(this, (teNBM)Enum.Parse(typeof(teNBM), strValue), null);
                        }
                    }
                }
            }
		}
        #endregion
		#region Public Properties

        public int AveragingTime
        {
            get { return m_nAveragingTime; }
            set { m_nAveragingTime = value; }
        }

        public teNBM Unit
        {
            get { return m_eUnit; }
            set { m_eUnit = value; }
        }

        public teNBM AlarmFunction
        {
            get { return m_eAlarmFunction; }
            set { m_eAlarmFunction = value; }
        }

        public int AlarmThresholdNormal
        {
            get { return m_nAlarmThrNormal; }
            set { m_nAlarmThrNormal = value; }
        }

        public int AlarmThresholdShaped
        {
            get { return m_nAlarmThrShaped; }
            set { m_nAlarmThrShaped = value; }
        }

        public int AutoLightOff
        {
            get { return m_nAutoLightOff; }
            set { m_nAutoLightOff = value; }
        }

        public int AutoPowerOff
        {
            get { return m_nAutoPowerOff; }
            set { m_nAutoPowerOff = value; }
        }

        public int AutoZeroInterval
        {
            get { return m_nAutoZeroInterval; }
            set { m_nAutoZeroInterval = value; }
        }

        public teNBM SpatialAvgMode
        {
            get { return m_eSpatialAvgMode; }
            set { m_eSpatialAvgMode = value; }
        }

        #endregion
        #region Constants & Settings
        private int m_nAveragingTime;
        private teNBM m_eUnit;
        private teNBM m_eAlarmFunction;
        private int m_nAlarmThrNormal;
        private int m_nAlarmThrShaped;
        private int m_nAutoLightOff;
        private int m_nAutoPowerOff;
        private int m_nAutoZeroInterval;
        private teNBM m_eSpatialAvgMode;

        /// <summary>
        /// Each entry must match a public property name exactly, because the same string is both
        /// the reflection lookup key and the XML element name.
        /// </summary>
        string[] m_astrProperties = new string[] {
            "AveragingTime",
            "Unit",
            "AlarmFunction",
            "AlarmThresholdNormal",
            "AlarmThresholdShaped",
            "AutoLightOff",
            "AutoPowerOff",
            "AutoZeroInterval",
            "SpatialAvgMode"
        };
        #endregion
    }
}
