/*
 * Tests parsing of the datalogger's reply to a DL_DATA? command without a device. ToReply
 * serializes a TestData dataset into the reply text, and NewResp gets the matching response from a
 * command for index 3 and hands it that text. Parse errors are counted in m_nParseErrors by the
 * handler each response gets.
 */
using System;
using System.IO;
using System.Text;
using Xunit;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using Jalvanor.DeviceCommunication.NBM;

namespace Jalvanor.Tests
{
	public class DatasetReplyTests
	{
		private int m_nParseErrors;

		/// <summary>The datalogger reply: "TYPE,hex" of the header and sub datasets as the archive writes them.</summary>
		private static string ToReply(CDataset Dataset)
		{
			MemoryStream ms = new MemoryStream();
			// The writer's Encoding.Unicode decides how the header's strings are laid down, and
			// the response parser has to read them back the same way.
			BinaryWriter bw = new BinaryWriter(ms, Encoding.Unicode);
			Dataset.DatasetHeader.SerializeToStream(bw);
			foreach (CSubDataset Sub in Dataset.SubDatasets)
				Sub.SerializeToStream(bw);
			bw.Flush();
			// BitConverter gives bytes as "0A-1B", so removing the dashes leaves two hex digits
			// per byte, e.g. a reply of "HST,0A1B".
			return Dataset.DatasetHeader.DatasetType + "," + BitConverter.ToString(ms.ToArray()).Replace("-", string.Empty);
		}

		private CDLDatasetResp NewResp(string Reply)
		{
			CGetDLDataCmd Cmd = new CGetDLDataCmd();
			Cmd.Index = 3;
			Assert.Equal("DL_DATA? 3", Cmd.TxString);
			CDLDatasetResp Resp = (CDLDatasetResp)Cmd.GetNewResponse();
			// The handler ignores its arguments and only counts the calls.
			Resp.ParseErrorHandler = delegate { m_nParseErrors++; };
			Resp.RespString = Reply;
			return Resp;
		}

		[Fact]
		public void DatasetReplyIsParsedBack()
		{
			CDataset Sent = TestData.NewHstDataset("B-0042", new DateTime(2024, 5, 6, 7, 8, 9));
			CDLDatasetResp Resp = NewResp(ToReply(Sent));

			Assert.True(Resp.SuccessfullyParsed);
			CDatasetHeaderHST Header = Assert.IsType<CDatasetHeaderHST>(Resp.Dataset.DatasetHeader);
			Assert.Equal("B-0042", Header.DeviceSerialNumber);
			Assert.Equal(new DateTime(2024, 5, 6, 7, 8, 9), Header.StoringDateTime);
			Assert.Equal("Safety A", Header.StandardName);
			Assert.Equal(teNBM.V_m, Header.Unit);
			Assert.Equal(8, Header.SampleRate);
			Assert.Equal(1.25f, Header.RssAct);
			Assert.Equal(2, Resp.Dataset.SubDatasets.Count);
			CSubDatasetHST Sub = Assert.IsType<CSubDatasetHST>(Resp.Dataset.SubDatasets[1]);
			Assert.Equal(2.5f, Sub.RssAvg);
			Assert.Equal(3.5f, Sub.RssMax);
			Assert.Equal(teNBM.OFF, Sub.ZeroingFlag);
			Assert.Equal(0, m_nParseErrors);
		}

		[Fact]
		public void OnlyTheBareCode408IsACorruptDataset()
		{
			// Only the bare code "408" marks a corrupt dataset; the same digits as the hex data of
			// an HST reply do not.
			Assert.True(NewResp("408").IsDatasetCorrupt);
			Assert.False(NewResp("HST,0408").IsDatasetCorrupt);
		}

		[Fact]
		public void TruncatedDatasetReplyIsRejected()
		{
			string strReply = ToReply(TestData.NewHstDataset("B-0042", new DateTime(2024, 5, 6)));
			// Cutting the last two hex digits drops the final byte of the last sub dataset, so
			// parsing fails, Dataset stays null and at least one error is reported.
			CDLDatasetResp Resp = NewResp(strReply.Substring(0, strReply.Length - 2));

			Assert.False(Resp.SuccessfullyParsed);
			Assert.Null(Resp.Dataset);
			Assert.True(m_nParseErrors > 0);
		}
	}
}
