/*
 * Builds the history dataset shared by the archive and reply tests. Only the serial number and
 * storing time vary, so two calls with equal arguments give datasets with equal contents, which
 * the hash test relies on.
 */
using System;
using System.Collections.Generic;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.Tests
{
	/// <summary>A history dataset as the meter stores it: header and two sub datasets.</summary>
	internal static class TestData
	{
		public static CDataset NewHstDataset(string SerialNumber, DateTime StoringDateTime)
		{
			CDatasetHeaderHST Header = new CDatasetHeaderHST();
			Header.DatasetFineType = teNBM.HST;
			Header.DeviceProductName = "NBM-550";
			Header.DeviceSerialNumber = SerialNumber;
			Header.StoringDateTime = StoringDateTime;
			Header.ProbeProductName = "EF 0391";
			Header.ProbeSerialNumber = "P-77";
			Header.StandardName = "Safety A";
			Header.AutoZeroInterval = "15 min";
			Header.Unit = teNBM.V_m;
			Header.SampleRate = 8;
			Header.HistoryTimeScale = 6;
			Header.RssAct = 1.25f;
			List<CSubDataset> Subs = new List<CSubDataset>();
			// Sub dataset i gets 0.5 + i, 1.5 + i and 2.5 + i, so the second holds 1.5, 2.5 and
			// 3.5.
			for (int i = 0; i < 2; i++)
			{
				CSubDatasetHST Sub = new CSubDatasetHST();
				Sub.RssMin = 0.5f + i;
				Sub.RssAvg = 1.5f + i;
				Sub.RssMax = 2.5f + i;
				Sub.ZeroingFlag = teNBM.OFF;
				Subs.Add(Sub);
			}
			return new CDataset(Header, Subs);
		}
	}
}
