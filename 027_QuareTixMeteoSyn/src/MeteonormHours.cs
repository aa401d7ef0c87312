/*
 * Wraps the hourly result array returned by the Meteonorm DLL. SetMn7Hours must be called before
 * any member is read: it keeps the raw array and copies rows 0 to 3 of indices 0 to 8761 into
 * hours. G, T, F and H read per-hour values from rows 0 to 3. Indices 8760 and 8761 hold summary
 * values (years, error code, means), while altitude and time zone come from index 8762 of the raw
 * array.
 */
using System;
using mnd_70;

namespace QuareTix.MeteoSyn
{
    public class MeteonormHours : MeteonormData
    {
        /// <summary>
        /// The slots at indices 8760, 8761 and 8762 hold summary values after the hourly ones.
        /// </summary>
        private const int HOURS01JAN01 = 8760; //anzahl hours im jahr 
        private mnd_class1.f8763_4s mn7Data;

        public int Alt
        {
            get
            {
                try
                {
                    // Index 8762 lies past the copy made in SetMn7Hours, so it is read from the
                    // raw array. A value outside the Int16 range throws and is rethrown with a
                    // German message.
                    return Convert.ToInt16(mn7Data.fd[2, HOURS01JAN01 + 2]);
                }
                catch (Exception)
                {
                    throw new Exception("Höhe konnte nicht gelesen werden.");
                }
            }
        }

        public override double ErrorCode
        {
            get { return Convert.ToDouble(hours.fd[0, HOURS01JAN01 + 1]); }
        }

        public override string ErrorMessage
        {
            get
            {
                // Keys are floats, so the stored code must match a table entry exactly; any other
                // code gives the fallback text.
                if (errorMsg.ContainsKey(hours.fd[0, HOURS01JAN01 + 1]))
                    return errorMsg[hours.fd[0, HOURS01JAN01 + 1]];
                return "unexpected error.";
            }
        }

        public override int GEndYear
        {
            get { return (Convert.ToInt16(hours.fd[3, HOURS01JAN01])); }
        }

        public override double GMean
        {
            // Scales the mean in slot 8761 by the hours in a year; for example 0.5 becomes
            // 0.5*24*365 = 4380.
            get { return Convert.ToDouble((hours.fd[1, HOURS01JAN01 + 1]*24*365)); }
        }

        public override int GStartYear
        {
            get { return (Convert.ToInt16(hours.fd[2, HOURS01JAN01])); }
        }

        public override double TMean
        {
            get { return Convert.ToDouble(hours.fd[2, HOURS01JAN01 + 1]); }
        }

        public double TZone
        {
            get
            {
                try
                {
                    return Convert.ToDouble(mn7Data.fd[1, HOURS01JAN01 + 2]);
                }
                catch (Exception)
                {
                    throw new Exception("Zeitzone konnte nicht gelesen werden.");
                }
            }
        }

        public double F(int i)
        {
            return hours.fd[2, i];
        }

        public double G(int i)
        {
            // Rounds halves away from zero, so 2.5 becomes 3 rather than 2.
            return Math.Round(hours.fd[0, i]*1, MidpointRounding.AwayFromZero);
        }

        public double H(int i)
        {
            return hours.fd[3, i];
        }

        public void SetMn7Hours(mnd_class1.f8763_4s mn7Data)
        {
            this.mn7Data = mn7Data;
            // A width of 8762 covers the 8760 hours plus the two summary slots.
            hours = new mnd_class1.f8763_4s {fd = new float[4, HOURS01JAN01 + 2]};
            for (var i = 0; i < HOURS01JAN01 + 2; i++)
            {
                hours.fd[0, i] = mn7Data.fd[0, i];
                hours.fd[1, i] = mn7Data.fd[1, i];
                hours.fd[2, i] = mn7Data.fd[2, i];
                hours.fd[3, i] = mn7Data.fd[3, i];
            }
        }

        public double T(int i)
        {
            return hours.fd[1, i];
        }
    }
}
