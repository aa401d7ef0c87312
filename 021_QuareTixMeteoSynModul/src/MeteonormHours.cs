/*
 * Wraps hourly weather tables of the mnd_70 library. MeteonormData holds the library's hour,
 * minute and import structures, maps numeric error codes to messages, and fills the 4 × 12 fd
 * block of the import structure with -999. MeteonormHours reads a four-row hours table in which
 * columns 0 to 8759 hold one value per hour and the columns just past the year hold single values
 * that the error code, year and mean properties read. SetMn7Hours builds that table as a copy of a
 * source table and keeps the source for the fields beyond the copy. SelraTorHours copies the first
 * 8760 hours into four separate double arrays.
 */
using System;
using mnd_70;
using static mnd_70.mnd_class1;
using QuareTix.Common;

namespace QuareTix.MeteoSynModul
{
    public abstract class MeteonormData : IMeteonormData
    {
        /// <summary>
        /// Public fields that callers or SetMn7Hours fill; the properties below read hours directly
        /// and throw if it has not been set.
        /// </summary>
        public f8763_4s hours;
        public impdata import;
        public f525602_4s minutes;
        /// <summary>
        /// Keys are float so that the float read from the table can be looked up without
        /// conversion.
        /// </summary>
        protected readonly System.Collections.Generic.Dictionary<float, string> errorMsg;

        public MeteonormData()
        {
            errorMsg = new System.Collections.Generic.Dictionary<float, string>();
            errorMsg.Add(0, "Kein Fehler");
            errorMsg.Add(1, "Interpolation nicht möglich");
            errorMsg.Add(2, "Generierung der Tageswerte der Globalstrahlung nicht möglich");
            errorMsg.Add(3, "Generierung der Stundenwerte der Globalstrahlung nicht möglich");
            errorMsg.Add(4, "Generierung der Minutenwerte der Globalstrahlung nicht möglich");
            errorMsg.Add(5, "Generierung der Diffusstrahlung nicht möglich");
            errorMsg.Add(6, "Generierung der Temperatur nicht möglich");
            errorMsg.Add(7, "Generierung der Windgeschwindigkeit nicht möglich");
            errorMsg.Add(8, "Generierung der Niederschlagsdaten nicht möglich");
            errorMsg.Add(9, "Generierung der relativen Feuchte nicht möglich");
            errorMsg.Add(10, "Generierung der langwelligen Strahlung nicht möglich");
            errorMsg.Add(11, "Generierung der Sonnenscheindauer nicht möglich");
            errorMsg.Add(12, "Meteodaten nicht gefunden");
            errorMsg.Add(101, "Wmo Station nicht gefunden");
            errorMsg.Add(-999, "Fehler MeteoDll");

            // Import-Variablen initialisieren
            this.import.Initialize();

            var iHour = 0;
            var iMonth = 0;

            // Both bounds are inclusive: rows 0 to 3 and months 0 to 11, so all 48 entries are
            // set.
            for (iHour = 0; iHour <= 3; iHour++)
            {
                for (iMonth = 0; iMonth <= 11; iMonth++)
                {
                    this.import.fd[iHour, iMonth] = -999;
                }
            }
        }

        public abstract double ErrorCode { get; }
        public abstract string ErrorMessage { get; }
        public abstract int GEndYear { get; }
        public abstract double GMean { get; }
        public abstract int GStartYear { get; }
        public abstract double TMean { get; }
    }

    public class MeteonormHours : MeteonormData, IMeteonormHours
    {
        private const int HoursInYear = 8760;
        private f8763_4s _Mn7Data;


        public int Alt
        {
            get
            {
                try
                {
                    // Convert.ToInt16 rounds a float to the nearest value, with ties going to the
                    // even one, and throws outside the Int16 range. Any exception, including one
                    // raised when no source table was set or its index is out of range, is
                    // replaced by the generic message.
                    return Convert.ToInt16(this._Mn7Data.fd[2, HoursInYear + 2]);
                }
                catch (Exception)
                {
                    throw new Exception("alt only in meteonorm 7");
                }
            }
        }

        public override double ErrorCode
        {
            // The error code is read from row 0 at column HoursInYear + 1, which is 8761.
            get { return Convert.ToDouble(this.hours.fd[0, HoursInYear + 1]); }
        }


        public override string ErrorMessage
        {
            get
            {
                // The lookup uses the exact float, so 12.0 matches key 12 but 12.5 matches nothing
                // and gives "Unknown Error".
                if (errorMsg.ContainsKey(this.hours.fd[0, HoursInYear + 1]))
                {
                    return errorMsg[this.hours.fd[0, HoursInYear + 1]];
                }
                else
                    return "Unknown Error";
            }
        }

        public override int GEndYear
        {
            // End year is read from row 3 at column 8760 and rounded to a whole number by ToInt16.
            get { return Convert.ToInt16(this.hours.fd[3, HoursInYear]); }
        }

        public override double GMean
        {
            // The value in row 1 at column 8761 is multiplied by 24 × 365 = 8760, e.g. 0.5 becomes
            // 4380.
            get { return Convert.ToDouble(this.hours.fd[1, HoursInYear + 1] * 24 * 365); }
        }

        public override int GStartYear
        {
            // Start year is read from row 2 at column 8760.
            get { return Convert.ToInt16(this.hours.fd[2, HoursInYear]); }
        }

        public override double TMean
        {
            get { return Convert.ToDouble(this.hours.fd[2, HoursInYear + 1]); }
        }

        public double TZone
        {
            get
            {
                try
                {
                    // Column HoursInYear + 2 lies past the 8762 columns copied into hours, so it
                    // is read from the kept source table.
                    return Convert.ToDouble(this._Mn7Data.fd[1, HoursInYear + 2]);
                }
                catch (Exception)
                {
                    throw new Exception("tzone not set.only in meteonorm 7");
                }
            }
        }

        /// <summary>
        /// F, G, H and T each return hour i from rows 2, 0, 3 and 1 of hours; no range check is
        /// made beyond that of the array.
        /// </summary>
        public double F(int i)
        {
            return hours.fd[2, i];
        }

        public double G(int i)
        {
            // Midpoints round away from zero: 2.5 becomes 3 and -2.5 becomes -3.
            return Math.Round(hours.fd[0, i] * 1, MidpointRounding.AwayFromZero);
        }

        public double H(int i)
        {
            return hours.fd[3, i];
        }

        public void SetMn7Hours(f8763_4s mn7Data)
        {
            _Mn7Data = mn7Data;
            // Each call replaces hours with a new 4 × 8762 table, so earlier data is dropped. The
            // loop's 8762 equals HoursInYear + 2, and the source must have at least that many
            // columns and four rows.
            hours = new f8763_4s { fd = new float[4, HoursInYear + 2] };
            // Stundenwerte der Elemente abfragen
            for (int i = 0; i < 8762; i++)
            {
                // Globalstrahlung Ih
                hours.fd[0, i] = mn7Data.fd[0, i];

                // Temperatur Ta
                hours.fd[1, i] = mn7Data.fd[1, i];

                // Windgeschwindigkeit FF
                hours.fd[2, i] = mn7Data.fd[2, i];

                // r.F RH
                hours.fd[3, i] = mn7Data.fd[3, i];
            }
        }

        public double T(int i)
        {
            return hours.fd[1, i];
        }
    }

    public class SelraTorHours
    {
        private const int HoursInYear = 8760;
        /// <summary>
        /// Each array holds exactly 8760 hours, so the summary columns past the year are not
        /// copied.
        /// </summary>
        private double[] _FF = new double[HoursInYear];
        private double[] _Gh = new double[HoursInYear];
        private double[] _RH = new double[HoursInYear];
        private double[] _Ta = new double[HoursInYear];


        public SelraTorHours(MeteonormHours meteo)
        {
            double globalsumme = 0;
            for (int i = 0; i < HoursInYear; i++)
            {
                // Total horizontal radiation
                Gh[i] = Math.Round(meteo.hours.fd[0, i] * 1, MidpointRounding.AwayFromZero);
                globalsumme += Gh[i];
                // Ambient temperature
                Ta[i] = meteo.hours.fd[1, i];

                // Windspeed
                FF[i] = meteo.hours.fd[2, i];

                // Relativ humidity
                RH[i] = meteo.hours.fd[3, i];
            }
        }

        /// <summary>
        /// The setters replace the whole array, so the values filled in by the constructor are lost
        /// after a set.
        /// </summary>
        public double[] FF
        {
            get { return _FF; }
            set { _FF = value; }
        }

        public double[] Gh
        {
            get { return _Gh; }
            set { _Gh = value; }
        }

        public double[] RH
        {
            get { return _RH; }
            set { _RH = value; }
        }

        public double[] Ta
        {
            get { return _Ta; }
            set { _Ta = value; }
        }
    }
}
