/*
 * Carries one temperature request and its result: the source type and sub-type to read, parallel
 * name and value lists, their entry count and a success flag. The readers clear and refill the
 * lists in place and set the count and flag.
 */
using System.Windows.Forms;
using System.Collections;

namespace FanduinaV3CS
{
	public class ExThermoEnumArgs
	{
        public bool Success
        {
            get;
            set;
        }

        public int FicNum
        {
            get;
            set;
        }

        public int ThmNum
        {
            get;
            set;
        }

        public int ExThermoType
        {
            get;
            set;
        }
        public int ExThermoCount
        {
            get;
            set;
        }

        public int ExtSoftType
        {
            get;
            set;
        }

        /// <summary>
        /// Parallel to ExThermoValue: entry k of one names entry k of the other. Readers add
        /// strings here and doubles there.
        /// </summary>
        public ArrayList ExThermoName
        {
            get;
            set;
        }
        public ArrayList ExThermoValue
        {
            get;
            set;
        }

        /// <summary>
        /// Sets only the source type; the sub-type stays 0.
        /// </summary>
        public ExThermoEnumArgs(int val1)
        {
            Success = false;
            FicNum = 0;
            ThmNum = 0;
            ExThermoType = val1;
            ExThermoCount = 0;
            ExtSoftType = 0;
            ExThermoName = new ArrayList();
            ExThermoValue = new ArrayList();
        }

        public ExThermoEnumArgs(int val1, int val2)
        {
            Success = false;
            FicNum = 0;
            ThmNum = 0;
            ExThermoType = val1;
            ExThermoCount = 0;
            ExtSoftType = val2;
            ExThermoName = new ArrayList();
            ExThermoValue = new ArrayList();
        }

	}
}
