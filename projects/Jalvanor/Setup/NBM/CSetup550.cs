/*
 * Holds one instrument setup and moves it between XML, firmware parameter name/value pairs and
 * other instances. The table built in the constructor pairs each XML name, which is also a public
 * string property here, with a firmware name and a read/write position group. SaveToXML,
 * LoadFromXML, SetValue, GetValue and GetSetupLength walk that table and reach the properties by
 * reflection. Numeric settings live in int or double fields, each with a string property that
 * parses and formats, and the table names only those string properties. Saving and GetSetupLength
 * stop at the first entry above the requested group, so table order matters.
 */
using System;
using System.Xml;

namespace Jalvanor.Setup.NBM
{
    /// <summary>
    /// Instances are plain holders: nothing here talks to a device, and each instance builds its
    /// own copy of the parameter table.
    /// </summary>
    public class CSetup550 : CSetup
    {
        //----------
        // private members
        //----------
        private int m_nAveragingTime;
        /// <summary>
        /// This and the other string fields keep settings as the exact text received from XML or
        /// SetValue, without validation. They are null until first set.
        /// </summary>
        private string m_strFreqCorr;

        /// <summary>
        /// The one floating-point setting: Frequency converts it to and from invariant-culture
        /// text, and Freq exposes the number.
        /// </summary>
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

        /// <summary>
        /// Thresholds are held as ints and reach XML and firmware only through their string
        /// properties, such as UpperThresholdNormal.
        /// </summary>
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
        /// Stored as free text; its table entry is the only one that asks GetValue to quote the
        /// value.
        /// </summary>
        private string m_strSuLabel;


        //----------
        // private variables for EHP-50x
        //----------
        private string m_strEHPFieldRange;
        private string m_strEHPSpan;
        private string m_strEHPFreqMode;
        private string m_strEHPResultType;
        private string m_strEHPMagneticFieldUnit;

        private int m_nEHPAvgSamples;
        private int m_nEHPAlarmThresholdStandard;
        private int m_nEHPAlarmThresholdEField;
        private int m_nEHPAlarmThresholdHField;

        private string m_strEHPMeasurementView;
        private int m_nEHPStandardSelected;
        //historyplot
        private int m_nEHPWPStandardSelected;
        /// <summary>
        /// Together with m_nEHPWPStandardSelected, this forms the table's separate EHP-50F
        /// block-command group.
        /// </summary>
        private string m_strEHPWPHistoryTime;

		//----------
		// private variables for HP-01
		//----------
		private string m_strHP01Span;
		private string m_strHP01FreqMode;
		private string m_strHP01FieldType;
		private string m_strHP01MagnUnit;
		private string m_strHP01ResultType;

		/// <summary>
		/// The HP-01 numbers have string properties only, with no typed counterpart like the other
		/// numeric settings have.
		/// </summary>
		private int	 m_nHP01AvgSamples;
		private int  m_nHP01AlarmThr;


        /// <summary>
        /// Lookup table for all reflection-based access. Each entry's XML name must match a public
        /// instance property of this class. SaveToXML, LoadFromXML and SetValue skip an entry whose
        /// name matches no property.
        /// </summary>
        private CArrayForSetupParam[] m_CSetupParamNameProperties;

        //---------------------------------------------------
        public CSetup550()
        {
            // 57 entries: 36 general ones, 12 in the EHP group ending with SuLabel, 2 in the
            // EHP-50F group and 7 for HP-01. An entry's index here is the index GetValue takes.
            // Saving and GetSetupLength stop at the first entry above the requested group, so a
            // new parameter belongs at the end of its own group.
            m_CSetupParamNameProperties = new CArrayForSetupParam[] {
                                new CArrayForSetupParam ("AveragingTime","iAvrTimeX",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("FrequencyCorrection","eFreqCorr",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("Frequency","f64Freq",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("ApplyStandard","eApplyStd",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("StandardSelected","iStdID",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("AlarmFunction","eAlmFunc",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("AlarmThresholdNormal","iALiNormal",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("AlarmThresholdShaped","iALiShaped",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("AutoZeroInterval","eAutoZIval",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("AutoPowerOff","eAutoPwOff",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("AutoLightOff","eLCDBackLi",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("AudioIndicator","eAudiIndic",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("SpatialAvgMode","eSpAVGMode",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("CombiProbeUse","eCmbPrbUse",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("CombiProbeUnits","eCmbPrbUni",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("ResultsFormat","eResFormat",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("CalDateCheck","eCalDatChk",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("HistoryTimeScale","eHstTScale",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("TimerStart","sTmrStart",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("TimerDuration","sTmrDur",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("TimerInterval","eTmrIntval",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("StoreCondition","eStoreCond",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("StoringRange","eStoreRng",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("UpperThresholdNormal","iUpThrNorm",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("UpperThresholdShaped","iUpThrShpd",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("LowerThresholdNormal","iLoThrNorm",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("LowerThresholdShaped","iLoThrShpd",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("VoiceRecorder","eVoiceRecr",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("ExternalTrigger","eExtTrigr",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("GPSPositionUnit","eGPSUnit",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("AudioOutputLevel","iAudioLevl",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("TimeFormat","eTimeFrmt",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("DateFormat","eDateFrmt",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("ResultType","eResType",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("Unit","eUnit",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),
                                new CArrayForSetupParam ("Display","eDisplay",CSetup550Version.teReadWritePos.eREAD_WRITE_DATA),

                                // setup for EHP-5x
                                new CArrayForSetupParam ("EHPFieldRange","eEhpFtype",CSetup550Version.teReadWritePos.eREAD_WRITE_EHP_DATA_ANDNAME),
                                new CArrayForSetupParam ("EHPSpan","eEhpSpan",CSetup550Version.teReadWritePos.eREAD_WRITE_EHP_DATA_ANDNAME),
                                new CArrayForSetupParam ("EHPFreqMode","eEhpFreqmde",CSetup550Version.teReadWritePos.eREAD_WRITE_EHP_DATA_ANDNAME),
                                new CArrayForSetupParam ("EHPResultType","eEhpResType",CSetup550Version.teReadWritePos.eREAD_WRITE_EHP_DATA_ANDNAME),
                                new CArrayForSetupParam ("EHPMagneticFieldUnit","eEhpMagUnit",CSetup550Version.teReadWritePos.eREAD_WRITE_EHP_DATA_ANDNAME),

                                new CArrayForSetupParam ("EHPAverageSamples","iEhpAvgSamp",CSetup550Version.teReadWritePos.eREAD_WRITE_EHP_DATA_ANDNAME),
                                new CArrayForSetupParam ("EHPAlarmThresholdStandardProbe","iEhpALiStd",CSetup550Version.teReadWritePos.eREAD_WRITE_EHP_DATA_ANDNAME),
                                new CArrayForSetupParam ("EHPAlarmThresholdEFieldProbe","iEhpALiE",CSetup550Version.teReadWritePos.eREAD_WRITE_EHP_DATA_ANDNAME),
                                new CArrayForSetupParam ("EHPAlarmThresholdHFieldProbe","iEhpALiH",CSetup550Version.teReadWritePos.eREAD_WRITE_EHP_DATA_ANDNAME),

                                new CArrayForSetupParam ("EHPMeasurementView","eEhpDisplay",CSetup550Version.teReadWritePos.eREAD_WRITE_EHP_DATA_ANDNAME),
                                new CArrayForSetupParam ("EHPStandardSelected","iEhpStdID",CSetup550Version.teReadWritePos.eREAD_WRITE_EHP_DATA_ANDNAME),
                                
                               new CArrayForSetupParam ("SuLabel","sSetupLabel",CSetup550Version.teReadWritePos.eREAD_WRITE_EHP_DATA_ANDNAME,true),
                                
                                
                                new CArrayForSetupParam ("EHPWPStandardSelected","iEhpWPStdID",CSetup550Version.teReadWritePos.eREAD_WRITE_BLOCKCOMMAND_EHP_50F_DATA_ANDNAME),
                                new CArrayForSetupParam ("EHPWPHistoryTime","eEhpWPhts",CSetup550Version.teReadWritePos.eREAD_WRITE_BLOCKCOMMAND_EHP_50F_DATA_ANDNAME),
                            
								// setup for HP-01
								new CArrayForSetupParam ("HP01Span","eHpSpan",CSetup550Version.teReadWritePos.eREAD_WRITE_BLOCKCOMMAND_HP_DATA_ANDNAME),
								new CArrayForSetupParam ("HP01FieldType","eHpFtype",CSetup550Version.teReadWritePos.eREAD_WRITE_BLOCKCOMMAND_HP_DATA_ANDNAME),
								new CArrayForSetupParam ("HP01FreqMode","eHpFreqmde",CSetup550Version.teReadWritePos.eREAD_WRITE_BLOCKCOMMAND_HP_DATA_ANDNAME),
								new CArrayForSetupParam ("HP01MagnUnit","eHpMagUnit",CSetup550Version.teReadWritePos.eREAD_WRITE_BLOCKCOMMAND_HP_DATA_ANDNAME),
								new CArrayForSetupParam ("HP01ResultType","eHpResType",CSetup550Version.teReadWritePos.eREAD_WRITE_BLOCKCOMMAND_HP_DATA_ANDNAME),

								new CArrayForSetupParam ("HP01AverageSamples","iHpAvgSamp",CSetup550Version.teReadWritePos.eREAD_WRITE_BLOCKCOMMAND_HP_DATA_ANDNAME),
								new CArrayForSetupParam ("HP01AlarmThr","iHpALi",CSetup550Version.teReadWritePos.eREAD_WRITE_BLOCKCOMMAND_HP_DATA_ANDNAME),

                            };
        }

        //---------------------------------------------------
        public CSetup550(CSetup550 Source) : this()
        {
            // this() runs first, so the new instance has its own table before CopySetup reads the
            // source's settings.
            CopySetup(Source);
        }

        //---------------------------------------------------
        public void CopySetup(CSetup550 Source)
        {
            // A null source leaves every setting at its current value instead of throwing.
            if (Source == null)
                return;

            // Numeric settings are copied through their string properties. For example, an
            // averaging time of 30 goes out as "30" and comes back as 30 via Int32.Parse. A null
            // string setting stays null.
            AveragingTime = Source.AveragingTime;
            FrequencyCorrection = Source.FrequencyCorrection;

            Frequency = Source.Frequency;
            ApplyStandard = Source.ApplyStandard;
            StandardSelected = Source.StandardSelected;

            AlarmFunction = Source.AlarmFunction;
            AlarmThresholdNormal = Source.AlarmThresholdNormal;
            AlarmThresholdShaped = Source.AlarmThresholdShaped;

            AutoZeroInterval = Source.AutoZeroInterval;
            AutoPowerOff = Source.AutoPowerOff;
            AutoLightOff = Source.AutoLightOff;
            AudioIndicator = Source.AudioIndicator;

            SpatialAvgMode = Source.SpatialAvgMode;

            CombiProbeUse = Source.CombiProbeUse;
            CombiProbeUnits = Source.CombiProbeUnits;
            ResultsFormat = Source.ResultsFormat;

            CalDateCheck = Source.CalDateCheck;
            HistoryTimeScale = Source.HistoryTimeScale;

            TimerStart = Source.TimerStart;
            TimerDuration = Source.TimerDuration;
            TimerInterval = Source.TimerInterval;
            StoreCondition = Source.StoreCondition;
            StoringRange = Source.StoringRange;

            UpperThresholdNormal = Source.UpperThresholdNormal;
            UpperThresholdShaped = Source.UpperThresholdShaped;

            LowerThresholdNormal = Source.LowerThresholdNormal;
            LowerThresholdShaped = Source.LowerThresholdShaped;

            VoiceRecorder = Source.VoiceRecorder;
            ExternalTrigger = Source.ExternalTrigger;
            GPSPositionUnit = Source.GPSPositionUnit;

            AudioOutputLevel = Source.AudioOutputLevel;
            TimeFormat = Source.TimeFormat;
            DateFormat = Source.DateFormat;

            ResultType = Source.ResultType;
            Unit = Source.Unit;
            Display = Source.Display;

            //EHP settings
            EHPFieldRange = Source.EHPFieldRange;
            EHPSpan = Source.EHPSpan;
            EHPFreqMode = Source.EHPFreqMode;
            EHPResultType = Source.EHPResultType;
            EHPMagneticFieldUnit = Source.EHPMagneticFieldUnit;

            EHPAverageSamples = Source.EHPAverageSamples;
            EHPAlarmThresholdStandardProbe = Source.EHPAlarmThresholdStandardProbe;
            EHPAlarmThresholdEFieldProbe = Source.EHPAlarmThresholdEFieldProbe;
            EHPAlarmThresholdHFieldProbe = Source.EHPAlarmThresholdHFieldProbe;

            EHPMeasurementView = Source.EHPMeasurementView;
            EHPStandardSelected = Source.EHPStandardSelected;
            // SuLabel is copied too: CopySetup copies every setting, whatever its group in the
            // table.
            SuLabel = Source.SuLabel;

            EHPWPStandardSelected = Source.EHPWPStandardSelected; // historyplot
            EHPWPHistoryTime = Source.EHPWPHistoryTime;

			// setup parameters for HP-01
			HP01Span				= Source.HP01Span;
			HP01FreqMode			= Source.HP01FreqMode;
			HP01FieldType			= Source.HP01FieldType;
			HP01MagnUnit			= Source.HP01MagnUnit;
			HP01ResultType			= Source.HP01ResultType;

			// These two are copied as text because they have no typed property.
			HP01AverageSamples		= Source.HP01AverageSamples;
			HP01AlarmThr			= Source.HP01AlarmThr;

        }

        //-------------------------------------------------------------------
        public override void SaveToXML(XmlDocument doc, XmlElement SetupElement, CSetup550Version.teReadWritePos eVersReadWritePos)
        {
            // Appends one child element per table entry to SetupElement, named after the entry's
            // XML name and holding the property's text, e.g. <Frequency>50</Frequency>. No
            // existing element is removed or replaced, so calling this twice on one element
            // duplicates entries.
            XmlElement tmpElem;
            XmlText tmpText;
            String tmpValue;

            System.Type MyType = this.GetType();
            System.Reflection.PropertyInfo myPropInfo;

            // GetLength(0) is the length of this one-dimensional array, 57.
            int size_m_CSetupParamNameProperties = m_CSetupParamNameProperties.GetLength(0);
            String tmp550ParamName;

            // Walks the table in index order, so elements appear in the XML in table order, not in
            // property declaration order.
            for (int i = 0; i < size_m_CSetupParamNameProperties; i++)
            {
                tmp550ParamName = m_CSetupParamNameProperties[i].XML_name;

                // Searches public instance properties only. Null means there is no property of
                // that name, and the entry is skipped.
                myPropInfo = MyType.GetProperty(tmp550ParamName, System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public);
                if (null != myPropInfo)
                {
                    // as string gives null for a property that is not of type string; every name
                    // in the table is a string property.
                    tmpValue = myPropInfo.GetValue(this,null) as string;

                    // This is break rather than continue: writing ends at the first entry ranked
                    // above eVersReadWritePos. Only the leading run of entries at or below the
                    // requested group is saved.
                    if (m_CSetupParamNameProperties[i].VersionReadWritePos > eVersReadWritePos)
                        break;

                    // The element takes the XML name, the same name LoadFromXML later selects, so
                    // a saved setup loads back into the same properties.
                    tmpElem = doc.CreateElement(tmp550ParamName);
                    tmpText = doc.CreateTextNode(tmpValue);

                    tmpElem.AppendChild(tmpText);
                    SetupElement.AppendChild(tmpElem);
                }
            }// for ()
        }

        //-------------------------------------------------------------------
        public override void LoadFromXML(XmlNode SetupElement, Version FirmwareVersion)
        {
            // Reads back elements written by SaveToXML. Each table entry whose child element
            // exists and has content is assigned through its string property, and every other
            // setting keeps its value. All 57 entries are tried, because no group filter applies
            // here.
            XmlNode tmpNode;
            String tmpValue;

            System.Type MyType = this.GetType();
            System.Reflection.PropertyInfo myPropInfo;

            int size_m_CSetupParamNameProperties = m_CSetupParamNameProperties.GetLength(0);
            String tmp550ParamName;

            for (int i = 0; i < size_m_CSetupParamNameProperties; i++)
            {
                tmp550ParamName = m_CSetupParamNameProperties[i].XML_name;
                // ./Name selects only a direct child of SetupElement; if there are several, the
                // first such element is used.
                tmpNode = SetupElement.SelectSingleNode("./" + tmp550ParamName);
                // A missing element, or an empty one such as <Unit/>, leaves that setting
                // unchanged.
                if ((null != tmpNode) && tmpNode.HasChildNodes)
                {
                    myPropInfo = MyType.GetProperty(tmp550ParamName, System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public);
                    if (null != myPropInfo)
                    {
                        // The value of the first child node, which is the whole text for an
                        // element holding plain text.
                        tmpValue = tmpNode.FirstChild.Value;
                        // Numeric properties parse here. Text such as "abc" makes Int32.Parse
                        // throw, reflection wraps that in TargetInvocationException, and the
                        // remaining entries are not loaded.
                        myPropInfo.SetValue(this, tmpValue,null);
                    }
                }
            }// for ()
        }

        //---------------------------------------------------
        // search for this class' element with a given FW.parameter name
        // and set it to a new value
        public void SetValue(string strParam, string strVal)
        {
            // Looks up a firmware parameter name from the table's second column and stores strVal
            // through the matching property. For example, SetValue("iStdID", "3") makes
            // StandardSelected "3" and StndSelected 3.
            System.Type MyType = this.GetType();
            System.Reflection.PropertyInfo myPropInfo;

            int size_m_CSetupParamNameProperties = m_CSetupParamNameProperties.GetLength(0);
            String tmp550ParamName;
            for (int instance = 0; instance < size_m_CSetupParamNameProperties; instance++)
            {
                // Ordinal, case-sensitive comparison. A name not in the table matches nothing, and
                // the call ends without changes. Every firmware name in the table is distinct, so
                // at most one entry can match.
                if (m_CSetupParamNameProperties[instance].FW_name == strParam)
                {
                    tmp550ParamName = m_CSetupParamNameProperties[instance].XML_name;

                    // The property is found by the entry's XML name, so the firmware name and
                    // property name may differ freely, e.g. iAvrTimeX reaches AveragingTime.
                    myPropInfo = MyType.GetProperty(tmp550ParamName, System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public);
                    if (null != myPropInfo)
                    {
                        // A parse failure for a numeric setting surfaces as
                        // TargetInvocationException, as in LoadFromXML.
                        myPropInfo.SetValue(this, strVal,null);
                        return;
                    }
                }
            }

        }


        //---------------------------------------------------
        public void GetValue(int nInd, out string strParam, out string strVal)
        {
            // Get this class' type.
            System.Type MyType = this.GetType();
            // Returns the firmware name and current text of the entry at nInd. For example, index
            // 2 yields "f64Freq" and, for a frequency of 50, "50". Callers stepping through a
            // setup use indices below GetSetupLength.
            int size_m_CSetupParamNameProperties = m_CSetupParamNameProperties.GetLength(0);
            System.Reflection.PropertyInfo myPropInfo;

            String tmp550ParamName;

            // An nInd outside 0 to 56 throws IndexOutOfRangeException.
            tmp550ParamName = m_CSetupParamNameProperties[nInd].XML_name;
            myPropInfo = MyType.GetProperty(tmp550ParamName, System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public);
            // This is the same text SaveToXML writes, e.g. "15" for an averaging time of 15.
            strVal = myPropInfo.GetValue(this,null) as string;

            strParam = m_CSetupParamNameProperties[nInd].FW_name;

            // Only the SuLabel entry, index 47, has SendString set, and its text is wrapped in
            // double quotes. So Lab 2 becomes "Lab 2", and a null label becomes two quote
            // characters.
            if (m_CSetupParamNameProperties[nInd].SendString)
            {
                strVal = "\"" + strVal + "\"";
            }
        }

        /// <summary>
        /// Returns how many leading entries belong to eVersReadWritePos or a lower group: the index
        /// of the first entry ranked above it, or 57 when there is none. If that first entry is
        /// EHPFieldRange, the result is 36, matching what SaveToXML writes for the same group.
        /// </summary>
        public int GetSetupLength(CSetup550Version.teReadWritePos eVersReadWritePos)
        {
            int param_names_length = m_CSetupParamNameProperties.GetLength(0);
            // Starts at the full length, so all 57 count when no entry is above the group.
            int to_return = param_names_length;

            for (int i = 0; i < param_names_length; i++)
            {
                if (m_CSetupParamNameProperties[i].VersionReadWritePos > eVersReadWritePos)
                {
                    // The first entry above the group ends the count, even if later entries would
                    // qualify again.
                    to_return = i;
                    break;
                }
            }
            return to_return;
        }

        //---------------------------------------------------
        public int AvgTime
        {
            // AvgTime and AveragingTime share m_nAveragingTime: setting AvgTime to 20 makes
            // AveragingTime return "20".
            set
            {
                m_nAveragingTime = value;
            }
            get
            {
                return m_nAveragingTime;
            }
        }

        /// <summary>
        /// Table entry 0, firmware name iAvrTimeX; the text form of m_nAveragingTime used by XML
        /// and SetValue.
        /// </summary>
        public string AveragingTime
        {
            set
            {
                // Int32.Parse throws ArgumentNullException on null, FormatException on empty or
                // non-numeric text, and OverflowException outside the int range. The field keeps
                // its old value in each case, and the other numeric string setters behave the
                // same.
                m_nAveragingTime = Int32.Parse(value);
            }
            get
            {
                return m_nAveragingTime.ToString();
            }
        }

        //---------------------------------------------------
        // enumeration
        public string FrequencyCorrection
        {
            set
            {
                m_strFreqCorr = value;
            }
            get
            {
                return m_strFreqCorr;
            }
        }

        //---------------------------------------------------
        public double Freq
        {
            set
            {
                m_dFrequency = value;
            }
            get
            {
                return m_dFrequency;
            }
        }

        public string Frequency
        {
            set
            {
                // Table entry 2, firmware name f64Freq, parsed with the invariant culture. So
                // "13.56" parses as 13.56 under any current culture. The default styles allow
                // group separators, so "13,56" parses as 1356.
                m_dFrequency =  Double.Parse(value, System.Globalization.NumberFormatInfo.InvariantInfo);
            }
            get
            {
                // Formatted with the invariant culture, so the saved text parses back in this
                // property's setter on any machine.
                return m_dFrequency.ToString(System.Globalization.NumberFormatInfo.InvariantInfo);
            }
        }

        //---------------------------------------------------
        public string ApplyStandard
        {
            // Text-only setting with firmware name eApplyStd; StandardSelected is the numeric
            // choice stored beside it.
            set
            {
                m_strApplyStandard = value;
            }
            get
            {
                return m_strApplyStandard;
            }
        }

        /// <summary>
        /// Typed view of the field behind StandardSelected, which the table maps to firmware name
        /// iStdID.
        /// </summary>
        public int StndSelected
        {
            set
            {
                m_nStandardSelected = value;
            }
            get
            {
                return m_nStandardSelected;
            }
        }

        public string StandardSelected
        {
            set
            {
                // "3" stores 3. Text such as "3.0" throws FormatException and leaves the previous
                // selection.
                m_nStandardSelected = Int32.Parse(value);
            }
            get
            {
                return m_nStandardSelected.ToString();
            }
        }

        //---------------------------------------------------
        public string AlarmFunction
        {
            // Text setting with firmware name eAlmFunc; no code here ties it to the alarm
            // thresholds below.
            set
            {
                m_strAlarmFunction = value;
            }
            get
            {
                return m_strAlarmFunction;
            }
        }
        //---------------------------------------------------
        public int AlarmThrNormal
        {
            // AlarmThrNormal and AlarmThresholdNormal are two views of m_nAlarmThrNormal. Only the
            // string one, firmware name iALiNormal, is in the table.
            set
            {
                m_nAlarmThrNormal = value;
            }
            get
            {
                return m_nAlarmThrNormal;
            }
        }
        //---------------------------------------------------
        public string AlarmThresholdNormal
        {
            set
            {
                m_nAlarmThrNormal = Int32.Parse(value);
            }
            get
            {
                return m_nAlarmThrNormal.ToString();
            }
        }


        //---------------------------------------------------
        public int AlarmThrShaped
        {
            // Same pairing for the shaped alarm threshold, with firmware name iALiShaped.
            set
            {
                m_nAlarmThrShaped = value;
            }
            get
            {
                return m_nAlarmThrShaped;
            }
        }

        public string AlarmThresholdShaped
        {
            set
            {
                m_nAlarmThrShaped = Int32.Parse(value);
            }
            get
            {
                return m_nAlarmThrShaped.ToString();
            }
        }

        //---------------------------------------------------
        public string AutoZeroInterval
        {
            // The settings from here to AudioIndicator are text, reached by firmware names
            // eAutoZIval, eAutoPwOff, eLCDBackLi and eAudiIndic.
            set
            {
                m_strAutoZeroInterval = value;
            }
            get
            {
                return m_strAutoZeroInterval;
            }
        }
        //---------------------------------------------------
        public string AutoPowerOff
        {
            set
            {
                m_strAutoPowerOff = value;
            }
            get
            {
                return m_strAutoPowerOff;
            }
        }
        //---------------------------------------------------
        public string AutoLightOff
        {
            set
            {
                m_strAutoLightOff = value;
            }
            get
            {
                return m_strAutoLightOff;
            }
        }
        //---------------------------------------------------
        public string AudioIndicator
        {
            set
            {
                m_strAudioIndicator = value;
            }
            get
            {
                return m_strAudioIndicator;
            }
        }
        //---------------------------------------------------
        public string SpatialAvgMode
        {
            set
            {
                m_strSpatialAvgMode = value;
            }
            get
            {
                return m_strSpatialAvgMode;
            }
        }
        //---------------------------------------------------
        public string CombiProbeUse
        {
            // CombiProbeUse, CombiProbeUnits and ResultsFormat are text settings with firmware
            // names eCmbPrbUse, eCmbPrbUni and eResFormat.
            set
            {
                m_strCombiProbeUse = value;
            }
            get
            {
                return m_strCombiProbeUse;
            }
        }
        //---------------------------------------------------
        public string CombiProbeUnits
        {
            set
            {
                m_strCombiProbeUnits = value;
            }
            get
            {
                return m_strCombiProbeUnits;
            }
        }
        //---------------------------------------------------
        public string ResultsFormat
        {
            set
            {
                m_strResultsFormat = value;
            }
            get
            {
                return m_strResultsFormat;
            }
        }
        //---------------------------------------------------
        public string CalDateCheck
        {
            // CalDateCheck and HistoryTimeScale are text, with firmware names eCalDatChk and
            // eHstTScale.
            set
            {
                m_strCalDateCheck = value;
            }
            get
            {
                return m_strCalDateCheck;
            }
        }
        //---------------------------------------------------
        public string HistoryTimeScale
        {
            set
            {
                m_strHistoryTimeScale = value;
            }
            get
            {
                return m_strHistoryTimeScale;
            }
        }
        //---------------------------------------------------
        public string TimerStart
        {
            // TimerStart and TimerDuration are kept as text here, not as times. They are passed on
            // exactly as received, under firmware names sTmrStart and sTmrDur.
            set
            {
                m_strTimerStart = value;
            }
            get
            {
                return m_strTimerStart;
            }
        }
        //---------------------------------------------------
        public string TimerDuration
        {
            set
            {
                m_strTimerDuration = value;
            }
            get
            {
                return m_strTimerDuration;
            }
        }
        //---------------------------------------------------
        public string TimerInterval
        {
            // TimerInterval is text too, with firmware name eTmrIntval.
            set
            {
                m_strTimerInterval = value;
            }
            get
            {
                return m_strTimerInterval;
            }
        }
        //---------------------------------------------------
        public string StoreCondition
        {
            // StoreCondition and StoringRange are text settings with firmware names eStoreCond and
            // eStoreRng.
            set
            {
                m_strStoreCondition = value;
            }
            get
            {
                return m_strStoreCondition;
            }
        }
        //---------------------------------------------------
        public string StoringRange
        {
            set
            {
                m_strStoringRange = value;
            }
            get
            {
                return m_strStoringRange;
            }
        }

        //---------------------------------------------------
        public int UpperThrNormal
        {
            // Typed view of the upper normal threshold; UpperThresholdNormal converts the same
            // field to and from text.
            set
            {
                m_nUpperThrNormal = value;
            }
            get
            {
                return m_nUpperThrNormal;
            }
        }

        public string UpperThresholdNormal
        {
            set
            {
                m_nUpperThrNormal = Int32.Parse(value);
            }
            get
            {
                return m_nUpperThrNormal.ToString();
            }
        }

        //---------------------------------------------------
        public int UpperThrShaped
        {
            set
            {
                m_nUpperThrShaped = value;
            }
            get
            {
                return m_nUpperThrShaped;
            }
        }

        public string UpperThresholdShaped
        {
            set
            {
                m_nUpperThrShaped = Int32.Parse(value);
            }
            get
            {
                return m_nUpperThrShaped.ToString();
            }
        }

        //---------------------------------------------------
        public int LowerThrNormal
        {
            // Lower thresholds follow the same int/string pairing, with firmware names iLoThrNorm
            // and iLoThrShpd.
            set
            {
                m_nLowerThrNormal = value;
            }
            get
            {
                return m_nLowerThrNormal;
            }
        }
        public string LowerThresholdNormal
        {
            set
            {
                m_nLowerThrNormal = Int32.Parse(value);
            }
            get
            {
                return m_nLowerThrNormal.ToString();
            }
        }

        //---------------------------------------------------
        public int LowerThrShaped
        {
            set
            {
                m_nLowerThrShaped = value;
            }
            get
            {
                return m_nLowerThrShaped;
            }
        }
        public string LowerThresholdShaped
        {
            set
            {
                m_nLowerThrShaped = Int32.Parse(value);
            }
            get
            {
                return m_nLowerThrShaped.ToString();
            }
        }

        //---------------------------------------------------
        public string VoiceRecorder
        {
            // VoiceRecorder, ExternalTrigger and GPSPositionUnit are text, with firmware names
            // eVoiceRecr, eExtTrigr and eGPSUnit.
            set
            {
                m_strVoiceRecorder = value;
            }
            get
            {
                return m_strVoiceRecorder;
            }
        }
        //---------------------------------------------------
        public string ExternalTrigger
        {
            set
            {
                m_strExternalTrigger = value;
            }
            get
            {
                return m_strExternalTrigger;
            }
        }
        //---------------------------------------------------
        public string GPSPositionUnit
        {
            set
            {
                m_strGPSPositionUnit = value;
            }
            get
            {
                return m_strGPSPositionUnit;
            }
        }

        //---------------------------------------------------
        public int AudioOPLevel
        {
            // Typed audio level; AudioOutputLevel, firmware name iAudioLevl, is the text form
            // stored in XML.
            set
            {
                m_nAudioOutputLevel = value;
            }
            get
            {
                return m_nAudioOutputLevel;
            }
        }

        public string AudioOutputLevel
        {
            set
            {
                m_nAudioOutputLevel = Int32.Parse(value);
            }
            get
            {
                return m_nAudioOutputLevel.ToString();
            }
        }
        //---------------------------------------------------
        public string TimeFormat
        {
            // The time and date formats are text, with firmware names eTimeFrmt and eDateFrmt.
            set
            {
                m_strTimeFormat = value;
            }
            get
            {
                return m_strTimeFormat;
            }
        }
        //---------------------------------------------------
        public string DateFormat
        {
            set
            {
                m_strDateFormat = value;
            }
            get
            {
                return m_strDateFormat;
            }
        }
        //---------------------------------------------------
        public string ResultType
        {
            // ResultType, Unit and Display are indices 33 to 35; Display is the last entry of the
            // general group.
            set
            {
                m_strResultType = value;
            }
            get
            {
                return m_strResultType;
            }
        }
        //---------------------------------------------------
        public string Unit
        {
            set
            {
                m_strUnit = value;
            }
            get
            {
                return m_strUnit;
            }
        }
        //---------------------------------------------------
        public string Display
        {
            set
            {
                m_strDisplay = value;
            }
            get
            {
                return m_strDisplay;
            }
        }

        //---------------------------------------------------
        public string SuLabel
        {
            // The label sits in the EHP group, so SaveToXML omits it when the requested group
            // ranks below that one. GetValue sends it quoted.
            set
            {
                m_strSuLabel = value;
            }
            get
            {
                return m_strSuLabel;
            }
        }

        //---------------------------------------------------
        public string EHPFieldRange
        {
            // First entry of the EHP group, index 36; saving for a group that ranks below it stops
            // just before this entry.
            set
            {
                m_strEHPFieldRange = value;
            }
            get
            {
                return m_strEHPFieldRange;
            }
        }

        //---------------------------------------------------
        public string EHPSpan
        {
            // EHP text settings through EHPMagneticFieldUnit occupy indices 37 to 40.
            set
            {
                m_strEHPSpan = value;
            }
            get
            {
                return m_strEHPSpan;
            }
        }
        //---------------------------------------------------
        public string EHPFreqMode
        {
            set
            {
                m_strEHPFreqMode = value;
            }
            get
            {
                return m_strEHPFreqMode;
            }
        }
        //---------------------------------------------------
        public string EHPResultType
        {
            set
            {
                m_strEHPResultType = value;
            }
            get
            {
                return m_strEHPResultType;
            }
        }
        //---------------------------------------------------
        public string EHPMagneticFieldUnit
        {
            set
            {
                m_strEHPMagneticFieldUnit = value;
            }
            get
            {
                return m_strEHPMagneticFieldUnit;
            }
        }
        //---------------------------------------------------
        public int EHPAvgSamples
        {
            // EHPAvgSamples is the typed view; the table and XML use EHPAverageSamples.
            set
            {
                m_nEHPAvgSamples = value;
            }
            get
            {
                return m_nEHPAvgSamples;
            }
        }

        public string EHPAverageSamples
        {
            set
            {
                m_nEHPAvgSamples = Int32.Parse(value);
            }
            get
            {
                return m_nEHPAvgSamples.ToString();
            }
        }
        //---------------------------------------------------
        public int EHPAlarmThresholdStandard
        {
            // The typed name lacks the Probe suffix, but the XML element and table entry use
            // EHPAlarmThresholdStandardProbe.
            set
            {
                m_nEHPAlarmThresholdStandard = value;
            }
            get
            {
                return m_nEHPAlarmThresholdStandard;
            }
        }

        public string EHPAlarmThresholdStandardProbe
        {
            set
            {
                m_nEHPAlarmThresholdStandard = Int32.Parse(value);
            }
            get
            {
                return m_nEHPAlarmThresholdStandard.ToString();
            }
        }

        //---------------------------------------------------
        public int EHPAlarmThresholdEField
        {
            // Same pairing with EHPAlarmThresholdEFieldProbe, firmware name iEhpALiE.
            set
            {
                m_nEHPAlarmThresholdEField = value;
            }
            get
            {
                return m_nEHPAlarmThresholdEField;
            }
        }

        public string EHPAlarmThresholdEFieldProbe
        {
            set
            {
                m_nEHPAlarmThresholdEField = Int32.Parse(value);
            }
            get
            {
                return m_nEHPAlarmThresholdEField.ToString();
            }
        }

        //---------------------------------------------------
        public int EHPAlarmThresholdHField
        {
            // Same pairing with EHPAlarmThresholdHFieldProbe, firmware name iEhpALiH.
            set
            {
                m_nEHPAlarmThresholdHField = value;
            }
            get
            {
                return m_nEHPAlarmThresholdHField;
            }
        }
        public string EHPAlarmThresholdHFieldProbe
        {
            set
            {
                m_nEHPAlarmThresholdHField = Int32.Parse(value);
            }
            get
            {
                return m_nEHPAlarmThresholdHField.ToString();
            }
        }

        //---------------------------------------------------
        public string EHPMeasurementView
        {
            // Reached by firmware name eEhpDisplay, at index 45.
            set
            {
                m_strEHPMeasurementView = value;
            }
            get
            {
                return m_strEHPMeasurementView;
            }
        }
        //---------------------------------------------------
        public int EHPStndSelected
        {
            // Typed view of the field behind EHPStandardSelected, firmware name iEhpStdID.
            set
            {
                m_nEHPStandardSelected = value;
            }
            get
            {
                return m_nEHPStandardSelected;
            }
        }

        public string EHPStandardSelected
        {
            set
            {
                m_nEHPStandardSelected = Int32.Parse(value);
            }
            get
            {
                return m_nEHPStandardSelected.ToString();
            }
        }

		//historyplot
		public int EHPWPStndSelected
		{
			// History-plot standard as a number; EHPWPStandardSelected is its text form, in the
			// EHP-50F group at index 48.
			set
			{
				m_nEHPWPStandardSelected = value;
			}
			get
			{
				return m_nEHPWPStandardSelected;
			}
		}

		public string EHPWPStandardSelected
		{
			set
			{
				m_nEHPWPStandardSelected = Int32.Parse(value);
			}
			get
			{
				return m_nEHPWPStandardSelected.ToString();
			}
		}

		public string EHPWPHistoryTime
		{
			set
			{
				// Index 49, the last entry of the EHP-50F group.
				m_strEHPWPHistoryTime = value;
			}
			get
			{
				return m_strEHPWPHistoryTime;
			}
		}





		//HP01Span: Property defenition
		public string HP01Span
		{
			// First HP-01 entry, index 50. The HP-01 group ends the table, so SaveToXML writes it
			// only if the requested group ranks at least as high as the HP-01 group.
			set
			{
				m_strHP01Span			= value;
			}
			get
			{
				return m_strHP01Span;
			}
		}

		//---------------------------------------------------
		public string HP01FieldType	
		{
			set
			{
				// In the table HP01FieldType comes before HP01FreqMode, at indices 51 and 52, the
				// reverse of the property order here. GetValue follows the table.
				m_strHP01FieldType		= value;
			}
			get
			{
				return m_strHP01FieldType;
			}
		}

		//---------------------------------------------------
		public string HP01FreqMode		
		{
			set
			{
				m_strHP01FreqMode		= value;
			}
			get
			{
				return m_strHP01FreqMode;
			}
		}

		//---------------------------------------------------
		public string HP01MagnUnit		
		{
			set
			{
				// Firmware name eHpMagUnit, index 53.
				m_strHP01MagnUnit		= value;
			}
			get
			{
				return m_strHP01MagnUnit;
			}
		}

		//---------------------------------------------------
		public string HP01ResultType	
		{
			set
			{
				// Firmware name eHpResType, index 54, the last HP-01 text setting.
				m_strHP01ResultType		= value;
			}
			get
			{
				return m_strHP01ResultType;
			}
		}


		//---------------------------------------------------
		//HP01AverageSamples: Property defenition
		public string HP01AverageSamples
		{
			set
			{
				// No typed property exists for this value, so code that needs the number must
				// parse this text. A non-numeric value throws FormatException.
				m_nHP01AvgSamples	= Int32.Parse(value);
			}
			get
			{
				return m_nHP01AvgSamples.ToString();
			}
		}

		//---------------------------------------------------
		//HP01AlarmThr: Property defenition
		public string HP01AlarmThr
		{
			set
			{
				// Last table entry, index 56, firmware name iHpALi; parsed like the other numeric
				// settings.
				m_nHP01AlarmThr	= Int32.Parse(value);
			}
			get
			{
				return m_nHP01AlarmThr.ToString();
			}
		}
    }//class 
}//namespace 
