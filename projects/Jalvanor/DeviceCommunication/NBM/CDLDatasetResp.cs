using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;

using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.DeviceCommunication.NBM
    {
    /// <summary>
    /// Reply to DL_DATA?. The reply text is "type,hexdata": the dataset type as its teNBM name and
    /// the dataset in the archive's binary layout (header, then the sub datasets, strings in
    /// Unicode) with two hex digits per byte. A damaged dataset is answered with the code 408.
    /// </summary>
    public class CDLDatasetResp : CResponse
        {
        public CDLDatasetResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd) : base(ResponseHandler, Cmd) { }

        private CDataset m_Dataset;

        private void Parse()
            {
            if (m_fParsed) return;
            try
                {
                // line breaks inside the hex data are dropped, as in the voice reply
                string resp = m_strResp.Replace("\r", string.Empty).Replace("\n", string.Empty).Replace(" ", string.Empty);
                int nKomma = resp.IndexOf(',');
                if (nKomma == -1 || (resp.Length - nKomma - 1) % 2 != 0)
                    {
                    ParseErrorHandler();
                    return;
                    }
                teNBM eType = (teNBM)Enum.Parse(typeof(teNBM), resp.Substring(0, nKomma));
                byte[] abData = new byte[(resp.Length - nKomma - 1) / 2];
                for (int i = 0; i < abData.Length; i++)
                    abData[i] = byte.Parse(resp.Substring(nKomma + 1 + 2 * i, 2), NumberStyles.HexNumber);

                BinaryReader reader = new BinaryReader(new MemoryStream(abData), Encoding.Unicode);
                CDatasetHeader Header = CDatasetHeader.NewDatasetHeader(eType, reader);
                if (Header == null)
                    {
                    ParseErrorHandler();
                    return;
                    }
                List<CSubDataset> SubDatasets = new List<CSubDataset>();
                while (reader.BaseStream.Position < reader.BaseStream.Length)
                    {
                    CSubDataset SubDataset = CSubDataset.NewSubDataset(Header.DatasetFineType, reader, Header.Version);
                    if (SubDataset == null)
                        {
                        ParseErrorHandler();
                        return;
                        }
                    SubDatasets.Add(SubDataset);
                    }
                m_Dataset = new CDataset(Header, SubDatasets);
                }
            catch
                {
                ParseErrorHandler();
                return;
                }
            m_fParsed = true;
            }

        public bool SuccessfullyParsed
            {
            get { Parse(); return m_fParsed; }
            }

        public bool IsDatasetCorrupt
            {
            get	// damaged dataset on AMC: the code alone, as hex data may end in the same digits
                { return m_strResp.IndexOf(',') < 0 && m_strResp.Trim().EndsWith("408"); }
            }

        public CDataset Dataset
            {
            get { Parse(); return m_Dataset; }
            }
        }
    }
