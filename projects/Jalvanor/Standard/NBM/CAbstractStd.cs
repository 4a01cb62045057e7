/*
 * Describes standards as two lists of frequency segments, one for the E field and one for the H
 * field, each segment holding a frequency, a value and a steepness. CAbstractStnd holds the shared
 * name, both lists and one frequency per field. CStandard reads that frequency as the start of the
 * range, with each segment's frequency marking where the segment ends. CStandardSRM reads it as
 * the stop of the range, with each segment's frequency marking where the segment begins. The cross
 * constructors convert between the two forms by sorting the source and shifting every frequency
 * one segment over, and the copy constructors duplicate each segment.
 */
using System;
using System.Collections.Generic;

namespace Jalvanor.Standard.NBM
{
    /// <summary>
    /// Segments order by Frequency alone, which the Sort methods rely on. Value and Steepness are
    /// ignored, so equal frequencies compare as 0, and List.Sort may leave such segments in any
    /// order.
    /// </summary>
    public class CStandardSegment : IComparable<CStandardSegment>
    {
        private double m_dFrequency;
        private float m_rValue;
        private float m_rSteepness;

        public CStandardSegment()
        {
        }
        /// <summary>
        /// Copies all three fields so the new segment can change without affecting the source.
        /// </summary>
        public CStandardSegment(CStandardSegment Segment)
            :this()
        {
            m_dFrequency = Segment.m_dFrequency;
            m_rValue = Segment.m_rValue;
            m_rSteepness = Segment.m_rSteepness;
        }

        #region IComparable<CStandardSegment> Members

        public int CompareTo(CStandardSegment other)
        {
            if (m_dFrequency < other.m_dFrequency) { return -1; }
            else if (m_dFrequency > other.m_dFrequency) { return 1; }
            else { return 0; }
        }

        #endregion

        #region Properties
        public double Frequency { get { return m_dFrequency; } set { m_dFrequency = value; } }
        public float Value { get { return m_rValue; } set { m_rValue = value; } }
        public float Steepness { get { return m_rSteepness; } set { m_rSteepness = value; } }
        #endregion
    }

    public abstract class CAbstractStnd
    {
        public string StandardName 
        { 
            get 
            { 
                return m_strStandardName; 
            }
            set
            {
                // Null becomes empty, and anything longer than MaxLengthStndName is cut to its
                // first 30 characters, so a 35-character name keeps characters 0 to 29.
                string strReform = string.Empty;
                if (value != null)
                {
                    strReform = value;
                    if (strReform.Length > MaxLengthStndName)
                    {
                        strReform = strReform.Remove(MaxLengthStndName, strReform.Length - MaxLengthStndName);
                    }
                }
                m_strStandardName = strReform;
            }
        }

        public const int MaxLengthStndName = 30;
        protected string m_strStandardName = string.Empty;

        protected List<CStandardSegment> m_lEFieldSegments = new List<CStandardSegment>(10);
        protected List<CStandardSegment> m_lHFieldSegments = new List<CStandardSegment>(10);

        /// <summary>
        /// Shared per-field frequency: the start frequency in CStandard and the stop frequency in
        /// CStandardSRM.
        /// </summary>
        protected double m_dEFreq;
        protected double m_dHFreq;

        protected CAbstractStnd()
        {
        }

        public int EFieldSegmentsCount { get { return m_lEFieldSegments.Count; } }
        public int HFieldSegmentsCount { get { return m_lHFieldSegments.Count; } }

        public void SortEFieldSegments() { m_lEFieldSegments.Sort(); }
        public void SortHFieldSegments() { m_lHFieldSegments.Sort(); }

        public CStandardSegment GetEFieldSegment(int Index) { return m_lEFieldSegments[Index]; }
        public CStandardSegment GetHFieldSegment(int Index) { return m_lHFieldSegments[Index]; }

        public void AddEFieldSegment(CStandardSegment Segment) { m_lEFieldSegments.Add(Segment); }
        public void AddHFieldSegment(CStandardSegment Segment) { m_lHFieldSegments.Add(Segment); }

        public void RemoveEFieldSegmentAt(int Index) { m_lEFieldSegments.RemoveAt(Index); }
        public void RemoveHFieldSegmentAt(int Index) { m_lHFieldSegments.RemoveAt(Index); }

    }

    public class CStandard : CAbstractStnd
    {
        public CStandard()
        {
            m_dEFreq = 1000;
            m_dHFreq = 1000;
        }
        /// <summary>
        /// Copies the name, both frequencies and a new copy of every segment. A null source leaves
        /// an empty name, empty lists and both frequencies at 0, because the default constructor is
        /// not chained.
        /// </summary>
        public CStandard(CStandard Standard)
        {
            if (Standard == null) { return; }
            m_strStandardName = Standard.m_strStandardName;
            m_dEFreq = Standard.m_dEFreq;
            m_dHFreq = Standard.m_dHFreq;
            foreach (CStandardSegment sg in Standard.m_lEFieldSegments)
            {
                m_lEFieldSegments.Add(new CStandardSegment(sg));
            }
            foreach (CStandardSegment sg in Standard.m_lHFieldSegments)
            {
                m_lHFieldSegments.Add(new CStandardSegment(sg));
            }
        }

        /// <summary>
        /// Sorts the source's lists in place before reading them. Each SRM segment begins at its
        /// own frequency. Here each segment is stored with the frequency where it ends, taken from
        /// the next SRM segment or, for the last one, from the SRM stop frequency, and the first
        /// SRM frequency becomes the start. Example: SRM segments at 10, 20 and 50 with stop 100
        /// give start 10 and segments at 20, 50 and 100, carrying the values of the 10, 20 and 50
        /// segments.
        /// </summary>
        public CStandard(CStandardSRM Standard)
        {
            if (Standard == null) { return; }
            Standard.SortEFieldSegments();
            Standard.SortHFieldSegments();

            this.m_strStandardName = Standard.StandardName;
            int nCount = Standard.EFieldSegmentsCount;

            CStandardSegment cs;
            // An empty source list still yields one segment, running from a start of 1000 to the
            // source's stop frequency, with value 27.5 and steepness 0.
            if (nCount == 0)
            {
                EStartFrequency = 1000;
                cs = new CStandardSegment();
                cs.Frequency = Standard.EStopFrequency;
                cs.Value = 27.5f;
                cs.Steepness = 0f;
                m_lEFieldSegments.Add(cs);
            }
            else
            {
                EStartFrequency = Standard.GetEFieldSegment(0).Frequency;
                for (int i = 0; i < nCount; i++)
                {
                    cs = new CStandardSegment();
                    if (i == nCount - 1) { cs.Frequency = Standard.EStopFrequency; }
                    else { cs.Frequency = Standard.GetEFieldSegment(i + 1).Frequency; }
                    cs.Value = Standard.GetEFieldSegment(i).Value;
                    cs.Steepness = Standard.GetEFieldSegment(i).Steepness;
                    m_lEFieldSegments.Add(cs);
                }
            }

            nCount = Standard.HFieldSegmentsCount;
            // Same conversion as for the E field above, applied to the H field.
            if (nCount == 0)
            {
                HStartFrequency = 1000;
                cs = new CStandardSegment();
                cs.Frequency = Standard.HStopFrequency;
                cs.Value = 27.5f;
                cs.Steepness = 0f;
                m_lHFieldSegments.Add(cs);
            }
            else
            {
                HStartFrequency = Standard.GetHFieldSegment(0).Frequency;
                for (int i = 0; i < nCount; i++)
                {
                    cs = new CStandardSegment();
                    if (i == nCount - 1) { cs.Frequency = Standard.HStopFrequency; }
                    else { cs.Frequency = Standard.GetHFieldSegment(i + 1).Frequency; }
                    cs.Value = Standard.GetHFieldSegment(i).Value;
                    cs.Steepness = Standard.GetHFieldSegment(i).Steepness;
                    m_lHFieldSegments.Add(cs);
                }
            }
        }
        public double EStartFrequency { get { return m_dEFreq; } set { m_dEFreq = value; } }
        public double HStartFrequency { get { return m_dHFreq; } set { m_dHFreq = value; }}
    }

    public class CStandardSRM : CAbstractStnd
    {
        public CStandardSRM()
        {
            m_dEFreq = 100000000000;
            m_dHFreq = 100000000000;
        }
        /// <summary>
        /// Deep copy like CStandard's copy constructor; a null source leaves both frequencies at 0
        /// instead of the parameterless default.
        /// </summary>
        public CStandardSRM(CStandardSRM Standard)
        {
            if (Standard == null) { return; }
            m_strStandardName = Standard.m_strStandardName;
            m_dEFreq = Standard.m_dEFreq;
            m_dHFreq = Standard.m_dHFreq;
            foreach (CStandardSegment sg in Standard.m_lEFieldSegments)
            {
                m_lEFieldSegments.Add(new CStandardSegment(sg));
            }
            foreach (CStandardSegment sg in Standard.m_lHFieldSegments)
            {
                m_lHFieldSegments.Add(new CStandardSegment(sg));
            }
        }


        /// <summary>
        /// The reverse of CStandard(CStandardSRM). After the source is sorted in place, the last
        /// segment's frequency becomes the stop frequency, and each segment takes the previous
        /// segment's frequency as its start, with the first taking the source start. Example: start
        /// 10 with segments at 20, 50 and 100 gives stop 100 and segments at 10, 20 and 50, so a
        /// round trip restores the original frequencies.
        /// </summary>
        public CStandardSRM(CStandard Standard)
        {
            if (Standard == null) { return; }
            Standard.SortEFieldSegments();
            Standard.SortHFieldSegments();

            this.m_strStandardName = Standard.StandardName;
            int nCount = Standard.EFieldSegmentsCount;

            CStandardSegment cs;
            // An empty source list yields one segment starting at the source's start frequency,
            // with value 27.5, steepness 0 and a stop of 100000000000.
            if (nCount == 0)
            {
                EStopFrequency = 100000000000;
                cs = new CStandardSegment();
                cs.Frequency = Standard.EStartFrequency;
                cs.Value = 27.5f;
                cs.Steepness = 0f;
                m_lEFieldSegments.Add(cs);
            }
            else
            {
                EStopFrequency = Standard.GetEFieldSegment(nCount - 1).Frequency;
                for (int i = 0; i < nCount; i++)
                {
                    cs = new CStandardSegment();
                    if (i == 0) { cs.Frequency = Standard.EStartFrequency; }
                    else { cs.Frequency = Standard.GetEFieldSegment(i - 1).Frequency; }
                    cs.Value = Standard.GetEFieldSegment(i).Value;
                    cs.Steepness = Standard.GetEFieldSegment(i).Steepness;
                    m_lEFieldSegments.Add(cs);
                }
            }

            // Same conversion as for the E field, applied to the H field.
            nCount = Standard.HFieldSegmentsCount;
            if (nCount == 0)
            {
                HStopFrequency = 100000000000;
                cs = new CStandardSegment();
                cs.Frequency = Standard.HStartFrequency;
                cs.Value = 27.5f;
                cs.Steepness = 0f;
                m_lHFieldSegments.Add(cs);
            }
            else
            {
                HStopFrequency = Standard.GetHFieldSegment(nCount - 1).Frequency;
                for (int i = 0; i < nCount; i++)
                {
                    cs = new CStandardSegment();
                    if (i == 0) { cs.Frequency = Standard.HStartFrequency; }
                    else { cs.Frequency = Standard.GetHFieldSegment(i - 1).Frequency; }
                    cs.Value = Standard.GetHFieldSegment(i).Value;
                    cs.Steepness = Standard.GetHFieldSegment(i).Steepness;
                    m_lHFieldSegments.Add(cs);
                }
            }

        }

        public double EStopFrequency { get { return m_dEFreq; } set { m_dEFreq = value; } }
        public double HStopFrequency { get { return m_dHFreq; } set { m_dHFreq = value; } }

    }
}
