/*
 * Carries one single-precision maximum and one teNBM value as the type-specific part of a
 * CSubDataset. The stream constructor reads them after storing the version, and the serializer
 * writes them back in the same order.
 */
using System;
using System.IO;

using Jalvanor.Constants;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.Datasets.NBM
{
	//****************************************************************
	/// <summary>
	/// Die Klasse enthält spezifische Zusatzdaten des CSubdatasets.
	/// </summary>
	public class CSubDatasetWPH : CSubDataset
	{
		private float m_rRssMax;
		private teNBM m_eSubOverdrivenMax;

		//================================================================
		/// <Summary>
		/// Leerer Defaultkonstruktor.
		/// </Summary>
		public CSubDatasetWPH()
		{
		}

		//================================================================
		/// <Summary>
		/// Konstruktor mit in der Verantwortung liegender exceptionsicherer Übergabe.
		/// </Summary>
		/// <param name="SourceStream">Stream mit den Rohdaten</param>
		public CSubDatasetWPH(BinaryReader SourceStream, int Version)
		{
			m_nVersion = Version;
			DeserializeFromStream(SourceStream);
		}

		public float RssMax
		{
			set { SetSingle(ref m_rRssMax, value); }
			get { return m_rRssMax; }
		}

		public teNBM OverdrivenMax
		{
			set { SetEnum(ref m_eSubOverdrivenMax, value); }
			get { return m_eSubOverdrivenMax; }
		}

		//================================================================
		protected override void SerializeSpecialPart(BinaryWriter bw)
		{
			bw.Write(m_rRssMax);
			// The layout is a 4-byte float followed by the enum name as a length-prefixed string,
			// and DeserializeSpecialPart must read exactly this order.
			bw.Write(m_eSubOverdrivenMax.ToString());
		}

		protected override void DeserializeSpecialPart(BinaryReader br)
		{
			m_rRssMax = br.ReadSingle();

			string tmpString = br.ReadString();
			// This throws ArgumentException when the stored text matches no teNBM name or number.
			m_eSubOverdrivenMax =
				(teNBM)(Enum.Parse(typeof(teNBM), tmpString));
		}
	}
}
