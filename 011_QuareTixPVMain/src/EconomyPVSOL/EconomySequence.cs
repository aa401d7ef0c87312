/*
 * Holds one series of monthly values over a calculation time frame and offers sums over it. There
 * are three: the first twelve months, twelve months from the first non-zero month, and all months.
 */
namespace QuareTix.PV.Main.EconomyPVSOL
{
    public class EconomySequence
    {

        /// <summary>
        /// Constructs an EconomySequence with an uninitialized array.
        /// </summary>
        /// <param name="timeFrameInMonths"></param>
        public EconomySequence(int timeFrameInMonths)
        {
            // Every entry starts at 0, the default for a new double array.
            Monthly = new double[timeFrameInMonths];
        }

        /// <summary>
        /// Monthly values
        /// </summary>
        public double[] Monthly { get; set; }

        /// <summary>
        /// Summary of the first twelve months.
        /// </summary>
        public double FirstYear
        {
            get
            {
                double ret = 0;
                // Needs at least twelve entries; a shorter or null array yields 0 rather than a
                // partial sum.
                if (Monthly != null && Monthly.Length > 11)
                {
                    for (int i = 0; i < 12; ++i)
                    {
                        ret += Monthly[i];
                    }
                }
                return ret;
            }
        }

        /// <summary>
        /// Sums twelve months starting at the first non-zero entry, so leading zero months are
        /// skipped. Once summing has begun, later zeros still count toward the twelve. Example: [0,
        /// 0, 5, 0, 3, …] sums indices 2 to 13. If fewer than twelve months follow the start, it
        /// sums the rest. An all-zero array gives 0.
        /// </summary>
        public double FirstYearWithPayout
        {
            get
            {
                double ret = 0;
                int payoutMonth = 0;
                bool continueSum = false;
                if (Monthly != null && Monthly.Length > 11)
                {
                    for (int i = 0; i < Monthly.Length && payoutMonth < 12; ++i)
                    {
                        if (Monthly[i] == 0 && !continueSum) continue;
                        else
                        {
                            continueSum = true;
                            payoutMonth++;
                            ret += Monthly[i];
                        }
                    }
                }
                return ret;
            }
        }

        /// <summary>
        /// Summary of Monthly entries.
        /// </summary>
        public double Total
        {
            get
            {
                double ret = 0;
                // A null array gives 0; otherwise every entry is added, with no twelve-month
                // limit.
                if (Monthly != null)
                {
                    for (int i = 0; i < Monthly.Length; ++i)
                    {
                        ret += Monthly[i];
                    }
                }
                return ret;
            }
        }
    }
}
