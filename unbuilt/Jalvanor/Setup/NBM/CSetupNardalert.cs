/*
 * Holds int and teNBM settings of a setup and copies a chosen subset of them to and from child
 * elements of a setup XML element by reflection. The name list m_astrProperties decides which
 * properties take part. On save, each listed int or teNBM property becomes an element named after
 * it, with its value as text. On load, the text of that element is parsed back into the property.
 * Properties absent from the list, such as ResultType, Unit or AutoPowerOff, are neither written
 * nor read, and the constructor marks the setup as available.
 */
#region Using directives

using System;
using System.Xml;
using System.Reflection;
using Jalvanor.Constants.NBM;

#endregion

namespace Jalvanor.Setup.NBM
{
    public class CSetupNardalert : CSetup
    {
        #region Construction
        /// <summary>
        /// Initializes a new instance of the CSetupNardalert class.
        /// </summary>
        public CSetupNardalert()
        {
            // Replaces the base initial value SU_occupied with SU_available.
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

            // Elements appear in list order, starting with AlarmThrL. Loading looks up each name
            // on its own, so element order in the XML does not matter.
            foreach (string strName in m_astrProperties)
            {
                pi = t.GetProperty(strName, BindingFlags.Instance | BindingFlags.Public);
                if (pi != null)
                {
                    if (pi.PropertyType == typeof(int))
                    {
                        // For example, AlarmThrH = 40 is written as <AlarmThrH>40</AlarmThrH>.
                        strValue = ((int)pi.GetValue(this, null)).ToString();
                    }
                    else if (pi.PropertyType == typeof(teNBM))
                    {
                        // Reached only for a teNBM property named in the list; the current list
                        // names only int properties.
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
                // Only a direct child element is searched; with duplicates, the first in document
                // order is used.
                NamedItem = SetupElement.SelectSingleNode("./" + strName);
                // An absent or empty element leaves the property as it was; HasChildNodes also
                // guarantees that FirstChild is not null.
                if (NamedItem != null && NamedItem.HasChildNodes)
                {
                    pi = t.GetProperty(strName, BindingFlags.Instance | BindingFlags.Public);
                    if (pi != null)
                    {
                        // The first child must be a text node for Value to hold the number;
                        // otherwise Value is null and int.Parse throws.
                        strValue = NamedItem.FirstChild.Value;

                        if (pi.PropertyType == typeof(int))
                        {
                            // Text that is not a valid int makes int.Parse throw, leaving
                            // properties handled earlier in the loop already set.
                            pi.SetValue(this, int.Parse(strValue), null);
                        }
                        else if (pi.PropertyType == typeof(teNBM))
                        {
                            // Enum.Parse expects a teNBM member name, as written by SaveToXML, and
                            // throws for any other text.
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

        public teNBM ResultType
        {
            get { return m_eResultType; }
            set { m_eResultType = value; }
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

        public int AlarmThrH
        {
            get { return m_nAlarmThrH; }
            set { m_nAlarmThrH = value; }
        }

        public int AlarmThrL
        {
            get { return m_nAlarmThrL; }
            set { m_nAlarmThrL = value; }
        }

        public int AutoLightOff
        {
            get { return m_nAutoLightOff; }
            set { m_nAutoLightOff = value; }
        }

        public int LogRate
        {
            get { return m_nLogRate; }
            set { m_nLogRate = value; }
        }

        public int AlarmMode
        {
            get { return m_nAlarmMode; }
            set { m_nAlarmMode = value; }
        }

        public int FiberMode
        {
            get { return m_nFiberMode; }
            set { m_nFiberMode = value; }
        }

        public int HistoryTime
        {
            get { return m_nHistoryTime; }
            set { m_nHistoryTime = value; }
        }

        public int RestoreDefaults
        {
            get { return m_nRestoreDefaults; }
            set { m_nRestoreDefaults = value; }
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
        private teNBM m_eResultType;
        private teNBM m_eUnit;
        private teNBM m_eAlarmFunction;
        private int m_nAlarmThrH;
        private int m_nAlarmThrL;
        private int m_nAutoLightOff;
        private int m_nFiberMode;
        private int m_nHistoryTime;
        private int m_nRestoreDefaults;
        private int m_nLogRate;
        private int m_nAlarmMode;
        private int m_nAutoPowerOff;
        private int m_nAutoZeroInterval;
        private teNBM m_eSpatialAvgMode;

        /// <summary>
        /// Each entry must equal a public property name, because it is both the reflection lookup
        /// key and the XML element name; an entry with no matching property is skipped silently on
        /// save and load.
        /// </summary>
        string[] m_astrProperties = new string[] {
            "AlarmThrL",
            "AlarmThrH",
            "AlarmMode",
            "FiberMode",
            "LogRate",
            "AutoLightOff",
            "HistoryTime"
        };
#endregion
    }
}
