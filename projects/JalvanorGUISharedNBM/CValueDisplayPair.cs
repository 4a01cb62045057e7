/*
 * Pairs a boxed value with its display text, for use as a list or combo item.
 */
using System;

namespace Jalvanor.NBM_TS
{
    public class CValueDisplayPair
    {
        System.ValueType m_Val;
        string m_DispString;
        public CValueDisplayPair(System.ValueType Val, string DispString)
        {
            m_Val = Val;
            m_DispString = DispString;
        }
        public System.ValueType Value { get { return m_Val; } }
        public string DisplayString { get { return m_DispString; } }
        /// <summary>
        /// List controls call ToString, so items show the display text.
        /// </summary>
        public override string ToString()
        {
            return m_DispString;
        }
    }
}
