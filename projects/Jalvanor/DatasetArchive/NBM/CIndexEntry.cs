using System;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.DatasetArchive.NBM
{
	/// <summary>
	/// Index entry.
	/// </summary>
	public class CIndexEntry
	{
		/// <summary>
		/// The (shortened) 15 chars long device serial number.
		/// </summary>
		private string m_strDeviceSerialNumber;
		
		/// <summary>
		/// The flag, indicating whether a voice comment is available.
		/// </summary>
		private bool m_fVoiceCommentAvailable;
		
		/// <summary>
		/// The storing date and time.
		/// </summary>
		private DateTime m_StoringDateTime;

		/// <summary>
		/// The (shortened) 20 chars long text comment.
		/// </summary>
		private string m_strShortenedTextComment;
		
		/// <summary>
		/// The dataset type.
		/// </summary>
		private teNBM m_eDatasetType;

		/// <summary>
		/// The number of sub datasets.
		/// </summary>
		private int m_nCountOfSubDatasets;

		/// <summary>
		/// Initializes a new instance of the CIndexEntry class.
		/// </summary> 
		public CIndexEntry()
		{
		}

		/// <summary>
		/// Gets or sets the (shortened) 15 chars long device serial number.
		/// </summary>
		public string DeviceSerialNumber
		{
			get
			{
				return m_strDeviceSerialNumber;
			}
			set
			{
				m_strDeviceSerialNumber = value;
			}
		}

		/// <summary>
		/// Gets or sets the flag, indicating whether a voice comment is available.
		/// </summary>
		public bool VoiceCommentAvailable
		{
			get
			{					
				return m_fVoiceCommentAvailable;
			}
			set
			{
				m_fVoiceCommentAvailable = value;
			}
		}

		/// <summary>
		/// Gets or sets the storing date and time.
		/// </summary>
		public DateTime StoringDateTime
		{
			get
			{
				return m_StoringDateTime;
			}
			set
			{
				m_StoringDateTime = value;
			}
		}

		/// <summary>
		/// Gets or sets the (shortened) 20 chars long text comment.
		/// </summary>
		public string ShortenedTextComment
		{
			get
			{
				return m_strShortenedTextComment;
			}
			set
			{
				m_strShortenedTextComment = value;
			}
		}

		/// <summary>
		/// Gets or sets the dataset type.
		/// </summary>
		public teNBM DatasetType
		{
			get
			{
				return m_eDatasetType;
			}
			set
			{
				m_eDatasetType = value;
			}
		}

		/// <summary>
		/// Gets or sets the number of sub datasets.
		/// </summary>
		public int CountOfSubDatasets
		{
			get
			{
				return CDataset.GetCountSubDatasets(m_nCountOfSubDatasets, m_eDatasetType);
			}
			set
			{
				m_nCountOfSubDatasets = value;
			}
		}

	}
}
