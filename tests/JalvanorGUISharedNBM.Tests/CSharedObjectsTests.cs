/*
 * Checks the static CSharedObjects helpers that convert measured values between units and turn
 * values, frequencies, spans, ranges, standard percentages and GPS positions into display and
 * export strings. It also checks the chart median of CValuesChartHelpers. Every test calls static
 * members directly and compares with an expected value or an invariant string that uses a dot as
 * the decimal separator. The dictionaries are set up in the constructor. One HP01 test depends on
 * what its own earlier call leaves in the auto unit.
 */
using System;
using System.Collections.Generic;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using Xunit;

namespace Jalvanor.NBM_TS.Tests
{
	/// <summary>
	/// The unit conversions and value strings the value tables, charts, reports and exports rest on.
	/// </summary>
	public class CSharedObjectsTests
	{
		/// <summary>
		/// Both dictionaries are static and another test class may have filled them already, so
		/// each is created only while it is still null.
		/// </summary>
		public CSharedObjectsTests()
		{
			if (CDictionary.DefaultDictionary == null)
				CDictionary.CreateDefaultDictionary();
			if (CDictionary.VariableDictionary == null)
				CDictionary.VariableDictionary = new Dictionary<string, string>();
		}

		#region Unit conversions

		/// <summary>
		/// Worked case for the second row: 10 V/m gives 10²/377 ≈ 0.2653 W/m². Since 1 mW/cm² is 10
		/// W/m², the third row expects a tenth of that, 0.02653 mW/cm². The fifth row is µ0·H with
		/// 1 A/m: 4π·10⁻⁷ T, which is 1.2566 µT.
		/// </summary>
		[Theory]
		[InlineData(1.0, teNBM.V_m, teNBM.A_m, 1.0 / 377.0)]				// H = E/377
		[InlineData(10.0, teNBM.V_m, teNBM.W_m2, 100.0 / 377.0)]			// S = E²/377
		[InlineData(10.0, teNBM.V_m, teNBM.mW_cm2, 10.0 / 377.0)]			// 1 mW/cm² = 10 W/m²
		[InlineData(100.0 / 377.0, teNBM.W_m2, teNBM.V_m, 10.0)]			// E = sqrt(S·377)
		[InlineData(1.0, teNBM.A_m, teNBM.uT, 4.0e-1 * Math.PI)]			// B = µ0·H
		[InlineData(1.5, teNBM.UNIT_kVDIVm, teNBM.V_m, 1500.0)]			// prefix of the same quantity
		[InlineData(61.4, teNBM.UNIT_PERCENT, teNBM.V_m, 61.4)]			// a percentage has no field strength
		[InlineData(3.0, teNBM.V_m, teNBM.NO_ENUM_VALUE, 3.0)]				// unknown unit: unchanged
		public void UnitConversion_FollowsThePlaneWaveRelations(double Value, teNBM Source, teNBM Dest, double Expected)
		{
			// The comparison runs to nine decimal places, so the conversion has to use 377 itself;
			// a more precise free-space impedance would fail it.
			Assert.Equal(Expected, CSharedObjects.UnitConversion(Value, Source, Dest), 9);
		}

		/// <summary>
		/// Within one quantity the relations still hold, so 1 A/m is 1.2566 µT and 3 V/m squares to
		/// 9 V²/m². Across E and a magnetic unit the value comes back as given.
		/// </summary>
		[Theory]
		[InlineData(1.0, teNBM.A_m, teNBM.EHP_uT, 4.0e-1 * Math.PI)]		// magnetic units by B = µ0·H
		[InlineData(3.0, teNBM.EHP_V_m, teNBM.EHP_V2_m2, 9.0)]				// E and E² convert
		[InlineData(5.0, teNBM.EHP_V_m, teNBM.EHP_uT, 5.0)]				// E and H are independent
		public void UnitConversionEHP_KeepsEAndHApart(double Value, teNBM Source, teNBM Dest, double Expected)
		{
			Assert.Equal(Expected, CSharedObjects.UnitConversionEHP(Value, Source, Dest), 9);
		}

		[Fact]
		public void UnitConversionHP01_TakesTheUnitOfTheRange()
		{
			// The source argument here is the range _60mT, and it fixes the value's unit: 30 mT at
			// 10 G per mT gives 300 G.
			Assert.Equal(300.0, CSharedObjects.UnitConversionHP01(30.0, teNBM._60mT, teNBM.HP01_G), 9);

			// the auto unit becomes the range's unit, also for the unit string of the caption
			Assert.Equal(2.0, CSharedObjects.UnitConversionHP01(2.0, teNBM._10T, teNBM.HP01_AUTO), 9);
			// This depends on the call just before it, where the auto unit took the tesla of the
			// _10T range, so these two assertions must stay after that call.
			Assert.Equal("T", CSharedObjects.GetUnitString(teNBM.HP01_AUTO));
			// 2 in the auto unit, which is now tesla, gives 2000 mT.
			Assert.Equal(2000.0, CSharedObjects.UnitConversionHP01(2.0, teNBM.HP01_AUTO, teNBM.HP01_mT), 9);

			// no flux density: invalid
			Assert.Equal(-1.0, CSharedObjects.UnitConversionHP01(1.0, teNBM.V_m, teNBM.HP01_T));
		}

		[Fact]
		public void GetUnitString_UnitTextsCarryTheirOwnPrefix()
		{
			// the alarm threshold tables of the 520 setups cut the first 'm' and the 'µ'
			Assert.Equal("mW/cm²", CSharedObjects.GetUnitString(teNBM.meW_m2));
			Assert.Equal("µT", CSharedObjects.GetUnitString(teNBM.euT));
		}

		#endregion

		#region Value strings

		/// <summary>
		/// Engineering format picks the power-of-thousand prefix and keeps three significant
		/// digits, so 0.0123 V/m is 12.3 mV/m. Rounding happens before the prefix is chosen, so
		/// 999.6 V/m becomes 1.00 kV/m, not 1000 V/m. DPL_TWO fixes two decimals after the prefix,
		/// and SOUTH negates the value.
		/// </summary>
		[Theory]
		[InlineData(0.0123, teNBM.V_m, teNBM.FormatEngineering, teNBM.Normal, "12.3 mV/m")]
		[InlineData(999.6, teNBM.V_m, teNBM.FormatEngineering, teNBM.Normal, "1.00 kV/m")]		// rounded into the next triad
		[InlineData(0.0025, teNBM.mW_cm2, teNBM.FormatEngineering, teNBM.Normal, "2.50 µW/cm²")]	// own prefix replaced
		[InlineData(0.0123, teNBM.V_m, teNBM.FormatFixed, teNBM.Normal, "0.0123 V/m")]
		[InlineData(0.0123, teNBM.V_m, teNBM.FormatEngineering, teNBM.DPL_TWO, "12.30 mV/m")]
		[InlineData(12.3, teNBM.HP01_mT, teNBM.FormatEngineering, teNBM.SOUTH, "-12.3 mT")]		// polarity
		[InlineData(12.34, teNBM.Percent, teNBM.FormatEngineering, teNBM.Normal, "12.3 %")]
		public void TriadValueToString_FormatsPerResultsFormatAndMode(double Value, teNBM Unit, teNBM Format, teNBM Mode, string Expected)
		{
			Assert.Equal(Expected, CSharedObjects.TriadValueToString(Value, Unit, Format, Mode));
		}

		/// <summary>
		/// 0.5 A/m gives 500 mA/m, so splitting at each blank must yield exactly two parts; a blank
		/// inside the number or the unit would give more.
		/// </summary>
		[Fact]
		public void TriadValueGraphToString_SeparatesNumberAndUnitByOneBlank()
		{
			// the digital display splits the string at the blank
			Assert.Equal(new[] { "500", "mA/m" }, CSharedObjects.TriadValueGraphToString(0.5, teNBM.A_m, teNBM.FormatEngineering).Split(' '));
		}

		[Fact]
		public void ExportStrings_ArePlainNumbers()
		{
			// Export strings stay in the base unit with no prefix, so 0.0123 V/m is written
			// 0.0123, and SOUTH still flips the sign.
			Assert.Equal("-0.0123", CSharedObjects.TriadValueExportToString(0.0123, teNBM.V_m, teNBM.FormatEngineering, teNBM.SOUTH));
			// Percentages are exported with four decimals: 12.345678 rounds to 12.3457.
			Assert.Equal("12.3457", CSharedObjects.PercentValueExportToString(12.345678));
			// With a 2 kHz span the frequency is written in kHz and without its unit: 1250 Hz
			// gives 1.25.
			Assert.Equal("1.25", CSharedObjects.FreqToVariableTriadStringExportEHP(teNBM._2kHz, 1250.0));
		}

		[Fact]
		public void PercentValueToString_ThreeSignificantDigits()
		{
			// Three significant digits also below one: 0.5 is written as 0.500.
			Assert.Equal("0.500 %", CSharedObjects.PercentValueToString(0.5));
		}

		/// <summary>
		/// The number of decimals varies because trailing zeros are dropped, so 27.12e6 Hz is 27.12
		/// MHz. 999999.9 Hz rounds up into the next prefix as 1 MHz, not 1000 kHz.
		/// </summary>
		[Theory]
		[InlineData(27.12e6, "27.12 MHz")]
		[InlineData(999999.9, "1 MHz")]
		public void FreqToVariableTriadString_PrefixAndVariableDecimals(double Frequency, string Expected)
		{
			Assert.Equal(Expected, CSharedObjects.FreqToVariableTriadString(Frequency));
		}

		/// <summary>
		/// The unit follows the span, not the value: 750 Hz under a 1 kHz span is shown as 0.75
		/// kHz.
		/// </summary>
		[Theory]
		[InlineData(teNBM._1kHz, 750.0, "0.75 kHz")]		// kHz from a span of 1 kHz on
		[InlineData(teNBM._500Hz, 123.25, "123.25 Hz")]
		public void FreqToVariableTriadStringEHP_UnitFollowsTheSpan(teNBM Span, double Frequency, string Expected)
		{
			Assert.Equal(Expected, CSharedObjects.FreqToVariableTriadStringEHP(Span, Frequency));
			// The unit GetUnitStringForFreqEHP reports must equal the text after the blank in the
			// frequency string.
			Assert.Equal(Expected.Split(' ')[1], CSharedObjects.GetUnitStringForFreqEHP(Span));
		}

		/// <summary>
		/// A span that has a frequency is written as that frequency, while _Auto is written as its
		/// name.
		/// </summary>
		[Theory]
		[InlineData(teNBM._400kHz, "400 kHz")]
		[InlineData(teNBM._Auto, "Auto")]
		public void SpanToString_FrequencyOrName(teNBM Span, string Expected)
		{
			Assert.Equal(Expected, CSharedObjects.SpanToString(Span));
		}

		[Fact]
		public void TickMarkValueToString_PrefixWithoutUnit()
		{
			// Tick labels carry only the prefix letter and no unit: 0.1 is 100m and 2500 is 2.5k.
			Assert.Equal("100m", CSharedObjects.TickMarkValueToString(0.1));
			Assert.Equal("2.5k", CSharedObjects.TickMarkValueToString(2500.0));
		}

		#endregion

		#region Standards, field types and ranges

		/// <summary>
		/// The percentage is one of power density, so the field ratio is squared. An E probe is
		/// measured against the second reference (20) and an H probe against the third (40).
		/// </summary>
		[Theory]
		[InlineData(teNBM.E, "25.0 %")]		// (10/20)²
		[InlineData(teNBM.H, "6.25 %")]		// (10/40)²: the H reference
		public void GetPercentOfStndString_PowerDensityPercentOfTheReference(teNBM ProbeFieldType, string Expected)
		{
			// The arguments are the standard name, the measured value, the E reference, the H
			// reference, the unit and the probe field type.
			Assert.Equal(Expected, CSharedObjects.GetPercentOfStndString("ICNIRP", 10.0f, 20.0f, 40.0f, teNBM.V_m, ProbeFieldType));
		}

		[Fact]
		public void GetPercentOfStndString_NoReference()
		{
			// With both references zero no percentage can be formed, and the text is the
			// placeholder '---'.
			Assert.Equal("---", CSharedObjects.GetPercentOfStndString("ICNIRP", 10.0f, 0.0f, 0.0f, teNBM.V_m, teNBM.E));
		}

		[Fact]
		public void GetFieldStrengthFromPercentString_InvertsThePercentage()
		{
			// This is the inverse of the percentage: 25 % of the E reference 20 V/m is
			// sqrt(0.25)·20 = 10 V/m. Asked in A/m that is 10/377 ≈ 0.02653 A/m, written as 26.5
			// mA/m.
			Assert.Equal("26.5 mA/m", CSharedObjects.GetFieldStrengthFromPercentString(25.0f, 20.0f, 40.0f, teNBM.E, teNBM.A_m, teNBM.FormatEngineering));
		}

		/// <summary>
		/// Range enums and plain field types both map to a field and to the base unit of its
		/// values: a kV/m range to E in V/m, a µT range to B in µT, and H to A/m.
		/// </summary>
		[Theory]
		[InlineData(teNBM._1kV_m, teNBM.FieldE, teNBM.EHP_V_m)]
		[InlineData(teNBM._100uT, teNBM.FieldB, teNBM.EHP_uT)]
		[InlineData(teNBM.H, teNBM.FieldH, teNBM.A_m)]
		public void GetEHPResultTyp_FieldOfTheFieldType(teNBM FieldTyp, teNBM ExpectedField, teNBM ExpectedBaseUnit)
		{
			Assert.Equal(ExpectedField, CSharedObjects.GetEHPResultTyp(FieldTyp));
			Assert.Equal(ExpectedBaseUnit, CSharedObjects.GetBaseUnitforEHPVal(FieldTyp));
		}

		/// <summary>
		/// A range is written as its full scale, a field type by its name.
		/// </summary>
		[Theory]
		[InlineData(teNBM._100kV_m, "100 kV/m")]
		[InlineData(teNBM.E, "E-Field")]
		public void EHPFieldTypToString_RangeOrFieldName(teNBM FieldTyp, string Expected)
		{
			Assert.Equal(Expected, CSharedObjects.EHPFieldTypToString(FieldTyp));
		}

		[Theory]
		[InlineData(teNBM.HP01_G, "600 G")]
		[InlineData(teNBM.HP01_AUTO, "60 mT")]
		public void HP01UnitTypforRangeToString_RangeInTheDisplayUnit(teNBM Unit, string Expected)
		{
			// The _60mT range is written in the chosen unit: 600 G in gauss, while auto keeps the
			// range's own 60 mT.
			Assert.Equal(Expected, CSharedObjects.HP01UnitTypforRangeToString(teNBM._60mT, Unit, 12.0));
		}

		#endregion

		#region Chart values

		/// <summary>
		/// Rss -1 marks an invalid sub dataset, and the median must come out -1 for both an odd and
		/// an even count of them.
		/// </summary>
		[Fact]
		public void MedianLFT_OfOnlyInvalidValuesIsInvalid()
		{
			CDatasetHeaderLFT Header = new CDatasetHeaderLFT();
			CSubDatasetLFT Invalid = new CSubDatasetLFT();
			Invalid.Rss = -1f;

			// The result is written into the header's TempActMedianValue, not returned.
			CValuesChartHelpers.CalcActMedianValuesLFT(Header, new List<CSubDataset> { Invalid });
			Assert.Equal(-1.0, Header.TempActMedianValue);

			CValuesChartHelpers.CalcActMedianValuesLFT(Header, new List<CSubDataset> { Invalid, Invalid });
			Assert.Equal(-1.0, Header.TempActMedianValue);
		}

		#endregion

		#region GPS

		/// <summary>
		/// DMS splits the fraction into minutes and seconds: 0.888889° × 60 = 53.333' gives 53',
		/// and 0.333' × 60 = 20.0''. DMS turns the sign into N or S, while MINDEC keeps it:
		/// -9.222222 gives -9° and 0.222222 × 60 = 13.333 minutes. DEGDEC keeps five decimals.
		/// </summary>
		[Theory]
		[InlineData(48.888889, "DMS", "48°53'20.0''N")]
		[InlineData(-48.888889, "DMS", "48°53'20.0''S")]
		[InlineData(-9.222222, "MINDEC", "-9°13.333")]
		[InlineData(48.888889, "DEGDEC", "48.88889")]
		public void LatitudeValueToString_PerGPSFormat(double Latitude, string Format, string Expected)
		{
			Assert.Equal(Expected, CSharedObjects.LatitudeValueToString(Latitude, Format));
		}

		[Fact]
		public void LongitudeValueToString_WestIsNegative()
		{
			// Longitude uses the same DMS arithmetic, and a negative value is written with W.
			Assert.Equal("9°13'20.0''W", CSharedObjects.LongitudeValueToString(-9.222222, "DMS"));
		}

		/// <summary>
		/// 100 m is 328.08 ft at 0.3048 m per foot and 109.36 yd at 0.9144 m per yard. Both are
		/// shown without decimals.
		/// </summary>
		[Theory]
		[InlineData("Meter", "100 m")]
		[InlineData("Feet", "328 ft")]
		[InlineData("Yard", "109 yd")]
		public void GPSAltitudeToString_PerAltitudeUnit(string Unit, string Expected)
		{
			Assert.Equal(Expected, CSharedObjects.GPSAltitudeToString(100.0, Unit));
		}

		#endregion
	}
}
