/*
 * Reads an hourly weather data set stored in a two-dimensional array and exposes it through named
 * values. Rows 0 to 3 hold the per-hour values returned by G, T, F and H. Columns 8760 to 8762
 * hold summary figures: error code, means, time zone, altitude, and start and end years.
 * SetMn7Hours must run before any accessor, because every accessor reads the array it stores in
 * hours.
 */
using System;

namespace QuareTix.MeteoSynModul
{
    public class Meteonorm7Hours : MeteonormData, IMeteonormHours
    {
        const int Steps = 8760;
        private mnd_70.mnd_class1.f8763_4s _data;
        private MeteonormHours oldOurs = new MeteonormHours();

        public override double ErrorCode
        {
            get
            {
                return Convert.ToDouble(hours.fd[0, 8761]);
            }
        }
        public double TZone
        {
            get
            {
                return Convert.ToDouble(hours.fd[1, 8762]);
            }
        }
        public int Alt
        {
            get
            {
                return Convert.ToInt16(hours.fd[2, 8762]);
            }
        }
        public override string ErrorMessage
        {
            get
            {
                // The code picks an entry of errorMsg by key; codes with no entry give the fixed
                // text.
                if (errorMsg.ContainsKey((int)ErrorCode))
                    return errorMsg[(int)hours.fd[0, 8761]];
                else
                    return "Unknown Error";
            }
        }
        public override int GEndYear
        {
            get
            {
                return Convert.ToInt16(hours.fd[3, Steps]);
            }
        }
        public override double GMean
        {
            get
            {
                // The stored value is scaled by 24 * 365 = 8760 hours, so a stored 0.5 gives 4380.
                return Convert.ToDouble(hours.fd[1, 8761] * 24 * 365);
            }
        }
        public override int GStartYear
        {
            get
            {
                return Convert.ToInt16(hours.fd[2, Steps]);
            }
        }
        public override double TMean
        {
            get
            {
                return Convert.ToDouble(hours.fd[2, 8761]);
            }
        }
        public double G(int i)
        {
            // Rounds half away from zero, so 2.5 gives 3 and -2.5 gives -3, where default banker's
            // rounding would give 2 and -2.
            return Math.Round(hours.fd[0, i] * 1.0, MidpointRounding.AwayFromZero);
        }
        public double T(int i)
        {
            return hours.fd[1, i];
        }
        public double F(int i)
        {
            return hours.fd[2, i];
        }
        public double H(int i)
        {
            return hours.fd[3, i];
        }

        public void SetMn7Hours(mnd_70.mnd_class1.f8763_4s data)
        {
            // The same array reference is kept in both _data and the inherited hours field.
            _data = hours = data;
        }
    }

}
