/*
 * Builds a DataTable of module power in percent over years, with one row per time step, using the
 * degradation model chosen on the module field. The linear model draws a straight line from 100 %
 * through the first point. The logarithmic model fits k·exp(-t/τ)+d so that it starts at 100 and
 * passes near both given points. An unknown model, or logarithmic data that fails CheckData,
 * yields a single row (0, 100).
 */
using System;
using System.Data;
using System.Linq;

namespace QuareTix.PV.Main.PvField
{
    public class Moduldegradation
    {
        #region Fields (2) 

        private ModuleArea fModulfeld;
        private Schrittweite m_gewaehlteSchrittweite;

        #endregion Fields 

        #region Constructors (1) 

        public Moduldegradation(ModuleArea anModulfeld, Schrittweite anGewaehlteSchrittweite)
        {
            this.Modulfeld = anModulfeld;
            this.m_gewaehlteSchrittweite = anGewaehlteSchrittweite;
        }

        #endregion Constructors 

        #region Properties (2) 

        public ModuleArea Modulfeld
        {
            get { return fModulfeld; }
            set { fModulfeld = value; }
        }
        private Schrittweite m_gewaehlteSchrittweite1
        {
            get { return m_gewaehlteSchrittweite; }
            set { m_gewaehlteSchrittweite = value; }
        }

        #endregion Properties 

        #region Methods (4) 

        // Public Methods (1) 

        public DataTable GenerateDataTable(int minMaxJahre)
        {
            // Jahr1/Verlust1 and Jahr2/Verlust2 are the two reference points. Only the first point
            // is used by the linear model.
            int x40 = Modulfeld.Jahr1.Value;
            double jahr1 = Modulfeld.Verlust1.Value;
            int x200 = Modulfeld.Jahr2.Value;
            double jahr2 = Modulfeld.Verlust2.Value;
            if (Modulfeld.IdxModuldegradation == ModuleArea.Moduldegradation.Linear)
            {
                // Inside GenerateLinearTable, x40 is minMaxJahre, x201 is Jahr1 and x39 is
                // Verlust1.
                return GenerateLinearTable(minMaxJahre, x40, jahr1);

            }
            else if (Modulfeld.IdxModuldegradation == ModuleArea.Moduldegradation.Logarithmisch)
            {
                if (Modulfeld.CheckData())
                {
                    // In GenerateLogarithmischTable, x40 is minMaxJahre, x201 is Jahr1, x4 is
                    // Jahr2, x39 is Verlust1 and x3 is Verlust2.
                    return GenerateLogarithmischTable(minMaxJahre, x40, x200, jahr1, jahr2);

                }
                else
                {
                    return new DataTable { Columns = { { "Jahre", typeof(double) }, { "Leistung", typeof(double) } }, Rows = { { 0.0, 100.0 } } };
                }
            }
            else
            {
                return new DataTable { Columns = { { "Jahre", typeof(double) }, { "Leistung", typeof(double) } }, Rows = { { 0.0, 100.0 } } };
            }
        }

        // Private Methods (3) 

        private DataTable GenerateLinearTable(int x40, int x201, double x39)
        {
            DataTable result = new DataTable();
            result.Columns.Add("Jahre", typeof(double));
            result.Columns.Add("Leistung", typeof(double));
            // Example: Jahr1 10 and Verlust1 90 give a slope of -1 per year, so year 5 is 95 %.
            double verlustpro = Berechne_SteigungExponent(x201, x39);
            double MaxJahr = Math.Max(x201, x40);
            // Rows run from 0 up to, but not including, the larger of Jahr1 and minMaxJahre. For
            // 25 years with monthly steps that is about 300 rows.
            for (double lf_jahr = 0.0; lf_jahr < MaxJahr; lf_jahr = lf_jahr + SchrittweiteInJahren)
            {
                double ly = verlustpro * lf_jahr + 100;

                // Keeps the line from going below 0 % once the slope carries it past the end.
                ly = Math.Max(0, ly);

                result.Rows.Add(new object[] { lf_jahr, ly });
            }
            return result;
        }

        private double SchrittweiteInJahren
        {
            get
            {
                // Jaehrlich and any other value fall through to a step of one year.
                if (m_gewaehlteSchrittweite1 == Schrittweite.Monatlich)
                {
                    return 1.0 / 12.0;
                }
                else if (m_gewaehlteSchrittweite1 == Schrittweite.HalbJaehrlich)
                {
                    return 0.5;
                }
                else return 1.0;
            }
        }
        private double Berechne_SteigungExponent(int Jahre, double Verlust)
        {
            // Zero years return 0 instead of dividing by zero, which keeps the linear curve flat
            // at 100 %.
            if (Jahre == 0) return 0d;
            return (Verlust - 100) / (Jahre * 1.0);
        }

        private double Berechne_zeitkonstante(double ak, double b, double x4, double x3)
        {
            if (ak == 0) ak = 0.001;
            
            // Solves k·exp(-x4/τ)+b = x3 for τ, so the curve passes through the second point. The
            // zero guard above avoids dividing by a zero amplitude.
            double ret = -x4 / (Math.Log((-b + x3) / ak, Math.E));
            
            return ret;
        }

        private DataTable GenerateLogarithmischTable(int x40, int x201, int x4, double x39, double x3)
        {
            DataTable result = new DataTable();
            result.Columns.Add("Jahre", typeof(double));
            result.Columns.Add("Leistung", typeof(double));
            // With k + d = 100 the curve starts at 100 %. The loop below moves both by 0.1 in
            // opposite directions, so their sum stays 100.
            double k = 100.0 - x39;
            double d = x39;
            double oldzeit;
            double zeit;
            double fehler = double.MaxValue;
            // Amplitude and offset shift by 0.1 until the curve meets the first point within 0.1,
            // then the time constant is recomputed until the second point is also met within 0.1;
            // if the points cannot both be met, the loop stops once the gap no longer shrinks.
            do
            {
                oldzeit = Berechne_zeitkonstante(k, d, x4, x3);
                double ly = k * Math.Exp(-x201 / oldzeit) + d;
                while (Math.Abs(ly - x39) > 0.1)
                {
                    d -= 0.10;
                    k += 0.10;
                    ly = k * Math.Exp(-x201 / oldzeit) + d;
                }

                // This holds the curve's value at Jahr2, which is compared with Verlust2.
                zeit = k * Math.Exp((-x4 / oldzeit)) + d;
                if (!(Math.Abs(zeit - x3) < fehler)) break;
                fehler = Math.Abs(zeit - x3);
            } while (Math.Abs(zeit - x3) > 0.10);
            double MaxJahr = Math.Max(x201, x40);
            for (double lf_jahr = 0.0; lf_jahr < MaxJahr; lf_jahr = lf_jahr + SchrittweiteInJahren)
            {
                double ly = k * Math.Exp(-lf_jahr / oldzeit) + d;
                // Year 0 is forced to exactly 100 so that rounding from the fit does not show
                // there.
                if (lf_jahr == 0) ly = 100;
                result.Rows.Add(new object[] { lf_jahr, ly });
            }
            return result;
        }

        #endregion Methods 

        #region Nested Classes (1) 

        public enum Schrittweite
        {
            HalbJaehrlich = 0,
            Jaehrlich = 1,
            Monatlich = 2,
        }

        #endregion Nested Classes 
    }
}
