/*
 * Tests the meter protocol's command strings and reply parsing without a device. Each test builds
 * a command, checks its TxString and gets the matching response from GetNewResponse. It then sets
 * RespString and checks SuccessfullyParsed, the parsed fields and the count of parse errors in
 * m_nParseErrors. The setup block tests send the payload of a PARSET_SAVE command back in as the
 * reply to PARSET?.
 */
using System;
using System.Globalization;
using System.Threading;
using Xunit;
using Jalvanor.Constants.NBM;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.Setup.NBM;

namespace Jalvanor.Tests
{
	public class ProtocolTests
	{
		private int m_nParseErrors;

		[Fact]
		public void DeviceInfoReplyIsParsed()
		{
			CGetDeviceInfoCmd Cmd = new CGetDeviceInfoCmd();
			Assert.Equal("DEVICE_INFO?", Cmd.TxString);
			CDeviceInfoResp Resp = (CDeviceInfoResp)Cmd.GetNewResponse();
			Resp.ParseErrorHandler = delegate { m_nParseErrors++; };
			// Quoted fields keep their commas ("NBM-550, Broadband", "EHP, 50"). Dates are
			// day.month.two-digit year, so 01.02.20 is 1 February 2020, and the 2 before the
			// options is their count.
			Resp.RespString = "\"NBM-550, Broadband\",PR-12,B-0042,D7,BIG,V2.3,01.02.20,15.03.22,2,\"GPS\",\"EHP, 50\"";

			Assert.True(Resp.SuccessfullyParsed);
			Assert.Equal("NBM-550, Broadband", Resp.ProductName);
			Assert.Equal("PR-12", Resp.ProductionID);
			Assert.Equal("B-0042", Resp.SerialNumber);
			Assert.Equal("D7", Resp.DeviceID);
			// "BIG" in the reply maps to B_Field.
			Assert.Equal(teNBM.B_Field, Resp.DeviceType);
			// "V2.3" gives a three-part Version with build 0.
			Assert.Equal(new Version(2, 3, 0), Resp.FirmwareVersionDevice);
			Assert.Equal(new DateTime(2020, 2, 1), Resp.CalibrationDate);
			Assert.Equal(new DateTime(2022, 3, 15), Resp.CalibrationDueDate);
			Assert.Equal(new string[] { "GPS", "EHP, 50" }, Resp.Options);
			Assert.Equal(0, m_nParseErrors);
		}

		[Fact]
		public void DeviceInfoReplyMissingAnOptionIsRejected()
		{
			CDeviceInfoResp Resp = (CDeviceInfoResp)new CGetDeviceInfoCmd().GetNewResponse();
			Resp.ParseErrorHandler = delegate { m_nParseErrors++; };
			// The count says 2 options but only "GPS" follows, so the reply is rejected.
			Resp.RespString = "NBM-550,PR-12,B-0042,D7,SMALL,V2.3,01.02.20,15.03.22,2,GPS";

			Assert.False(Resp.SuccessfullyParsed);
			Assert.True(m_nParseErrors > 0);
		}

		[Fact]
		public void ProbeCalibrationDateIsGregorianUnderAnyCulture()
		{
			// The same field list serves as both probe parts of the reply.
			const string strPart = "E,100000,6000000000,100,0.2,0,0,0,0,0,1,1,5,1e6,1.05,1e7,1.02,1e8,1,1e9,0.98,6e9,1.01";
			CProbeDataResp Resp = (CProbeDataResp)new CGetProbeDataCmd().GetNewResponse();
			Resp.ParseErrorHandler = delegate { m_nParseErrors++; };
			Resp.RespString = "90,1,\"EF 0391\",\"PR-1\",\"2244/90/01\",\"P-77\",15.03.22,24,1,CONN_NBASE30,Shaped,3,\"Safety A\"," + strPart + "," + strPart;

			CultureInfo Culture = Thread.CurrentThread.CurrentCulture;
			try
			{
				// Thai culture counts years in the Buddhist era
				Thread.CurrentThread.CurrentCulture = new CultureInfo("th-TH");
				Assert.True(Resp.SuccessfullyParsed);
				Assert.Equal(new DateTime(2022, 3, 15), Resp.CalibrationDate);
			}
			finally
			{
				// Restored in finally so that a failed assertion does not leave the Thai culture
				// on the thread for the next test.
				Thread.CurrentThread.CurrentCulture = Culture;
			}
			Assert.Equal(0, m_nParseErrors);
		}

		[Fact]
		public void SetupBlockSentIsReadBack()
		{
			CSetup550 Setup = new CSetup550();
			Setup.AveragingTime = "6";
			Setup.Frequency = "900000000";
			Setup.ApplyStandard = "ON";
			Setup.Unit = "V_m";
			Setup.SuLabel = "Roof, north";
			Setup.HP01AlarmThr = "40";
			CSetSetup50FBlockCmd SetCmd = new CSetSetup50FBlockCmd();
			SetCmd.Index = 4;
			SetCmd.Setup550 = Setup;
			// The setup version decides which entries the block holds; this one includes the HP
			// data and the name, so SuLabel and HP01AlarmThr come back.
			SetCmd.SetupVersion = CSetup550Version.teReadWritePos.eREAD_WRITE_BLOCKCOMMAND_HP_DATA_ANDNAME;
			string strTx = SetCmd.TxString;
			Assert.StartsWith("PARSET_SAVE 4,", strTx);

			CGetSetup50FBlockCmd GetCmd = new CGetSetup50FBlockCmd();
			GetCmd.Index = 4;
			Assert.Equal("PARSET? 4", GetCmd.TxString);
			CSetupBlockResp Resp = (CSetupBlockResp)GetCmd.GetNewResponse();
			Resp.ParseErrorHandler = delegate { m_nParseErrors++; };
			// The reply is the PARSET_SAVE payload without the command word, so it starts with the
			// index: "4,...".
			Resp.RespString = strTx.Substring("PARSET_SAVE ".Length);

			Assert.True(Resp.SuccessfullyParsed);
			Assert.Equal("6", Resp.Setup550.AveragingTime);
			// The frequency is set as the string "900000000" and read back as the double 9e8.
			Assert.Equal(900000000.0, Resp.Setup550.Freq);
			Assert.Equal("ON", Resp.Setup550.ApplyStandard);
			Assert.Equal("V_m", Resp.Setup550.Unit);
			Assert.Equal("Roof, north", Resp.Setup550.SuLabel);
			Assert.Equal("40", Resp.Setup550.HP01AlarmThr);
			Assert.Equal(0, m_nParseErrors);
		}

		[Fact]
		public void SetupBlockForOldFirmwareHoldsNoProbeParameters()
		{
			CSetup550Version.teReadWritePos ePos;
			// Firmware 1.9 gives a write version whose block holds "eDisplay" but neither
			// "eEhpFtype" nor "sSetupLabel".
			new CSetup550Version().GetWriteVersionForSetup(new Version(1, 9, 0), out ePos);
			CSetSetup50FBlockCmd SetCmd = new CSetSetup50FBlockCmd();
			SetCmd.Setup550 = new CSetup550();
			SetCmd.SetupVersion = ePos;

			Assert.Contains("\"eDisplay\"", SetCmd.TxString);
			Assert.DoesNotContain("\"eEhpFtype\"", SetCmd.TxString);
			Assert.DoesNotContain("\"sSetupLabel\"", SetCmd.TxString);
		}

		[Fact]
		public void SetupBlockShorterThanItsCountIsRejected()
		{
			CSetupBlockResp Resp = (CSetupBlockResp)new CGetSetup50FBlockCmd().GetNewResponse();
			Resp.ParseErrorHandler = delegate { m_nParseErrors++; };
			// For index 4 the block announces 3 name and value pairs but gives only 2, so parsing
			// fails.
			Resp.RespString = "4,3,\"iAvrTimeX\",6,\"eUnit\",V_m";

			Assert.False(Resp.SuccessfullyParsed);
			Assert.True(m_nParseErrors > 0);
		}
	}
}
