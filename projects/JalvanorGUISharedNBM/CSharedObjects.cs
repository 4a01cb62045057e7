using System;
using System.Drawing.Printing;
using System.Globalization;
using System.IO;
using Microsoft.Win32;
using Jalvanor.Constants.NBM;
using Jalvanor.DatasetArchive.NBM;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.Standard.NBM;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// State shared by all parts of the program (connection, archive, connected device and probe,
	/// standards, formats) and the conversions and value-to-string rules of tables, charts,
	/// reports and exports.
	/// </summary>
	public static class CSharedObjects
	{
		#region Delegates

		public delegate string TriadValueToStringDelegate( double Value, teNBM Unit, teNBM ResultsFormat, teNBM Mode );
		public delegate string PercentValueToStringDelegate( double Value );
		public delegate string FreqToVariableTriadStringEHPDelegate( teNBM Span, double Frequency );

		/// <summary>
		/// The formatters of the value tables. Exports replace them by the ...Export... methods
		/// (plain numbers) and restore them afterwards.
		/// </summary>
		public static TriadValueToStringDelegate TriadValueToString = TriadValueNormalToString;
		public static PercentValueToStringDelegate PercentValueToString = PercentValueNormalToString;
		public static FreqToVariableTriadStringEHPDelegate FreqToVariableTriadStringEHP = FreqToVariableTriadStringNormalEHP;

		#endregion

		#region Events

		public static event DateFormatChangedDelegate DateFormatChanged;
		public static event TimeFormatChangedDelegate TimeFormatChanged;
		public static event GPSFormatChangedDelegate GPSFormatChanged;
		public static event GPSHeightChangedDelegate GPSHeightChanged;
		public static event PenSettingsChangedDelegate PenSettingsChanged;
		public static event UserStandardsChangedDelegate UserStandardsChanged;
		public static event MainFormInitialCmdsFinishedDelegate MainFormInitialCmdsFinished;
		public static event CommSequenceStartingDelegate CommSequenceStarting;
		public static event CommSequenceEndedDelegate CommSequenceEnded;
		public static event StatusLineMessageDelegate StatusLineMessageChanged;
		public static event StatusLineProgressMarqueeModeDelegate StatusLineProgressMarqueeModeChanged;
		public static event DatasetArchiveInUseDelegate DatasetArchiveInUseChanged;

		public static void OnDateFormatChanged( EventArgs e )
		{
			if ( DateFormatChanged != null ) DateFormatChanged( e );
		}

		public static void OnTimeFormatChanged( EventArgs e )
		{
			if ( TimeFormatChanged != null ) TimeFormatChanged( e );
		}

		public static void OnGPSFormatChanged( EventArgs e )
		{
			if ( GPSFormatChanged != null ) GPSFormatChanged( e );
		}

		public static void OnGPSHeightChanged( EventArgs e )
		{
			if ( GPSHeightChanged != null ) GPSHeightChanged( e );
		}

		/// <summary>The main window raises it when the commands after connecting are answered.</summary>
		public static void OnMainFormInitialCmdsFinished( EventArgs e )
		{
			if ( MainFormInitialCmdsFinished != null ) MainFormInitialCmdsFinished( e );
		}

		public static void OnCommSequenceStarting()
		{
			m_fCommSequenceStarted = true;
			if ( CommSequenceStarting != null ) CommSequenceStarting( EventArgs.Empty );
		}

		public static void OnCommSequenceEnded()
		{
			m_fCommSequenceStarted = false;
			if ( CommSequenceEnded != null ) CommSequenceEnded( EventArgs.Empty );
		}

		#endregion

		#region State

		public const string FallBackLanguage = "English";
		public const string AutoScanString = "Auto Scan";

		public static readonly CCommunicationManager CommManager = new CCommunicationManager();
		public static readonly CFileDatasetArchive DatasetArchive = new CFileDatasetArchive();
		public static readonly string TempSoundPath = Path.Combine( Path.GetTempPath(), "NBM-TS_VoiceComment.wav" );

		public static Version AppVersion = new Version( 0, 0, 0, 0 );
		public static string AppVersionExt = String.Empty;
		public static string[] AvailableLanguages = new string[] { FallBackLanguage };

		public static CStandard[] SafetyStandards;
		public static byte[] SafetyStandardsMD5;
		public static string SafetyStandardsPath = Path.Combine( AppDomain.CurrentDomain.BaseDirectory, "SafetyStandards.nbs" );

		public static Version ConnectedDeviceFWVersion = new Version( 0, 0, 0 );
		public static Version ConnectedDeviceFWUpdaterVersion = new Version( 0, 0, 0 );
		public static string ConnectedDeviceProductName = String.Empty;
		public static string ConnectedDeviceSerialNumber = String.Empty;
		public static DateTime ConnectedDeviceCalibrationDate;
		public static DateTime ConnectedDeviceCalDueDate;
		public static string[] ConnectedDeviceOptions = new string[0];
		public static int BatteryCap;

		public static string ConnectedProbeProductName = "---";
		public static string ConnectedProbeSerialNumber = String.Empty;
		public static DateTime ConnectedProbeCalibrationDate;
		public static DateTime ConnectedProbeCalDueDate;
		public static teNBM ConnectedProbeFieldType;
		public static float ConnectedProbeLowerFreqLimitA;
		public static float ConnectedProbeUpperFreqLimitA;
		public static float ConnectedProbeLowerFreqLimitB;
		public static float ConnectedProbeUpperFreqLimitB;
		public static teNBM ConnectedProbeShaped;
		public static string ConnectedProbeStandardName = String.Empty;

		/// <summary>Decimal separator etc. of all value strings; exports swap it for their own.</summary>
		public static NumberFormatInfo NumberFormatInfo = (NumberFormatInfo)CultureInfo.InvariantCulture.NumberFormat.Clone();

		private static bool m_fCommSequenceStarted;
		private static bool m_fDatasetArchiveInUse;
		private static string m_strStatusLineMessage = String.Empty;
		private static bool m_fStatusLineProgressMarqueeMode;
		private static CStandard[] m_aUserStandards;
		private static PrinterSettings m_PrinterSettings;

		public static DateTimeFormatInfo DateTimeFormatInfo
		{
			get { return CultureInfo.InvariantCulture.DateTimeFormat; }
		}

		public static PrinterSettings PrinterSettings
		{
			get
			{
				if ( m_PrinterSettings == null ) m_PrinterSettings = new PrinterSettings();
				return m_PrinterSettings;
			}
		}

		public static bool ConnectedDeviceIs510
		{
			get { return ConnectedDeviceProductName.Contains( "510" ); }
		}

		public static bool ConnectedDeviceIs520
		{
			get { return ConnectedDeviceProductName.Contains( "520" ); }
		}

		public static bool ConnectedDeviceIs550
		{
			get { return ConnectedDeviceProductName.Contains( "550" ); }
		}

		/// <summary>True between OnCommSequenceStarting and OnCommSequenceEnded.</summary>
		public static bool CommSequenceStarted
		{
			get { return m_fCommSequenceStarted; }
		}

		/// <summary>Set while a timer recording writes into the archive.</summary>
		public static bool DatasetArchiveInUse
		{
			get { return m_fDatasetArchiveInUse; }
			set
			{
				m_fDatasetArchiveInUse = value;
				if ( DatasetArchiveInUseChanged != null ) DatasetArchiveInUseChanged( value );
			}
		}

		public static string StatusLineMessage
		{
			get { return m_strStatusLineMessage; }
			set
			{
				m_strStatusLineMessage = value;
				if ( StatusLineMessageChanged != null ) StatusLineMessageChanged( value );
			}
		}

		public static bool StatusLineProgressMarqueeMode
		{
			get { return m_fStatusLineProgressMarqueeMode; }
			set
			{
				m_fStatusLineProgressMarqueeMode = value;
				if ( StatusLineProgressMarqueeModeChanged != null ) StatusLineProgressMarqueeModeChanged( value );
			}
		}

		public static CStandard[] UserStandards
		{
			get { return m_aUserStandards; }
			set
			{
				m_aUserStandards = value;
				if ( UserStandardsChanged != null ) UserStandardsChanged( EventArgs.Empty );
			}
		}

		public static bool IsWordAvailable
		{
			get { return IsClassRegistered( "Word.Application" ); }
		}

		public static bool IsExcelAvailable
		{
			get { return IsClassRegistered( "Excel.Application" ); }
		}

		private static bool IsClassRegistered( string ProgId )
		{
			try
			{
				using ( RegistryKey key = Registry.ClassesRoot.OpenSubKey( ProgId + "\\CurVer" ) )
				{ return key != null; }
			}
			catch
			{ return false; }
		}

		#endregion

		#region Units and conversions

		// Free-space impedance and magnetic constant: plane-wave relations S = E²/Z0, H = E/Z0, B = µ0·H
		private const double m_dZ0 = 377.0;
		private const double m_dMu0 = 4.0e-7 * Math.PI;

		// Unit table: text, quantity, factor to the quantity's SI unit, own SI prefix of the text
		private static readonly string[] m_astrUnitTexts = { "V/m", "kV/m", "A/m", "mA/m", "µA/m", "W/m²", "mW/cm²", "T", "mT", "µT", "nT", "G", "mG", "kG", "V²/m²", "A²/m²", "%" };
		private static readonly teNBM[] m_aeUnitQuantities = { teNBM.E, teNBM.E, teNBM.H, teNBM.H, teNBM.H, teNBM.S, teNBM.S, teNBM.B, teNBM.B, teNBM.B, teNBM.B, teNBM.B, teNBM.B, teNBM.B, teNBM.V2_m2, teNBM.EHP_A2_m2, teNBM.Percent };
		private static readonly double[] m_adUnitFactors = { 1.0, 1.0e3, 1.0, 1.0e-3, 1.0e-6, 1.0, 10.0, 1.0, 1.0e-3, 1.0e-6, 1.0e-9, 1.0e-4, 1.0e-7, 0.1, 1.0, 1.0, 1.0 };
		private static readonly int[] m_anUnitPrefixExps = { 0, 3, 0, -3, -6, 0, -3, 0, -3, -6, -9, 0, -3, 3, 0, 0, 0 };
		private static readonly string[] m_astrPrefixes = { "p", "n", "µ", "m", "", "k", "M", "G", "T" };

		// The unit the HP01 auto unit stands for, taken from the range of the last conversion
		private static teNBM m_eHP01AutoUnit = teNBM.HP01_mT;

		/// <summary>Index into the unit table; -1 for no known unit.</summary>
		private static int GetUnitIndex( teNBM Unit )
		{
			switch ( Unit )
			{
				case teNBM.V_m: case teNBM.EHP_V_m: case teNBM.eV_m: case teNBM.V_PER_M: case teNBM.V_M: case teNBM.VpM:
				case teNBM.Volt_Pr_Meter: case teNBM.UNIT_V_PER_M: case teNBM.EUN_V_PER_M:
				case teNBM.DT_E: case teNBM.eNBM_fieldstrength: case teNBM.unit_V:
				case teNBM.UNIT_BASE: case teNBM.ThisIsFactor: case teNBM.FieldStrengthHcomb:	// values kept in the base unit
					return 0;
				case teNBM.EHP_kV_m: case teNBM.kVolt_Pr_Meter: case teNBM.UNIT_kVDIVm:
					return 1;
				case teNBM.A_m: case teNBM.eA_m: case teNBM.A_PER_M: case teNBM.A_M: case teNBM.ApM: case teNBM.Ampere_Pr_Meter:
				case teNBM.UNIT_AmDIVm: case teNBM.EHP_A_m_mGList: case teNBM.EHP_A_m_GList:
					return 2;
				case teNBM.mAmps_Pr_Meter: case teNBM.A_PER_mM:
					return 3;
				case teNBM.uAmps_Pr_Meter:
					return 4;
				case teNBM.W_m2: case teNBM.eW_m2: case teNBM.W_PER_M_SQUARED: case teNBM.W_MSQ: case teNBM.WpCm:
					return 5;
				case teNBM.mW_cm2: case teNBM.meW_m2: case teNBM.mW_PER_CM_SQUARED: case teNBM.MW_CMSQ: case teNBM.mWpCCm:
					return 6;
				case teNBM.TESLA: case teNBM.Tesla: case teNBM.HP01_T:
					return 7;
				case teNBM.EHP_mT: case teNBM.HP01_mT:
					return 8;
				case teNBM.uT: case teNBM.euT: case teNBM.MICRO_TESLA: case teNBM.EHP_uT:
					return 9;
				case teNBM.Gamma:
					return 10;
				case teNBM.GAUSS: case teNBM.EHP_G: case teNBM.HP01_G:
					return 11;
				case teNBM.EHP_mG:
					return 12;
				case teNBM.HP01_kG:
					return 13;
				case teNBM.V2_m2: case teNBM.EHP_V2_m2: case teNBM.V2_Pr_m2: case teNBM.Volt_Pr_MeterSquare:
				case teNBM.UNIT_schwachfeld_Vm:	// the live measurement's values: squared field strengths
					return 14;
				case teNBM.EHP_A2_m2:
					return 15;
				case teNBM.Percent: case teNBM.EHP_Percent: case teNBM.EHP_WP_Percent: case teNBM.UNIT_PERCENT:
				case teNBM.PER: case teNBM.SHAPED_PROBE_UNIT_VAL: case teNBM.UnitEHPProbe:
					return 16;
				case teNBM.HP01_AUTO:
					return GetUnitIndex( m_eHP01AutoUnit );
				default:
					return -1;
			}
		}

		/// <summary>Field range: full scale and its unit; false for no range.</summary>
		private static bool GetRange( teNBM Range, out double FullScale, out teNBM Unit )
		{
			FullScale = 0.0;
			Unit = teNBM.NO_ENUM_VALUE;
			switch ( Range )
			{
				case teNBM._1kV_m:		FullScale = 1.0;	Unit = teNBM.EHP_kV_m;	break;
				case teNBM._100kV_m:	FullScale = 100.0;	Unit = teNBM.EHP_kV_m;	break;
				case teNBM._100uT:		FullScale = 100.0;	Unit = teNBM.EHP_uT;	break;
				case teNBM._10mT:		FullScale = 10.0;	Unit = teNBM.EHP_mT;	break;
				case teNBM._1G:			FullScale = 1.0;	Unit = teNBM.EHP_G;		break;
				case teNBM._100G:		FullScale = 100.0;	Unit = teNBM.EHP_G;		break;
				case teNBM._60mT: case teNBM._Auto_60mT:	FullScale = 60.0;	Unit = teNBM.HP01_mT;	break;
				case teNBM._10T: case teNBM._Auto_10T:		FullScale = 10.0;	Unit = teNBM.HP01_T;	break;
				case teNBM._600G: case teNBM._Auto_600G:	FullScale = 600.0;	Unit = teNBM.HP01_G;	break;
				case teNBM._100kG: case teNBM._Auto_100kG:	FullScale = 100.0;	Unit = teNBM.HP01_kG;	break;
				default:
					return false;
			}
			return true;
		}

		/// <summary>Span of a spectrum or of the HP01 filter in Hz; 0 for none.</summary>
		private static double GetSpanHz( teNBM Span )
		{
			switch ( Span )
			{
				case teNBM._1Hz:	return 1.0;
				case teNBM._20Hz:	return 20.0;
				case teNBM._30Hz:	return 30.0;
				case teNBM._100Hz:	return 100.0;
				case teNBM._200Hz:	return 200.0;
				case teNBM._500Hz:	return 500.0;
				case teNBM._1kHz:
				case teNBM._1000Hz:	return 1.0e3;
				case teNBM._2kHz:	return 2.0e3;
				case teNBM._10kHz:	return 1.0e4;
				case teNBM._100kHz:	return 1.0e5;
				case teNBM._400kHz:	return 4.0e5;
				default:			return 0.0;
			}
		}

		// field strength E [V/m] of a value in the SI unit of a quantity (plane wave) and back
		private static double ToFieldStrength( double Value, teNBM Quantity )
		{
			switch ( Quantity )
			{
				case teNBM.H:			return Value * m_dZ0;
				case teNBM.S:			return Math.Sqrt( Value * m_dZ0 );
				case teNBM.B:			return Value / m_dMu0 * m_dZ0;
				case teNBM.V2_m2:		return Math.Sqrt( Value );
				case teNBM.EHP_A2_m2:	return Math.Sqrt( Value ) * m_dZ0;
				default:				return Value;
			}
		}

		private static double FromFieldStrength( double E, teNBM Quantity )
		{
			switch ( Quantity )
			{
				case teNBM.H:			return E / m_dZ0;
				case teNBM.S:			return E * E / m_dZ0;
				case teNBM.B:			return E / m_dZ0 * m_dMu0;
				case teNBM.V2_m2:		return E * E;
				case teNBM.EHP_A2_m2:	return E * E / ( m_dZ0 * m_dZ0 );
				default:				return E;
			}
		}

		// E-field quantities, magnetic ones, power density
		private static teNBM FieldGroup( teNBM Quantity )
		{
			if ( Quantity == teNBM.E || Quantity == teNBM.V2_m2 ) return teNBM.E;
			if ( Quantity == teNBM.H || Quantity == teNBM.B || Quantity == teNBM.EHP_A2_m2 ) return teNBM.H;
			return Quantity;
		}

		private static double ConvertUnit( double Value, teNBM UnitSource, teNBM UnitDest, bool PlaneWave )
		{
			int iSrc = GetUnitIndex( UnitSource );
			int iDst = GetUnitIndex( UnitDest );
			if ( iSrc < 0 || iDst < 0 || iSrc == iDst ) return Value;

			teNBM eSrc = m_aeUnitQuantities[iSrc];
			teNBM eDst = m_aeUnitQuantities[iDst];
			double dValue = Value * m_adUnitFactors[iSrc];
			if ( eSrc != eDst )
			{
				// a percentage of a standard has no field strength; E and H are independent in the near field
				if ( eSrc == teNBM.Percent || eDst == teNBM.Percent ) return Value;
				if ( !PlaneWave && FieldGroup( eSrc ) != FieldGroup( eDst ) ) return Value;
				dValue = FromFieldStrength( ToFieldStrength( dValue, eSrc ), eDst );
			}
			return dValue / m_adUnitFactors[iDst];
		}

		/// <summary>
		/// Broadband (far field) values: V/m, A/m, W/m², mW/cm², µT and V²/m² are converted by the
		/// plane-wave relations. Percentages and unknown units are returned unchanged.
		/// </summary>
		public static double UnitConversion( double Value, teNBM UnitSource, teNBM UnitDest )
		{
			return ConvertUnit( Value, UnitSource, UnitDest, true );
		}

		/// <summary>
		/// Low-frequency (EHP) values: E-field units convert among themselves, magnetic ones
		/// (A/m, T, G, A²/m²) by B = µ0·H; between E and H nothing is converted.
		/// </summary>
		public static double UnitConversionEHP( double Value, teNBM UnitSource, teNBM UnitDest )
		{
			return ConvertUnit( Value, UnitSource, UnitDest, false );
		}

		/// <summary>
		/// Static magnetic field (HP01): source and destination are units or measuring ranges
		/// (a range stands for its own unit). The auto unit takes the source's unit and keeps it
		/// for GetUnitString. Returns -1 when either side is no flux density unit.
		/// </summary>
		public static double UnitConversionHP01( double Value, teNBM UnitSource, teNBM UnitDest )
		{
			double dFullScale;
			teNBM eRangeUnit;
			if ( GetRange( UnitSource, out dFullScale, out eRangeUnit ) ) UnitSource = eRangeUnit;
			if ( GetRange( UnitDest, out dFullScale, out eRangeUnit ) ) UnitDest = eRangeUnit;

			int iSrc = GetUnitIndex( UnitSource );
			if ( iSrc < 0 || m_aeUnitQuantities[iSrc] != teNBM.B ) return -1.0;
			if ( UnitDest == teNBM.HP01_AUTO && UnitSource != teNBM.HP01_AUTO ) m_eHP01AutoUnit = UnitSource;

			int iDst = GetUnitIndex( UnitDest );
			if ( iDst < 0 || m_aeUnitQuantities[iDst] != teNBM.B ) return -1.0;
			return Value * m_adUnitFactors[iSrc] / m_adUnitFactors[iDst];
		}

		/// <summary>Unit text, e.g. "V/m", "mW/cm²", "µT", "%"; empty for no known unit.</summary>
		public static string GetUnitString( teNBM Unit )
		{
			int i = GetUnitIndex( Unit );
			return ( i < 0 ) ? String.Empty : m_astrUnitTexts[i];
		}

		/// <summary>Frequency unit of the values of a spectrum: kHz from a span of 1 kHz on, else Hz.</summary>
		public static string GetUnitStringForFreqEHP( teNBM Span )
		{
			return ( GetSpanHz( Span ) >= 1.0e3 ) ? "kHz" : "Hz";
		}

		public static string GetUnitStringForFreq( teNBM Span )
		{
			return GetUnitStringForFreqEHP( Span );
		}

		/// <summary>Dictionary key of the field a field type or range measures: FieldE, FieldH or FieldB.</summary>
		public static teNBM GetEHPResultTyp( teNBM FieldTyp )
		{
			switch ( FieldTyp )
			{
				case teNBM.B: case teNBM.B_FIELD: case teNBM.B_Field: case teNBM.FieldB:
				case teNBM._100uT: case teNBM._10mT: case teNBM._1G: case teNBM._100G:
				case teNBM._60mT: case teNBM._10T: case teNBM._600G: case teNBM._100kG:
				case teNBM._Auto_60mT: case teNBM._Auto_10T: case teNBM._Auto_600G: case teNBM._Auto_100kG:
					return teNBM.FieldB;
				case teNBM.H: case teNBM.FieldH: case teNBM.ML01:
				case teNBM.MagneticFieldH: case teNBM.MagneticFieldHnotScaled: case teNBM.MagneticFieldLF: case teNBM.MagneticFieldLFnotScaled:
				case teNBM.MagneticFieldHDct: case teNBM.MagneticFieldHnotScaledDct: case teNBM.MagneticFieldLFDct: case teNBM.MagneticFieldLFnotScaledDct:
					return teNBM.FieldH;
				default:
					return teNBM.FieldE;
			}
		}

		public static teNBM GetHP01ResultTyp( teNBM FieldTyp )
		{
			return GetEHPResultTyp( FieldTyp );
		}

		/// <summary>Unit in which the zoom limits of an EHP dataset are kept.</summary>
		public static teNBM GetBaseUnitforEHPVal( teNBM FieldTyp )
		{
			switch ( GetEHPResultTyp( FieldTyp ) )
			{
				case teNBM.FieldB:	return teNBM.EHP_uT;
				case teNBM.FieldH:	return teNBM.A_m;
				default:			return teNBM.EHP_V_m;
			}
		}

		/// <summary>The HP01 measures the flux density only; its zoom limits are kept in mT.</summary>
		public static teNBM GetBaseUnitforHP01Val( teNBM FieldTyp )
		{
			return teNBM.HP01_mT;
		}

		#endregion

		#region Value strings

		// Three significant digits: decimals for a mantissa in [1, 1000)
		private static int SignificantDecimals( double Value )
		{
			double dAbs = Math.Abs( Value );
			if ( dAbs < 10.0 ) return 2;
			if ( dAbs < 100.0 ) return 1;
			return 0;
		}

		/// <summary>
		/// Value as mantissa in [1, 1000) with SI prefix (p ... T) and unit; Decimals &lt; 0 means
		/// three significant digits; TrimZeros drops trailing zeros.
		/// </summary>
		private static string ToTriadString( double Value, string Unit, int Decimals, bool TrimZeros, string Separator )
		{
			int nExp = 0;
			double dAbs = Math.Abs( Value );
			if ( dAbs > 0.0 && !Double.IsInfinity( dAbs ) )
				nExp = Math.Max( -12, Math.Min( 12, (int)Math.Floor( Math.Log10( dAbs ) / 3.0 ) * 3 ) );

			double dMantissa = Value / Math.Pow( 10.0, nExp );
			int nDecimals = ( Decimals < 0 ) ? SignificantDecimals( dMantissa ) : Decimals;
			dMantissa = Math.Round( dMantissa, nDecimals );
			if ( Math.Abs( dMantissa ) >= 1000.0 && nExp < 12 )
			{
				// rounded up into the next triad
				dMantissa /= 1000.0;
				nExp += 3;
				if ( Decimals < 0 ) nDecimals = 2;
			}
			string strFormat = TrimZeros ? "0." + new string( '#', nDecimals ) : "F" + nDecimals;
			return dMantissa.ToString( strFormat, NumberFormatInfo ) + Separator + m_astrPrefixes[nExp / 3 + 4] + Unit;
		}

		// Three significant digits without prefix
		private static string ToFixedString( double Value )
		{
			int nDecimals = 2;
			if ( Value != 0.0 && !Double.IsNaN( Value ) && !Double.IsInfinity( Value ) )
				nDecimals = Math.Max( 0, Math.Min( 15, 2 - (int)Math.Floor( Math.Log10( Math.Abs( Value ) ) ) ) );
			return Value.ToString( "F" + nDecimals, NumberFormatInfo );
		}

		/// <summary>
		/// Display form of a field value in Unit, e.g. "12.3 mV/m". ResultsFormat FormatFixed keeps
		/// the unit and three significant digits ("0.0123 V/m"), any other engineering notation
		/// with three significant digits. Mode: DPL_TWO two decimals, SOUTH a negative polarity.
		/// </summary>
		public static string TriadValueNormalToString( double Value, teNBM Unit, teNBM ResultsFormat, teNBM Mode )
		{
			if ( Mode == teNBM.SOUTH ) Value = -Value;
			int i = GetUnitIndex( Unit );
			if ( i >= 0 && m_aeUnitQuantities[i] == teNBM.Percent ) return PercentValueNormalToString( Value );

			string strUnit = GetUnitString( Unit );
			if ( ResultsFormat == teNBM.FormatFixed ) return ToFixedString( Value ) + " " + strUnit;

			if ( i >= 0 && m_anUnitPrefixExps[i] != 0 )
			{
				// the unit's own prefix is replaced by the one of the value
				Value *= Math.Pow( 10.0, m_anUnitPrefixExps[i] );
				strUnit = strUnit.Substring( 1 );
			}
			return ToTriadString( Value, strUnit, ( Mode == teNBM.DPL_TWO ) ? 2 : -1, false, " " );
		}

		/// <summary>Marker and digital display form: number and unit, separated by one blank.</summary>
		public static string TriadValueGraphToString( double Value, teNBM Unit, teNBM ResultsFormat )
		{
			return TriadValueNormalToString( Value, Unit, ResultsFormat, teNBM.Normal );
		}

		/// <summary>Export form: the plain number in Unit (the caption holds the unit).</summary>
		public static string TriadValueExportToString( double Value, teNBM Unit, teNBM ResultsFormat, teNBM Mode )
		{
			if ( Mode == teNBM.SOUTH ) Value = -Value;
			return Value.ToString( "G6", NumberFormatInfo );
		}

		/// <summary>Percentage of a standard, three significant digits: "12.3 %".</summary>
		private static string PercentValueNormalToString( double Value )
		{
			return ToFixedString( Value ) + " %";
		}

		public static string PercentValueExportToString( double Value )
		{
			return Value.ToString( "G6", NumberFormatInfo );
		}

		/// <summary>Axis label: engineering notation without unit, e.g. "100m", "2.5k".</summary>
		public static string TickMarkValueToString( double Value )
		{
			return ToTriadString( Value, String.Empty, 2, true, String.Empty );
		}

		/// <summary>Frequency in Hz with prefix and up to three decimals: "27.12 MHz".</summary>
		public static string FreqToVariableTriadString( double Frequency )
		{
			return ToTriadString( Frequency, "Hz", 3, true, " " );
		}

		/// <summary>Frequency of a spectrum in the unit its span gives (Hz or kHz): "1.25 kHz".</summary>
		private static string FreqToVariableTriadStringNormalEHP( teNBM Span, double Frequency )
		{
			return FreqToVariableTriadStringExportEHP( Span, Frequency ) + " " + GetUnitStringForFreqEHP( Span );
		}

		public static string FreqToVariableTriadStringExportEHP( teNBM Span, double Frequency )
		{
			if ( GetSpanHz( Span ) >= 1.0e3 ) Frequency /= 1.0e3;
			return Frequency.ToString( "0.###", NumberFormatInfo );
		}

		/// <summary>Span as frequency ("2 kHz"); a span without frequency by its name ("Auto").</summary>
		public static string SpanToString( teNBM Span )
		{
			double dSpan = GetSpanHz( Span );
			return ( dSpan > 0.0 ) ? FreqToVariableTriadString( dSpan ) : Span.ToString().TrimStart( '_' );
		}

		public static string EHPSpanToString( teNBM Span )
		{
			return SpanToString( Span );
		}

		// A range as "100 kV/m"; other field types by their field name
		private static string FieldTypToString( teNBM FieldTyp, teNBM ResultTyp )
		{
			double dFullScale;
			teNBM eUnit;
			if ( GetRange( FieldTyp, out dFullScale, out eUnit ) )
				return dFullScale.ToString( "0.###", NumberFormatInfo ) + " " + GetUnitString( eUnit );
			return CDictionary.GetDictionaryEntry( ResultTyp.ToString() );
		}

		public static string EHPFieldTypToString( teNBM FieldTyp )
		{
			return FieldTypToString( FieldTyp, GetEHPResultTyp( FieldTyp ) );
		}

		public static string HP01FieldTypToString( teNBM FieldTyp )
		{
			return FieldTypToString( FieldTyp, GetHP01ResultTyp( FieldTyp ) );
		}

		/// <summary>
		/// Measuring range of an HP01 value in the unit type of the display unit ("600 G" for
		/// the 60 mT range shown in gauss); the auto unit shows the range as it is.
		/// </summary>
		public static string HP01UnitTypforRangeToString( teNBM Range, teNBM Unit, double Value )
		{
			double dFullScale;
			teNBM eRangeUnit;
			if ( !GetRange( Range, out dFullScale, out eRangeUnit ) ) return Range.ToString();
			double dValue = UnitConversionHP01( dFullScale, eRangeUnit, Unit );
			if ( dValue < 0.0 ) return FieldTypToString( Range, teNBM.FieldB );
			return dValue.ToString( "0.###", NumberFormatInfo ) + " " + GetUnitString( Unit );
		}

		// the reference of the standard for the probe's field, in V/m
		private static double GetReference( float ErefE, float ErefH, teNBM ProbeFieldType )
		{
			return ( GetEHPResultTyp( ProbeFieldType ) == teNBM.FieldE ) ? ErefE : ErefH;
		}

		/// <summary>
		/// Exposure in percent of the standard (power density): 100·(E/Eref)², E the value in V/m,
		/// Eref the reference for the probe's field (E or H, in V/m).
		/// </summary>
		public static string GetPercentOfStndString( string StandardName, float Value, float ErefE, float ErefH, teNBM Unit, teNBM ProbeFieldType )
		{
			double dRef = GetReference( ErefE, ErefH, ProbeFieldType );
			if ( dRef <= 0.0 ) return "---";
			double dE = UnitConversion( Value, Unit, teNBM.V_m );
			return PercentValueToString( 100.0 * dE * dE / ( dRef * dRef ) );
		}

		/// <summary>Field strength for a percentage of the standard (inverse of GetPercentOfStndString), in Unit.</summary>
		public static string GetFieldStrengthFromPercentString( float Percent, float ErefE, float ErefH, teNBM ProbeFieldType, teNBM Unit, teNBM ResultsFormat )
		{
			double dE = GetReference( ErefE, ErefH, ProbeFieldType ) * Math.Sqrt( Percent / 100.0 );
			return TriadValueToString( UnitConversion( dE, teNBM.V_m, Unit ), Unit, ResultsFormat, teNBM.Normal );
		}

		#endregion

		#region GPS strings

		/// <summary>Latitude per GPS format: DMS 48°53'20.0''N, MINDEC (-)48°53.333, DEGDEC (-)48.88889.</summary>
		public static string LatitudeValueToString( double Latitude, string GPSFormat )
		{
			return CoordinateToString( Latitude, GPSFormat, ( Latitude < 0.0 ) ? "S" : "N" );
		}

		public static string LongitudeValueToString( double Longitude, string GPSFormat )
		{
			return CoordinateToString( Longitude, GPSFormat, ( Longitude < 0.0 ) ? "W" : "E" );
		}

		private static string CoordinateToString( double Degrees, string GPSFormat, string Hemisphere )
		{
			double dAbs = Math.Abs( Degrees );
			if ( GPSFormat == "DMS" )
			{
				long nTenthSec = (long)Math.Round( dAbs * 36000.0 );
				return ( nTenthSec / 36000 ).ToString() + "°" + ( nTenthSec % 36000 / 600 ).ToString( "00" ) + "'"
					+ ( nTenthSec % 600 / 10.0 ).ToString( "00.0", NumberFormatInfo ) + "''" + Hemisphere;
			}
			if ( GPSFormat == "MINDEC" )
			{
				long nMilliMin = (long)Math.Round( dAbs * 60000.0 );
				return ( ( Degrees < 0.0 ) ? "-" : "" ) + ( nMilliMin / 60000 ).ToString() + "°"
					+ ( nMilliMin % 60000 / 1000.0 ).ToString( "00.000", NumberFormatInfo );
			}
			return Degrees.ToString( "0.00000", NumberFormatInfo );
		}

		/// <summary>GPS altitude (kept in meters) in the altitude unit: Meter, Feet or Yard.</summary>
		public static string GPSAltitudeToString( double Altitude, string AltitudeUnit )
		{
			if ( AltitudeUnit == "Feet" ) return ( Altitude / 0.3048 ).ToString( "0", NumberFormatInfo ) + " ft";
			if ( AltitudeUnit == "Yard" ) return ( Altitude / 0.9144 ).ToString( "0", NumberFormatInfo ) + " yd";
			return Altitude.ToString( "0", NumberFormatInfo ) + " m";
		}

		#endregion
	}
}
