#region using

using System;

#endregion

namespace QuareTix.SimulationElectricalSystems
{
   /// <summary>
   /// PV cell diode model with parallel resistance.
   /// </summary>
   public class IU1DiodeModel : IUDiodeModel
   {
      /// <summary>
      /// Model parameter.
      /// </summary>
      public class ModelParameter
      {
         /// <summary>
         /// C1.
         /// </summary>
         public static double C1;

         /// <summary>
         /// C2.
         /// </summary>
         public static double C2;

         /// <summary>
         /// Cs.
         /// </summary>
         public static double Cs;

         /// <summary>
         /// Output resistance [Ohm] resp. shunt resistance [Ohm/cm^2] of the whole module at standard test conditions (STC).
         /// Rs0 calculated (not retrieved from datasheet)
         /// </summary>
         public static double RsSTC;

         /// <summary>
         /// Parallel resistance (leakage resistance) [Ohm].
         /// </summary>
         public static double RpSTC;

         /// <summary>
         /// Photo current [A] at standard testing conditions (STC).
         /// </summary>
         public static double IphSTC;

         /// <summary>
         /// Reverse saturation current [A] at standard test conditions (STC).
         /// </summary>
         public static double IsSTC;

         /// <summary>
         /// Ideality factor [-].
         /// </summary>
         public static double M;

         /// <summary>
         /// Band gap energy of the PN junction in Joule.
         /// </summary>
         public static double EGap;

         /// <summary>
         /// Kassels parameter.
         /// </summary>
         public static double Kassel;
      }

      #region Methoden

      /// <summary>
      /// Calculates the model parameters (resistances, currents and coefficients) from the given STC data.
      /// </summary>
      /// <param name="uocSTC">Uoc [V] of the whole series connection (i.e. module) under standard test conditions (STC) (current=0).</param>
      /// <param name="iscSTC">Isc [A] of the whole series connection (i.e. module) under STC (voltage=0).</param>
      /// <param name="umppSTC">Umpp [V] of the whole series connection (i.e. module) under STC.</param>
      /// <param name="imppSTC">MPP-current [A] of the whole series connection (i.e. module) under STC.</param>
      /// <param name="alphaI">Temperature coefficient of the short circuit current Isc.</param>
      /// <param name="nrOfCells">Number of cells of the module.</param>
      /// <param name="nrOfStrings">Number of strings of the module.</param>
      /// <param name="m">Emission coefficient.</param>
      /// <param name="eGap">Band gap energy of the PN junction.</param>
      /// <param name="kassel">Kassels parameter.</param>

      public static bool CalcutateStandardParameters(double uocSTC, double iscSTC, double umppSTC, double imppSTC, double alphaI, double nrOfCells, double nrOfStrings,
                                                   double m, double eGap, double kassel)
      {
         // All fitting below works on per-cell voltage and per-string current, not on module
         // values.
         double uoc = UocSTCmodule2cellMiddle(uocSTC, nrOfCells, nrOfStrings);
         double ump = UocSTCmodule2cellMiddle(umppSTC, nrOfCells, nrOfStrings);
         double isc    = CurrentPerString(iscSTC, nrOfStrings);
         double imp    = CurrentPerString(imppSTC, nrOfStrings);
         // Convert band gap from electron volts to joule.
         eGap *= 1.602176565e-19;

         // Order matters: Rp needs Rs, Is needs Rs and Rp, Iph needs Is, and C1 needs Iph and C2.
         ModelParameter.RsSTC = CalcRsIteration(uoc, isc, ump, imp, m);

         ModelParameter.RpSTC = CalcRpIteration(uoc, isc, ump, imp, ModelParameter.RsSTC, m);

         ModelParameter.IsSTC = CalcIsIteration(uoc, isc, ump, imp, ModelParameter.RsSTC, ModelParameter.RpSTC, m);

         ModelParameter.IphSTC = CalcIphIteration(uoc, isc, ump, imp, ModelParameter.IsSTC, ModelParameter.RsSTC, ModelParameter.RpSTC, m);

         ModelParameter.Cs = CalcCsIteration(ModelParameter.IsSTC, m, eGap, kassel);

         // C2 is isc*alphaI/1000, the temperature slope of photo current per W/m².
         ModelParameter.C2 = PhotoMod(isc, alphaI);

         ModelParameter.C1 = C1Berechnung(ModelParameter.IphSTC, ModelParameter.C2);
         // Results are stored in static fields shared by all callers, so each call overwrites the
         // previous module's parameters; the method always returns true.
         return true;
      }

      /// <summary>
      /// Calculates the output current of the diode model through Newton iteration.
      /// </summary>
      /// <param name="eIi">Initial value for diode current in A.</param>
      /// <param name="eU0">Initial value for UOC in V.</param>
      /// <param name="eUt">Temperature voltage in V.</param>
      /// <param name="photoCurrent">Photo current in A.</param>
      /// <param name="eIs">Saturation current at operating point.</param>
      /// <param name="m">Ideality factor.</param>
      /// <param name="eRs">Estimated resistance Rs in Ohm.</param>
      /// <param name="eRp">Shunt resistance Rp in Ohm.</param>
      /// <returns>Output current of the diode model in A.</returns>
      public static double Iterate(double eIi, double eU0, double eUt, double photoCurrent, double eIs, double m, double eRs, double eRp)
      {
         // Newton iteration on the voltage at the fixed current eIi, despite the summary saying it
         // returns a current.
         double uoc = eU0;
         double uocLast = -1000;
         for (int i = 0; i < MaxIterations; i++)
         {
            double f = photoCurrent - eIs * Math.Exp((uoc + eRs * eIi) / (m * eUt)) - (uoc + eIi * eRs) / eRp - eIi;
            double ableitungUoc = -eIs / (m * eUt) * Math.Exp((uoc + eRs * eIi) / (m * eUt)) - 1 / eRp;
            uocLast = uoc - f/ableitungUoc;
            if (Math.Abs(uocLast - uoc) < Accuracy)
            {
               break;
            }
            uoc = uocLast;
         }
         // If MaxIterations runs out without convergence, the last Newton estimate is returned
         // anyway.
         return uocLast;
      }

      /// <summary>
      /// Calculates an approximative initial value for Rs0.
      /// </summary>
      /// <param name="uoc">Uoc of the whole series connection (i.e. module) under standard test conditions [STC] (current=0).</param>
      /// <param name="isc">Isc of the whole series connection (i.e. module) under STC (voltage=0).</param>
      /// <param name="ump">Umpp of the whole series connection (i.e. module) under STC.</param>
      /// <param name="imp">MPP-current of the whole series connection (i.e. module) under STC.</param>
      /// <param name="m">Emission coefficient.</param>
      /// <returns>Initial value of Rs0.</returns>
      internal static double CalcRsIteration(double uoc, double isc, double ump, double imp, double m)
      {
         double rs;
         try
         {
            rs = CalcRsIterationFirstApproach(uoc, isc, ump, imp, m, 0);
         }
         catch (Exception)
         {
            return CalcRsIterationSecondApproach(uoc, isc, ump, imp, m);
         }
         // The first approach signals failure with NaN or an implausible Rs above 0.2 Ohm; the
         // coarse search then supplies a start value for a second Newton run.
         if (Double.IsNaN(rs) || rs > 0.2)
         {
            rs = CalcRsIterationSecondApproach(uoc, isc, ump, imp, m);
            rs = CalcRsIterationFirstApproach(uoc, isc, ump, imp, m, rs);
         }
         return rs;
      }

      internal static double CalcRsIterationFirstApproach(double uoc, double isc, double ump, double imp, double m, double Rs)
      {
         double RsLast = Rs;
         double RsWert = Rs;

         double ve = 1.602176565e-19;
         double bo = 1.3806488e-23;
         double To = 298.15;
         // All exponentials use the fixed STC temperature 298.15 K.
         double An1 = Math.Exp(ve * uoc / (m * bo * To)) - 1;
         for (int i = 0; i < MaxIterations; i++)
         {
            double mkT = m * bo * To;
            double expSc = Math.Exp(ve * isc * RsWert / mkT);
            double expMpp = Math.Exp(ve * (ump + imp * RsWert) / mkT);
            double factor = ve * ump / mkT + 1;
            double dSc = -expSc + An1 + 1;
            double dMpp = -expMpp + An1 + 1;
            double c1 = mkT * dSc * dSc;
            double c2 = mkT * dSc;
            double uD = uoc - isc * RsWert;
            double fAn = An1 - factor * (expMpp - 1);
            double uR = uoc - ump - imp * RsWert;
            double nenner = -(uD * dMpp / dSc) + uR;
            double r1 = (An1 - (expMpp - 1)) / (An1 - (expSc - 1));
            double r2 = (An1 - (expMpp - 1) * (1 + ve * ump / mkT)) / (An1 - (expSc - 1));

            double fRs = r2 * isc + (imp - r1 * isc) * (uoc - 2 * ump - imp * RsWert - r2 * uD) / (uR - r1 * uD);

            double s = -(uD * fAn) / dSc + uoc - 2 * ump - imp * RsWert;
            double k1 = imp - isc * dMpp / dSc;
            double dfRs = k1 * (ve * imp * uD * factor * expMpp / c2 - ve * isc * uD * expSc * fAn / c1 + isc * fAn / dSc - imp) / nenner
                          - s * k1 * (ve * imp * uD * expMpp / c2 - ve * isc * uD * expSc * dMpp / c1 + isc * dMpp / dSc - imp) / (nenner * nenner)
                          + s * (ve * imp * isc * expMpp / c2 - ve * isc * isc * expSc * dMpp / c1) / nenner
                          - ve * imp * isc * factor * expMpp / c2
                          + ve * isc * isc * expSc * fAn / c1;

            RsLast = RsWert - fRs / dfRs;
            // A step beyond 10 Ohm is treated as divergence and reported as NaN.
            if (RsLast > 10.000)
            {
               return Double.NaN;
            }

            if (Double.IsNaN(RsLast))
            {
               break;
            }
            if (Math.Abs(RsLast - RsWert) < Accuracy)
            {
               break;
            }
            RsWert = RsLast;
         }
         return RsLast;
      }

      internal static double CalcRsIterationSecondApproach(double uoc, double isc, double ump, double imp, double m)
      {
         double modus = -1;
         double RsVorher = 0;
         // Rs is bracketed between 0 and (uoc-ump)/imp, the largest value that keeps the diode
         // voltage at MPP from going negative.
         double RsOben = (uoc - ump) / imp;
         double RsUnten = 0;
         double RsWert = RsUnten;
         bool weiter = true;
         double mkT = m * 1.3806488e-23 * 298.15;
         double a0 = Math.Exp(1.602176565e-19 * uoc / mkT) - 1;
         while (Math.Abs(modus) > Accuracy && weiter)
         {
            for (int i = 1; i < MaxIterations; i++)
            {
               RsVorher = RsWert;
               double modusLast = modus;
               // Scans the bracket in steps of 1/MaxIterations; a sign change of modus narrows the
               // bracket to the last two samples and the scan repeats.
               RsWert = (RsOben - RsUnten) / MaxIterations * i + RsUnten;
               double a1 = Math.Exp(1.602176565e-19 * isc * RsWert / mkT) - 1;
               double a2 = Math.Exp(1.602176565e-19 * (ump + imp * RsWert) / mkT) - 1;
               double a3 = (a0 - a2) / (a0 - a1);
               double a4 = (a0 - a2 * (1 + 1.602176565e-19 * ump / mkT)) / (a0 - a1);
               modus = a4 * isc + (imp - a3 * isc) * (uoc - 2 * ump - imp * RsWert - a4 * (uoc - isc * RsWert)) / (uoc - ump - imp * RsWert - a3 * (uoc - isc * RsWert));

               if (Math.Abs(modus - modusLast) < Accuracy)
               {
                  weiter = false;
                  break;
               }

               // Flips the sign so the outer loop's condition on |modus| keeps running after a
               // bracket is found.
               if (modus / modusLast < 0 && i != 1)
               {
                  modus *= -1;
                  break;
               }
            }

            RsOben = RsWert;
            RsUnten = RsVorher;
         }

         return RsWert;
      }

      internal static double CalcRpIteration(double uoc, double isc, double ump, double imp, double Rs, double m)
      {
         double a0 = Math.Exp(1.602176565e-19 * uoc / (m * 1.3806488e-23 * 298.15)) - 1;
         double a1 = Math.Exp(1.602176565e-19 * isc * Rs / (m * 1.3806488e-23 * 298.15)) - 1;
         double a2 = Math.Exp(1.602176565e-19 * (ump + imp * Rs) / (m * 1.3806488e-23 * 298.15)) - 1;
         double a3 = (a0 - a2) / (a0 - a1);
         double a4 = (uoc - ump - imp * Rs - a3 * (uoc - isc * Rs));
         // Rp comes from the two-point fit at short circuit and MPP with Rs already fixed; a zero
         // denominator gives infinity.
         return a4 / (imp - a3 * isc);
      }

      internal static double CalcIsIteration(double uoc, double isc, double ump, double imp, double Rs, double Rp, double m)
      {
         double a0 = Math.Exp(1.602176565e-19 * uoc / (m * 1.3806488e-23 * 298.15)) - 1;
         double a1 = Math.Exp(1.602176565e-19 * isc * Rs / (m * 1.3806488e-23 * 298.15)) - 1;
         // Balances currents at short circuit: photo current equals diode current plus shunt
         // current.
         return (isc - 1 / Rp * (uoc - isc * Rs)) / (a0 - a1);
      }

      //weil Gleichung 4.41 nach Iph aufgelöst werden kann.
      private static double CalcIphIteration(double uoc, double isc, double ump, double imp, double Is, double Rs, double Rp, double m)
      {
         double a0 = Math.Exp(1.602176565e-19 * uoc / (m * 1.3806488e-23 * 298.15)) - 1;
         // At open circuit no current flows, so Iph equals diode current plus the uoc/Rp shunt
         // current.
         return Is * a0 + uoc / Rp;
      }

      private static double CalcCsIteration(double Is, double m, double eGap, double kassel)
      {
         double a0 = Math.Exp(-eGap / (m * 1.3806488e-23 * 298.15));
         // Inverts Is = Cs * T^kassel * exp(-Eg/(m*k*T)) at 298.15 K.
         double c = Math.Pow(298.15, kassel);
         return (Is / (c * a0));
      }

      #endregion
   }
}
