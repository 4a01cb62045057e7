/*
 * Builds 899 value/label pairs for values 2 to 900, each labelled with twice its value in minutes
 * as hh:mm; for example, 45 gives "01:30" and 900 gives "30:00".
 */
using Jalvanor.Datasets.NBM;


namespace Jalvanor.NBM_TS
{
    public static class CAverageTimes
    {
        public static CValueDisplayPair[] GetValueDisplayPairs()
        {
            int minutes;            // minutes in time period
            int hours;              // hours in time period

            CValueDisplayPair[] Pairs = new CValueDisplayPair[899];

            for (int i = 2; i <= 900; ++i)
            {
                minutes = 2 * i;
                hours = minutes / 60;
                minutes -= hours * 60;
                Pairs[i - 2] = new CValueDisplayPair(i, hours.ToString("00") + ":" + minutes.ToString("00"));
            }

            return Pairs;
        }
    }
}
