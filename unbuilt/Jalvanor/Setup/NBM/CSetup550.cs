/*
 * Holds the settings of a setup as string properties and copies them to and from child elements of
 * a setup XML element by reflection, keyed by the name list built in the constructor. Every listed
 * name refers to a string property. Numeric settings are kept in int or double fields and exposed
 * twice: as a typed property such as AvgTime or Freq for code, and as a string property that
 * formats and parses the field for the XML. Save writes the string value of each listed property
 * that is not null. Load assigns the element text straight to the string property, so all
 * conversion happens in the property setters. The constructor leaves SetupAssignment at the base
 * class value.
 */
#region Using directives

using System;
using System.Xml;
using System.Reflection;
using Jalvanor.Constants.NBM;
using DevComponents.DotNetBar;
using System.Globalization;

#endregion

namespace Jalvanor.Setup.NBM
{
    public class CSetup550 : CSetup
    {
        #region Contructor
        /// <summary>
        /// Initializes a new instance of the CSetup550 class.
        /// </summary>
        public CSetup550()
        {
            // These names double as XML element names and must equal the string property names
            // exactly; the typed twins such as AvgTime or Freq are not listed, so they reach the
            // XML only through their string counterparts. SaveToXML writes elements in this order.
            string[] astrprop = {
                            "AveragingTime",
                            "FrequencyCorrection",
                            "Frequency",
                            "ApplyStandard",
                            "StandardSelected",
                            "AlarmFunction",
                            "AlarmThresholdNormal",
                            "AlarmThresholdShaped",
                            "AutoZeroInterval",
                            "AutoPowerOff",
                            "AutoLightOff",
                            "AudioIndicator",
                            "SpatialAvgMode",
                            "CombiProbeUse",
                            "CombiProbeUnits",
                            "ResultsFormat",
                            "CalDateCheck",
                            "HistoryTimeScale",
                            "TimerStart",
                            "TimerDuration",
                            "TimerInterval",
                            "StoreCondition",
                            "StoringRange",
                            "UpperThresholdNormal",
                            "UpperThresholdShaped",
                            "LowerThresholdNormal",
                            "LowerThresholdShaped",
                            "VoiceRecorder",
                            "ExternalTrigger",
                            "GPSPositionUnit",
                            "AudioOutputLevel",
                            "TimeFormat",
                            "DateFormat",
                            "ResultType",
                            "Unit",
                            "Display"};

            // Both SaveToXML and LoadFromXML iterate this array, and the field has no initializer,
            // so it must be assigned here before either method runs.
            m_astrProperties = astrprop;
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

            foreach (string strName in m_astrProperties)
            {
                pi = t.GetProperty(strName, BindingFlags.Instance | BindingFlags.Public);
                if (pi != null)
                {
                    // The "as string" cast yields null both for a null string field and for a
                    // property that is not a string, so in either case no element is written.
                    strValue = pi.GetValue(this, null) as string;
                    // String-backed settings that were never set stay null and are left out,
                    // whereas int- and double-backed ones always produce an element, for example
                    // "0" for an unset threshold.
                    if(strValue != null)
                    {
                        e = doc.CreateElement(strName);
                        tn = doc.CreateTextNode(strValue);
                        e.AppendChild(tn);

                        SetupElement.AppendChild(e);
                    }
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
                // Only a direct child with this name is considered; if several exist, the first in
                // document order wins.
                NamedItem = SetupElement.SelectSingleNode("./" + strName);
                // An absent or empty element leaves the property unchanged, and HasChildNodes
                // keeps FirstChild from being null.
                if (NamedItem != null && NamedItem.HasChildNodes)
                {
                    pi = t.GetProperty(strName, BindingFlags.Instance | BindingFlags.Public);
                    if (pi != null)
                    {
                        // Value holds the text only when the first child is a text or CDATA node;
                        // for an element child it is null, which a plain string property stores as
                        // null and an int-backed setter rejects.
                        strValue = NamedItem.FirstChild.Value;
                        // Conversion happens inside the setter, so text such as "abc" for
                        // AveragingTime makes int.Parse throw. Through reflection the exception
                        // arrives wrapped in a TargetInvocationException, and earlier properties
                        // are already assigned.
                        pi.SetValue(this, strValue, null);
                    }
                }
            }
		}
        #endregion
		#region Public Properties
        /// <summary>
        /// Typed access to the averaging time; it shares m_nAveragingTime with AveragingTime, so
        /// writing either one changes both.
        /// </summary>
        public int AvgTime
        {
            get { return m_nAveragingTime; }
            set { m_nAveragingTime = value; }
        }

        /// <summary>
        /// String form used for XML: "6" is parsed to 6 and written back as "6"; unlike Frequency,
        /// no invariant culture is passed.
        /// </summary>
        public string AveragingTime
        {
            get { return m_nAveragingTime.ToString(); }
            set { m_nAveragingTime = int.Parse(value); }
        }

        public string FrequencyCorrection
        {
            get { return m_strFreqCorr; }
            set { m_strFreqCorr = value; }
        }

        /// <summary>
        /// Typed twin of Frequency; both read and write m_dFrequency.
        /// </summary>
        public double Freq
        {
            get { return m_dFrequency; }
            set { m_dFrequency = value; }
        }

        /// <summary>
        /// The invariant culture keeps a dot as the decimal separator on any machine, so 27.5 is
        /// written as "27.5" and read back as 27.5 even where the local culture uses a comma.
        /// </summary>
        public string Frequency
        {
            get { return m_dFrequency.ToString(NumberFormatInfo.InvariantInfo); }
            set { m_dFrequency = double.Parse(value, NumberFormatInfo.InvariantInfo); }
        }

        public string ApplyStandard
        {
            get { return m_strApplyStandard; }
            set { m_strApplyStandard = value; }
        }

        /// <summary>
        /// Typed twin of StandardSelected; both read and write m_nStandardSelected.
        /// </summary>
        public int StndSelected
        {
            get { return m_nStandardSelected; }
            set { m_nStandardSelected = value; }
        }

        public string StandardSelected
        {
            get { return m_nStandardSelected.ToString(); }
            set { m_nStandardSelected = int.Parse(value); }
        }

        public string AlarmFunction
        {
            get { return m_strAlarmFunction; }
            set { m_strAlarmFunction = value; }
        }

        /// <summary>
        /// AlarmThrNormal and AlarmThresholdNormal share m_nAlarmThrNormal, the first as an int for
        /// code and the second as the decimal text stored in XML; the shaped, upper and lower
        /// thresholds below repeat this pairing.
        /// </summary>
        public int AlarmThrNormal
        {
            get { return m_nAlarmThrNormal; }
            set { m_nAlarmThrNormal = value; }
        }

        public string AlarmThresholdNormal
        {
            get { return m_nAlarmThrNormal.ToString(); }
            set { m_nAlarmThrNormal = int.Parse(value); }
        }

        public int AlarmThrShaped
        {
            get { return m_nAlarmThrShaped; }
            set { m_nAlarmThrShaped = value; }
        }

        public string AlarmThresholdShaped
        {
            get { return m_nAlarmThrShaped.ToString(); }
            set { m_nAlarmThrShaped = int.Parse(value); }
        }

        /// <summary>
        /// Plain string settings like this one are stored exactly as read, with no validation, and
        /// are omitted from the XML while null.
        /// </summary>
        public string AutoZeroInterval
        {
            get { return m_strAutoZeroInterval; }
            set { m_strAutoZeroInterval = value; }
        }

        public string AutoPowerOff
        {
            get { return m_strAutoPowerOff; }
            set { m_strAutoPowerOff = value; }
        }

        public string AutoLightOff
        {
            get { return m_strAutoLightOff; }
            set { m_strAutoLightOff = value; }
        }

        public string AudioIndicator
        {
            get { return m_strAudioIndicator; }
            set { m_strAudioIndicator = value; }
        }

        public string SpatialAvgMode
        {
            get { return m_strSpatialAvgMode; }
            set { m_strSpatialAvgMode = value; }
        }

        public string CombiProbeUse
        {
            get { return m_strCombiProbeUse; }
            set { m_strCombiProbeUse = value; }
        }

        public string CombiProbeUnits
        {
            get { return m_strCombiProbeUnits; }
            set { m_strCombiProbeUnits = value; }
        }

        public string ResultsFormat
        {
            get { return m_strResultsFormat; }
            set { m_strResultsFormat = value; }
        }

        public string CalDateCheck
        {
            get { return m_strCalDateCheck; }
            set { m_strCalDateCheck = value; }
        }

        public string HistoryTimeScale
        {
            get { return m_strHistoryTimeScale; }
            set { m_strHistoryTimeScale = value; }
        }

        public string TimerStart
        {
            get { return m_strTimerStart; }
            set { m_strTimerStart = value; }
        }

        public string TimerDuration
        {
            get { return m_strTimerDuration; }
            set { m_strTimerDuration = value; }
        }

        public string TimerInterval
        {
            get { return m_strTimerInterval; }
            set { m_strTimerInterval = value; }
        }

        public string StoreCondition
        {
            get { return m_strStoreCondition; }
            set { m_strStoreCondition = value; }
        }

        public string StoringRange
        {
            get { return m_strStoringRange; }
            set { m_strStoringRange = value; }
        }

        public int UpperThrNormal
        {
            get { return m_nUpperThrNormal; }
            set { m_nUpperThrNormal = value; }
        }

        public string UpperThresholdNormal
        {
            get { return m_nUpperThrNormal.ToString(); }
            set { m_nUpperThrNormal = int.Parse(value); }
        }

        public int UpperThrShaped
        {
            get { return m_nUpperThrShaped; }
            set { m_nUpperThrShaped = value; }
        }

        public string UpperThresholdShaped
        {
            get { return m_nUpperThrShaped.ToString(); }
            set { m_nUpperThrShaped = int.Parse(value); }
        }

        public int LowerThrNormal
        {
            get { return m_nLowerThrNormal; }
            set { m_nLowerThrNormal = value; }
        }

        public string LowerThresholdNormal
        {
            get { return m_nLowerThrNormal.ToString(); }
            set { m_nLowerThrNormal = int.Parse(value); }
        }

        public int LowerThrShaped
        {
            get { return m_nLowerThrShaped; }
            set { m_nLowerThrShaped = value; }
        }

        public string LowerThresholdShaped
        {
            get { return m_nLowerThrShaped.ToString(); }
            set { m_nLowerThrShaped = int.Parse(value); }
        }

        public string VoiceRecorder
        {
            get { return m_strVoiceRecorder; }
            set { m_strVoiceRecorder = value; }
        }

        public string ExternalTrigger
        {
            get { return m_strExternalTrigger; }
            set { m_strExternalTrigger = value; }
        }

        public string GPSPositionUnit
        {
            get { return m_strGPSPositionUnit; }
            set { m_strGPSPositionUnit = value; }
        }

        /// <summary>
        /// Typed twin of AudioOutputLevel, backed by the same int field.
        /// </summary>
        public int AudioOPLevel
        {
            get { return m_nAudioOutputLevel; }
            set { m_nAudioOutputLevel = value; }
        }

        public string AudioOutputLevel
        {
            get { return m_nAudioOutputLevel.ToString(); }
            set { m_nAudioOutputLevel = int.Parse(value); }
        }

        public string TimeFormat
        {
            get { return m_strTimeFormat; }
            set { m_strTimeFormat = value; }
        }

        public string DateFormat
        {
            get { return m_strDateFormat; }
            set { m_strDateFormat = value; }
        }

        public string ResultType
        {
            get { return m_strResultType; }
            set { m_strResultType = value; }
        }

        public string Unit
        {
            get { return m_strUnit; }
            set { m_strUnit = value; }
        }

        public string Display
        {
            get { return m_strDisplay; }
            set { m_strDisplay = value; }
        }

        #endregion
        #region Constants & Settings
        /// <summary>
        /// Fields start at 0 or null, so the numeric ones always serialize, and the string ones
        /// only after they have been set.
        /// </summary>
        private int m_nAveragingTime;
        private string m_strFreqCorr;
        private double m_dFrequency;
        private string m_strApplyStandard;
        private int m_nStandardSelected;
        private string m_strAlarmFunction;
        private int m_nAlarmThrNormal;
        private int m_nAlarmThrShaped;
        private string m_strAutoZeroInterval;
        private string m_strAutoPowerOff;
        private string m_strAutoLightOff;
        private string m_strAudioIndicator;
        private string m_strSpatialAvgMode;
        private string m_strCombiProbeUse;
        private string m_strCombiProbeUnits;
        private string m_strResultsFormat;
        private string m_strCalDateCheck;
        private string m_strHistoryTimeScale;
        private string m_strTimerStart;
        private string m_strTimerDuration;
        private string m_strTimerInterval;
        private string m_strStoreCondition;
        private string m_strStoringRange;
        private int m_nUpperThrNormal;
        private int m_nUpperThrShaped;
        private int m_nLowerThrNormal;
        private int m_nLowerThrShaped;
        private string m_strVoiceRecorder;
        private string m_strExternalTrigger;
        private string m_strGPSPositionUnit;
        private int m_nAudioOutputLevel;
        private string m_strTimeFormat;
        private string m_strDateFormat;
        private string m_strResultType;
        private string m_strUnit;
        private string m_strDisplay;
        /// <summary>
        /// Null until the constructor assigns the name list.
        /// </summary>
        string[] m_astrProperties;
        #endregion
    }
}
