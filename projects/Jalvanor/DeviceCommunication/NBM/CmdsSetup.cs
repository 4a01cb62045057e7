/*
 * Builds the text commands sent to an NBM device for reading and changing its setup, with one
 * class per command, each derived from CCommand. Each class supplies three things: the line to
 * transmit through TxString, the response group through CmdRespGroup, and a fresh response object
 * from GetNewResponse, which is given the command's ResponseHandler and the command itself.
 * Queries end their keyword with "?" and mostly take no argument. Setters keep their argument in a
 * private field filled through a write-only property, which must be set before TxString is read,
 * and they take a CErrorCodeResp. Doubles are formatted with the invariant culture. A few
 * auto-setting pairs use an EnumIntMode flag to switch between a textual and an integer form of
 * the same value.
 */
using System;

namespace Jalvanor.DeviceCommunication.NBM
{
	#region averaging time setting
	
	/// <summary>
	/// Gets the averaging time 
	/// </summary>
	public class CGetAveragingTimeCmd : CCommand
	{
		/// <summary>
		/// The query text is fixed, so an instance holds no state and can be sent again unchanged.
		/// </summary>
		public override String TxString
		{
			get { return "AVG_TIME?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The averaging time comes back as an integer, so a CIntegerResp is built for the reply,
		/// while the matching setter below only receives an error code.
		/// </summary>
		public override CResponse GetNewResponse() { return new CIntegerResp(ResponseHandler, this); }
	}

	/// <summary>
	/// Sets the averaging time
	/// </summary>
	public class CSetAveragingTimeCmd : CCommand
	{
		/// <summary>
		/// Holds the int default 0 until AveragingTime is assigned, so an instance sent without
		/// setting it transmits "AVG_TIME 0".
		/// </summary>
		private int m_nAvgTime;

		public override String TxString
		{
			get
			{
				// Plain int.ToString(), e.g. 16 gives "AVG_TIME 16".
				return "AVG_TIME " + m_nAvgTime.ToString();
			}
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() {return new CErrorCodeResp(ResponseHandler, this);}

		/// <summary>
		/// Write-only; the value is kept until the next assignment, so one instance can be reused
		/// for several sends with the same argument.
		/// </summary>
		public int AveragingTime
		{
			set { m_nAvgTime = value; }
		}
	}
	#endregion

	#region frequency correction setting
	/// <summary>
	/// Gets the frequency correction
	/// </summary>
	public class CGetFrequencyCorrectionCmd : CCommand
	{
		public override String TxString
		{
			get { return "FREQ_COR?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The frequency correction is read back as text, and the setter below sends text too, so
		/// values are passed through without any conversion on this side.
		/// </summary>
		public override CResponse GetNewResponse() { return new CStringResp(ResponseHandler, this); }
	}
	/// <summary>
	/// Sets the frequency correction
	/// </summary>
	public class CSetFrequencyCorrectionCmd : CCommand
	{
		/// <summary>
		/// Stays null until FrequencyCorrection is set; C# string concatenation treats null as
		/// empty, so an unset command goes out as "FREQ_COR " with nothing after the space.
		/// </summary>
		private string m_strFreqCorr = null;

		public override String TxString
		{
			// The stored string is appended exactly as given, with no quoting or checking.
			get { return "FREQ_COR " + m_strFreqCorr; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public string FrequencyCorrection
		{
			set { m_strFreqCorr = value; }
		}
	}
	#endregion

	#region frequency setting
	/// <summary>
	/// Gets the frequency
	/// </summary>
	public class CGetFrequencyCmd : CCommand
	{
		public override String TxString
		{
			get { return "FREQ?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The frequency reply is parsed as a double.
		/// </summary>
		public override CResponse GetNewResponse() { return new CDoubleResp(ResponseHandler, this); }
	}
	/// <summary>
	/// Sets the frequency
	/// </summary>
	public class CSetFrequencyCmd : CCommand
	{
		private double m_dFreq;

		public override String TxString
		{
			// Invariant formatting keeps a point as the decimal separator whatever the machine's
			// culture, e.g. 433.92 gives "FREQ 433.92" rather than "FREQ 433,92".
			get { return "FREQ " + m_dFreq.ToString(System.Globalization.NumberFormatInfo.InvariantInfo); }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() {return new CErrorCodeResp(ResponseHandler, this);}

		public double Frequency
		{
			set { m_dFreq = value; }
		}
	}
	#endregion

	#region apply standard setting
	/// <summary>
	/// Gets the apply standard setting
	/// </summary>
	public class CGetApplyStandardCmd : CCommand
	{
		public override String TxString
		{
			get { return "STND_APPLY?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// Read back as text; the setter sends the same kind of string.
		/// </summary>
		public override CResponse GetNewResponse() { return new CStringResp(ResponseHandler, this); }
	}
	/// <summary>
	/// Sets the apply standard setting
	/// </summary>
	public class CSetApplyStandardCmd : CCommand
	{
		private string m_strApplyStnd = null;

		public override String TxString
		{
			// Null is sent as an empty argument, as in the other string setters.
			get { return "STND_APPLY " + m_strApplyStnd; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public string ApplyStandard
		{
			set { m_strApplyStnd = value; }
		}
	}
	#endregion

	#region standard selection setting
	/// <summary>
	/// Gets the selected standard
	/// </summary>
	public class CGetStandardSelectedCmd : CCommand
	{
		public override String TxString
		{
			get { return "STND_SEL?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The reply goes to a dedicated CStandardSelectedResp rather than a plain integer parser,
		/// although the setter below sends only a bare index.
		/// </summary>
		public override CResponse GetNewResponse() { return new CStandardSelectedResp(ResponseHandler, this); }
	}
	/// <summary>
	/// Sets the selected standard
	/// </summary>
	public class CSetStandardSelectedCmd : CCommand
	{
		private int m_nIndex;

		public override String TxString
		{
			// e.g. Index 3 gives "STND_SEL 3"; an unset index sends 0.
			get { return "STND_SEL " + m_nIndex.ToString(); }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public int Index
		{
			set { m_nIndex = value; }
		}
	}
	#endregion

	#region standards handling
	/// <summary>
	/// Gets the standard descriptions
	/// </summary>
	public class CGetStandardDSCmd : CCommand
	{
		private int m_nIndex;

		public override String TxString
		{
			// Unlike the other queries here, this one carries an argument after the "?": the index
			// picks which standard to describe, e.g. 2 gives "STND_DS? 2".
			get { return "STND_DS? " + m_nIndex.ToString(); }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			// This is the only command in this file placed in the LONG_RESP group; its reply is
			// handled by CStandardResp.
			get { return teCmdRespGroup.LONG_RESP; }
		}
		public override CResponse GetNewResponse() { return new CStandardResp(ResponseHandler, this); }

		public int Index
		{
			set { m_nIndex = value; }
		}
	}

	public class CAddStandardDSCmd : CCommand
	{
		/// <summary>
		/// Must be assigned through Standard before TxString is read; while it is null,
		/// StandardToString throws a NullReferenceException at its first member access.
		/// </summary>
		private Jalvanor.Standard.NBM.CStandard m_Stnd = null;

		public override String TxString
		{
			get
			{
				// The argument list comes from StandardToString, which CSetUserStandardDSCmd
				// shares under its own keyword.
				return "STND_DS " + StandardToString();
			}
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }
		/// <summary>
		/// Builds a comma-separated list: the quoted name, the E start frequency, the E segment
		/// count, one frequency,value,steepness triple per E segment, then the same start, count
		/// and triples for H. This gives 6 + 3*(E+H) fields. Example: name N, E start 0.1, one E
		/// segment (1, 2, 3), H start 0.2 and no H segments give "\"N\",0.1,1,1,2,3,0.2,0". It is
		/// protected so the subclass can reuse it.
		/// </summary>
		protected String StandardToString()
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			// Only the name is wrapped in double quotes; every other field is a bare number.
			sb.Append("\"" + m_Stnd.StandardName + "\"");
			sb.Append(",");
			// Invariant formatting matters twice here because the comma is the field separator: in
			// a culture with a decimal comma, 0.5 would become "0,5" and split into two fields.
			sb.Append(m_Stnd.EStartFrequency.ToString(System.Globalization.NumberFormatInfo.InvariantInfo));
			sb.Append(",");
			// The count is written before the segments, and the loop below runs on the same
			// property, so the number of triples that follow matches the count sent.
			sb.Append(m_Stnd.EFieldSegmentsCount.ToString());
			Jalvanor.Standard.NBM.CStandardSegment seg;
			// With zero E segments the count "0" is followed directly by the H start frequency.
			for(int nEIdx = 0; nEIdx < m_Stnd.EFieldSegmentsCount; nEIdx++)
			{
				// One segment is fetched per index from 0 up to the count minus one; each triple
				// is preceded by its own comma, so no separator trails at the end.
				seg = m_Stnd.GetEFieldSegment(nEIdx);
				sb.Append(",");
				sb.Append(seg.Frequency.ToString(System.Globalization.NumberFormatInfo.InvariantInfo));
				sb.Append(",");
				sb.Append(seg.Value.ToString(System.Globalization.NumberFormatInfo.InvariantInfo));
				sb.Append(",");
				sb.Append(seg.Steepness.ToString(System.Globalization.NumberFormatInfo.InvariantInfo));
			}
			sb.Append(",");
			// The H part follows the E part with no marker other than the separating comma, so its
			// position is known only from the E count.
			sb.Append(m_Stnd.HStartFrequency.ToString(System.Globalization.NumberFormatInfo.InvariantInfo));
			sb.Append(",");
			sb.Append(m_Stnd.HFieldSegmentsCount.ToString());
			// Mirrors the E loop, using the H count and GetHFieldSegment.
			for(int nHIdx = 0; nHIdx < m_Stnd.HFieldSegmentsCount; nHIdx++)
			{
				seg = m_Stnd.GetHFieldSegment(nHIdx);
				sb.Append(",");
				sb.Append(seg.Frequency.ToString(System.Globalization.NumberFormatInfo.InvariantInfo));
				sb.Append(",");
				sb.Append(seg.Value.ToString(System.Globalization.NumberFormatInfo.InvariantInfo));
				sb.Append(",");
				sb.Append(seg.Steepness.ToString(System.Globalization.NumberFormatInfo.InvariantInfo));
			}
			// The result has no trailing comma and no line ending; TxString adds only the keyword
			// and a space in front.
			return sb.ToString();
		}

		public Jalvanor.Standard.NBM.CStandard Standard
		{
			set { m_Stnd = value; }
		}
	}
	public class CSetUserStandardDSCmd : CAddStandardDSCmd
	{
		/// <summary>
		/// Overrides only the keyword. The Standard property, the NORMAL_RESP group and the
		/// CErrorCodeResp reply are inherited from CAddStandardDSCmd.
		/// </summary>
		public override String TxString
		{
			get
			{
				// With the example standard above this gives "STND_DS_USER
				// \"N\",0.1,1,1,2,3,0.2,0".
				return "STND_DS_USER " + StandardToString();
			}
		}
	}

	#endregion

	#region alarm setting
	/// <summary>
	/// Gets the alarm setting
	/// </summary>
	public class CGetAlarmCmd : CCommand
	{
		public override String TxString
		{
			get { return "ALARM?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The alarm setting is read back as text.
		/// </summary>
		public override CResponse GetNewResponse() { return new CStringResp(ResponseHandler, this); }
	}
	/// <summary>
	/// Sets the alarm setting
	/// </summary>
	public class CSetAlarmCmd : CCommand
	{
		private string m_strAlarm = null;

		public override String TxString
		{
			// The alarm function string is sent verbatim; if it is unset, only the keyword and a
			// space go out.
			get { return "ALARM " + m_strAlarm; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public string AlarmFunction
		{
			set { m_strAlarm = value; }
		}
	}
	#endregion
	#region alarm thresholds
	/// <summary>
	/// Gets the normal alarm % threshold
	/// </summary>
	public class CGetAlarmThrNormalCmd : CCommand
	{
		public override String TxString
		{
			get { return "ALARM_THR_N?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The percentage threshold is parsed as an integer.
		/// </summary>
		public override CResponse GetNewResponse() { return new CIntegerResp(ResponseHandler, this); }
	}
	/// <summary>
	/// Sets the normal alarm % threshold
	/// </summary>
	public class CSetAlarmThrNormalCmd : CCommand
	{
		private int m_nAlarmThr;

		public override String TxString
		{
			// e.g. 80 gives "ALARM_THR_N 80"; no range is enforced here, so any int, including a
			// negative one, is sent as digits.
			get { return "ALARM_THR_N " + m_nAlarmThr.ToString(); }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public int AlarmThreshold
		{
			set { m_nAlarmThr = value; }
		}
	}
	/// <summary>
	/// Gets the shaped alarm % threshold
	/// </summary>
	public class CGetAlarmThrShapedCmd : CCommand
	{
		public override String TxString
		{
			get { return "ALARM_THR_S?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// Same shape as the normal-threshold query; only the keyword differs.
		/// </summary>
		public override CResponse GetNewResponse() { return new CIntegerResp(ResponseHandler, this); }
	}
	/// <summary>
	/// Sets the shaped alarm % threshold
	/// </summary>
	public class CSetAlarmThrShapedCmd : CCommand
	{
		private int m_nAlarmThr;

		public override String TxString
		{
			// e.g. 50 gives "ALARM_THR_S 50"; this field is separate from the normal threshold's.
			get { return "ALARM_THR_S " + m_nAlarmThr.ToString(); }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public int AlarmThreshold
		{
			set { m_nAlarmThr = value; }
		}
	}
	#endregion

	#region auto zero setting
	/// <summary>
	/// Gets the auto zero interval
	/// </summary>
	public class CGetAutoZeroIntervalCmd : CCommand
	{
		/// <summary>
		/// Defaults to false, so the reply goes to a CStringResp unless EnumIntMode is set.
		/// </summary>
		private bool m_fEnumIntMode;

		public override String TxString
		{
			get { return "AUTO_ZERO?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The reply parser is chosen when this runs, so EnumIntMode must be set beforehand. The
		/// flag belongs to this instance only and is not shared with the setter's flag.
		/// </summary>
		public override CResponse GetNewResponse()
		{
			if(m_fEnumIntMode)
			{
				return new CEnumIntResp(ResponseHandler, this);
			}
			else
			{
				return new CStringResp(ResponseHandler, this);
			}
		}
		public bool EnumIntMode
		{
			set { m_fEnumIntMode = value; }
		}
	}
	/// <summary>
	/// Sets the auto zero interval
	/// </summary>
	public class CSetAutoZeroIntervalCmd : CCommand
	{
		/// <summary>
		/// Chooses which of the two stored values TxString uses; the other one is ignored.
		/// </summary>
		private bool m_fEnumIntMode = false;
		private int m_nInterval;
		private string m_strInterval = null;

		public override String TxString
		{
			get 
			{
				string strRet = "AUTO_ZERO ";
				if(m_fEnumIntMode)
				{
					// In integer mode -1 stands for the keyword OFF: -1 gives "AUTO_ZERO OFF" and
					// 10 gives "AUTO_ZERO 10"; any other negative number is sent as digits.
					if(-1 == m_nInterval)
					{
						strRet += "OFF";
					}
					else
					{
						strRet += m_nInterval.ToString();
					}
				}
				else
				{
					// In string mode AutoZeroInterval is appended as given, and null becomes an
					// empty argument.
					strRet += m_strInterval;
				}
				return strRet; 
			}
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }
		public bool EnumIntMode
		{
			set { m_fEnumIntMode = value; }
		}
		/// <summary>
		/// Integer form, read only when EnumIntMode is true.
		/// </summary>
		public int nAutoZeroInterval
		{
			set { m_nInterval = value; }
		}
		/// <summary>
		/// Textual form, read only when EnumIntMode is false.
		/// </summary>
		public string AutoZeroInterval
		{
			set { m_strInterval = value; }
		}
	}
	#endregion

	#region auto power off setting
	/// <summary>
	/// Gets the auto power off setting
	/// </summary>
	public class CGetAutoPowerOffCmd : CCommand
	{
		private bool m_fEnumIntMode;

		public override String TxString
		{
			get { return "AUTO_POWER?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// Chooses the parser the same way as the auto zero query: CEnumIntResp when the flag is
		/// set, CStringResp otherwise.
		/// </summary>
		public override CResponse GetNewResponse()
		{
			if(m_fEnumIntMode)
			{
				return new CEnumIntResp(ResponseHandler, this);
			}
			else
			{
				return new CStringResp(ResponseHandler, this);
			}
		}
		public bool EnumIntMode
		{
			set { m_fEnumIntMode = value; }
		}
	}
	/// <summary>
	/// Sets the auto power off setting
	/// </summary>
	public class CSetAutoPowerOffCmd : CCommand
	{
		/// <summary>
		/// Not initialised explicitly, but a bool field defaults to false, so the string form is
		/// used unless EnumIntMode is set.
		/// </summary>
		private bool m_fEnumIntMode;
		private int m_nAutoPowerOff;
		private string m_strAutoPowerOff = null;

		public override String TxString
		{
			get 
			{
				string strRet = "AUTO_POWER ";
				if(m_fEnumIntMode)
				{
					// Same -1 rule as auto zero: -1 gives "AUTO_POWER OFF" and 5 gives "AUTO_POWER
					// 5".
					if(-1 == m_nAutoPowerOff)
					{
						strRet += "OFF";
					}
					else
					{
						strRet += m_nAutoPowerOff.ToString();
					}
				}
				else
				{
					// String mode appends AutoPowerOff unchanged.
					strRet += m_strAutoPowerOff;
				}
				return strRet; 
			}
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }
		public bool EnumIntMode
		{
			set { m_fEnumIntMode = value; }
		}
		public int nAutoPowerOff
		{
			set { m_nAutoPowerOff = value; }
		}
		public string AutoPowerOff
		{
			set { m_strAutoPowerOff = value; }
		}
	}
	#endregion

	#region auto light setting
	/// <summary>
	/// Gets the auto light setting
	/// </summary>
	public class CGetAutoLightCmd : CCommand
	{
		private bool m_fEnumIntMode;

		public override String TxString
		{
			get { return "AUTO_LIGHT?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse()
		{
			// Same flag-driven choice of reply parser as the other auto queries.
			if(m_fEnumIntMode)
			{
				return new CEnumIntResp(ResponseHandler, this);
			}
			else
			{
				return new CStringResp(ResponseHandler, this);
			}
		}
		public bool EnumIntMode
		{
			set { m_fEnumIntMode = value; }
		}
	}
	/// <summary>
	/// Sets the auto light setting
	/// </summary>
	public class CSetAutoLightCmd : CCommand
	{
		private bool m_fEnumIntMode;
		private int m_nAutoLight;
		private string m_strAutoLight = null;

		public override String TxString
		{
			get 
			{
				string strRet = "AUTO_LIGHT ";
				if(m_fEnumIntMode)
				{
					// Integer mode has two special values here instead of one: -1 maps to OFF and
					// int.MaxValue maps to PERMANENT. Any other value, e.g. 20, gives "AUTO_LIGHT
					// 20".
					switch(m_nAutoLight)
					{
						case -1:
							strRet += "OFF";
							break;
						// Because int.MaxValue is reserved as a marker, 2147483647 can never be
						// sent as a number by this command.
						case int.MaxValue:
							strRet += "PERMANENT";
							break;
						default:
							strRet += m_nAutoLight.ToString();
							break;
					}
				}
				else
				{
					// String mode sends AutoLight verbatim, so OFF or PERMANENT must be spelled
					// out by the caller.
					strRet += m_strAutoLight;
				}
				return strRet; 
			}
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }
		public bool EnumIntMode
		{
			set { m_fEnumIntMode = value; }
		}
		public int nAutoLight
		{
			set { m_nAutoLight = value; }
		}
		public string AutoLight
		{
			set { m_strAutoLight = value; }
		}
	}
	#endregion

	#region audio indicator setting
	/// <summary>
	/// Gets the audio indicator setting
	/// </summary>
	public class CGetAudioIndicatorCmd : CCommand
	{
		public override String TxString
		{
			get { return "AUDIO_INDICATOR?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The audio indicator setting is read back as text.
		/// </summary>
		public override CResponse GetNewResponse() { return new CStringResp(ResponseHandler, this); }
	}
	/// <summary>
	/// Sets the audio indicator setting
	/// </summary>
	public class CSetAudioIndicatorCmd : CCommand
	{
		private string m_strIndicator = null;

		public override String TxString
		{
			// The indicator string is appended unchanged.
			get { return "AUDIO_INDICATOR " + m_strIndicator; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public string AudioIndicator
		{
			set { m_strIndicator = value; }
		}
	}
	#endregion

	#region spatial averaging mode setting
	/// <summary>
	/// Gets the spatial averaging mode setting
	/// </summary>
	public class CGetSpatialAvgModeCmd : CCommand
	{
		public override String TxString
		{
			get { return "SPATIAL_MODE?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The spatial averaging mode is read back as text.
		/// </summary>
		public override CResponse GetNewResponse() { return new CStringResp(ResponseHandler, this); }
	}
	/// <summary>
	/// Sets the spatial averaging mode setting
	/// </summary>
	public class CSetSpatialAvgModeCmd : CCommand
	{
		private string m_strMode = null;

		public override String TxString
		{
			// The mode string is sent as given; null gives an empty argument.
			get { return "SPATIAL_MODE " + m_strMode; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public string SpatialAvgMode
		{
			set { m_strMode = value; }
		}
	}
	#endregion
	#region combi probe usage setting
	/// <summary>
	/// Gets the usage for combi probe setting
	/// </summary>
	public class CGetCombiProbeUseCmd : CCommand
	{
		public override String TxString
		{
			get { return "EH_PROBE_USE?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The combi probe usage is read back as text.
		/// </summary>
		public override CResponse GetNewResponse() { return new CStringResp(ResponseHandler, this); }
	}
	/// <summary>
	/// Sets the usage for combi probe setting
	/// </summary>
	public class CSetCombiProbeUseCmd : CCommand
	{
		private string m_strCombiProbeUse = null;

		public override String TxString
		{
			// The usage string is appended verbatim.
			get { return "EH_PROBE_USE " + m_strCombiProbeUse; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public string CombiProbeUse
		{
			set { m_strCombiProbeUse = value; }
		}
	}
	#endregion
	#region combi probe measurement setting
	/// <summary>
	/// Gets the measurement for combi probe setting
	/// </summary>
	public class CGetCombiProbeUnitsCmd : CCommand
	{
		public override String TxString
		{
			get { return "EH_PROBE_UNITS?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The combi probe units are read back as text.
		/// </summary>
		public override CResponse GetNewResponse() { return new CStringResp(ResponseHandler, this); }
	}
	/// <summary>
	/// Sets the measurement for combi probe setting
	/// </summary>
	public class CSetCombiProbeUnitsCmd : CCommand
	{
		private string m_strUnits = null;

		public override String TxString
		{
			// The units string is sent unchanged.
			get { return "EH_PROBE_UNITS " + m_strUnits; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public string CombiProbeUnits
		{
			set { m_strUnits = value; }
		}
	}
	#endregion
	#region results format setting
	/// <summary>
	/// Gets the format of results setting
	/// </summary>
	public class CGetResultsFormatCmd : CCommand
	{
		public override String TxString
		{
			get { return "RESULT_FORMAT?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The results format is read back as text.
		/// </summary>
		public override CResponse GetNewResponse() { return new CStringResp(ResponseHandler, this); }
	}
	/// <summary>
	/// Sets the format of results setting
	/// </summary>
	public class CSetResultsFormatCmd : CCommand
	{
		private string m_strFormat = null;

		public override String TxString
		{
			// The format string is appended as given.
			get { return "RESULT_FORMAT " + m_strFormat; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public string ResultsFormat
		{
			set { m_strFormat = value; }
		}
	}
	#endregion
	#region cal date check setting
	/// <summary>
	/// Gets the calibration date check setting
	/// </summary>
	public class CGetCalDateCheckCmd : CCommand
	{
		public override String TxString
		{
			get { return "CAL_DATE_CHECK?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The calibration date check setting is read back as text.
		/// </summary>
		public override CResponse GetNewResponse() { return new CStringResp(ResponseHandler, this); }
	}
	/// <summary>
	/// Sets the calibration date check setting
	/// </summary>
	public class CSetCalDateCheckCmd : CCommand
	{
		private string m_strCalDateCheck = null;

		public override String TxString
		{
			// The check setting is sent verbatim.
			get { return "CAL_DATE_CHECK " + m_strCalDateCheck; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public string CalDateCheck
		{
			set { m_strCalDateCheck = value; }
		}
	}
	#endregion

	#region history time scale setting
	/// <summary>
	/// Gets the time scale for history mode setting
	/// </summary>
	public class CGetHistoryTimeScaleCmd : CCommand
	{
		public override String TxString
		{
			get { return "HISTORY_TIME?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The history time scale is read back as text.
		/// </summary>
		public override CResponse GetNewResponse() { return new CStringResp(ResponseHandler, this); }
	}
	/// <summary>
	/// Sets the time scale for history mode setting
	/// </summary>
	public class CSetHistoryTimeScaleCmd : CCommand
	{
		private string m_strTimeScale = null;

		public override String TxString
		{
			// The time scale string is appended unchanged.
			get { return "HISTORY_TIME " + m_strTimeScale; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public string HistoryTimeScale
		{
			set { m_strTimeScale = value; }
		}
	}
	#endregion
	#region timer setting
		#region timer start setting
		/// <summary>
		/// Gets the timer start setting
		/// </summary>
	public class CGetTimerStartCmd : CCommand
	{
		public override String TxString
		{
			get { return "TIMER_START?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The timer start is read back as text, not parsed into a date or time here.
		/// </summary>
		public override CResponse GetNewResponse() { return new CStringResp(ResponseHandler, this); }
	}
		/// <summary>
		/// Sets the timer start setting
		/// </summary>
	public class CSetTimerStartCmd : CCommand
	{
		private string m_strTimerStart = null;

		public override String TxString
		{
			// No date or time formatting happens on this side, so TimerStart must already hold the
			// text the device accepts.
			get { return "TIMER_START " + m_strTimerStart; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public string TimerStart
		{
			set { m_strTimerStart = value; }
		}
	}
		#endregion

		#region timer duration setting
		/// <summary>
		/// Gets the timer duration setting
		/// </summary>
	public class CGetTimerDurationCmd : CCommand
	{
		public override String TxString
		{
			get { return "TIMER_DUR?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The duration comes back as a string.
		/// </summary>
		public override CResponse GetNewResponse() { return new CStringResp(ResponseHandler, this); }
	}
		/// <summary>
		/// Sets the timer duration setting
		/// </summary>
	public class CSetTimerDurationCmd : CCommand
	{
		private string m_strTimerDuration = null;

		public override String TxString
		{
			// The duration text is sent as given.
			get { return "TIMER_DUR " + m_strTimerDuration; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public string TimerDuration
		{
			set { m_strTimerDuration = value; }
		}
	}
		#endregion

		#region timer interval setting
		/// <summary>
		/// Gets the timer interval setting
		/// </summary>
	public class CGetTimerIntervalCmd : CCommand
	{
		public override String TxString
		{
			get { return "TIMER_INT?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The interval is read back as text.
		/// </summary>
		public override CResponse GetNewResponse() { return new CStringResp(ResponseHandler, this); }
	}
		/// <summary>
		/// Sets the timer interval setting
		/// </summary>
	public class CSetTimerIntervalCmd : CCommand
	{
		private string m_strTimerInterval = null;

		public override String TxString
		{
			// The interval string is appended unchanged.
			get { return "TIMER_INT " + m_strTimerInterval; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public string TimerInterval
		{
			set { m_strTimerInterval = value; }
		}
	}
		#endregion
	#endregion

	#region monitoring data storage setting
		#region storage condition setting
		/// <summary>
		/// Gets the monitoring data storage condition setting
		/// </summary>
	public class CGetCSStoreConditionCmd : CCommand
	{
		public override String TxString
		{
			get { return "CS_COND?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The storage condition is read back as text.
		/// </summary>
		public override CResponse GetNewResponse() { return new CStringResp(ResponseHandler, this); }
	}
		/// <summary>
		/// Sets the monitoring data storage condition setting
		/// </summary>
	public class CSetCSStoreConditionCmd : CCommand
	{
		private string m_strCondition = null;

		public override String TxString
		{
			// The condition string is sent verbatim.
			get { return "CS_COND " + m_strCondition; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public string StoreCondition
		{
			set { m_strCondition = value; }
		}
	}
		#endregion

		#region storage mode setting
		/// <summary>
		/// Gets the monitoring data storage mode setting
		/// </summary>
	public class CGetCSStoreModeCmd : CCommand
	{
		public override String TxString
		{
			get { return "CS_MODE?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The storage mode is read back as text.
		/// </summary>
		public override CResponse GetNewResponse() { return new CStringResp(ResponseHandler, this); }
	}
		/// <summary>
		/// Sets the monitoring data storage mode setting
		/// </summary>
	public class CSetCSStoreModeCmd : CCommand
	{
		private string m_strMode = null;

		public override String TxString
		{
			// The mode string is appended as given.
			get { return "CS_MODE " + m_strMode; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public string StoreMode
		{
			set { m_strMode = value; }
		}
	}
		#endregion
	#endregion
	#region ConditionStore thresholds
		#region ConditionStore normal upper threshold
		/// <summary>
		/// Gets the normal ConditionStore mode upper threshold
		/// </summary>
	public class CGetCSUpperThrNormalCmd : CCommand
	{
		public override String TxString
		{
			get { return "CS_THR_UP_N?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The storage thresholds are integers, parsed like the alarm thresholds.
		/// </summary>
		public override CResponse GetNewResponse() { return new CIntegerResp(ResponseHandler, this); }
	}
		/// <summary>
		/// Sets the normal ConditionStore mode upper threshold
		/// </summary>
	public class CSetCSUpperThrNormalCmd : CCommand
	{
		private int m_nThr;

		public override String TxString
		{
			// e.g. 90 gives "CS_THR_UP_N 90"; nothing here checks it against the lower threshold.
			get { return "CS_THR_UP_N " + m_nThr.ToString(); }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public int UpperThreshold
		{
			set { m_nThr = value; }
		}
	}
		#endregion

		#region ConditionStore normal lower threshold
		/// <summary>
		/// Gets the normal ConditionStore mode lower threshold
		/// </summary>
	public class CGetCSLowerThrNormalCmd : CCommand
	{
		public override String TxString
		{
			get { return "CS_THR_LOW_N?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The lower threshold is parsed as an integer.
		/// </summary>
		public override CResponse GetNewResponse() { return new CIntegerResp(ResponseHandler, this); }
	}
		/// <summary>
		/// Sets the normal ConditionStore mode lower threshold
		/// </summary>
	public class CSetCSLowerThrNormalCmd : CCommand
	{
		private int m_nThr;

		public override String TxString
		{
			// e.g. 10 gives "CS_THR_LOW_N 10"; it is kept separately from the upper threshold's
			// field.
			get { return "CS_THR_LOW_N " + m_nThr.ToString(); }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		public override CResponse GetNewResponse() { return new CErrorCodeResp(ResponseHandler, this); }

		public int LowerThreshold
		{
			set { m_nThr = value; }
		}
	}
		#endregion

		#region ConditionStore shaped upper threshold
		/// <summary>
		/// Gets the shaped ConditionStore mode upper threshold
		/// </summary>
	public class CGetCSUpperThrShapedCmd : CCommand
	{
		public override String TxString
		{
			get { return "CS_THR_UP_S?"; }
		}
		public override teCmdRespGroup CmdRespGroup
		{
			get { return teCmdRespGroup.NORMAL_RESP; }
		}
		/// <summary>
		/// The shaped upper threshold is also read back as an integer, the same way as the normal
		/// variants.
		/// </summary>
		public override CResponse GetNewResponse() { return new CIntegerResp(ResponseHandler, this); }
	}
		#endregion
	#endregion
}
