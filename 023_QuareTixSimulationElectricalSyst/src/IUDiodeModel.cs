#region using

using System;

#endregion

namespace QuareTix.SimulationElectricalSystems
{
   /// <summary>
   /// Basic PV cell diode model.
   /// </summary>
   public class IUDiodeModel
   {
      #region Datenfields

      /// <summary>
      /// Accuracy of iteration.
      /// </summary>
      public static double Accuracy = 0.000001;

      /// <summary>
      /// Maximum iteration steps.
      /// </summary>
      public static int MaxIterations = 100;

      #endregion

      #region Methoden

      /// <summary>
      /// Scales a per-1000 W/m² value linearly, e.g. c1Param 8 at 500 W/m² gives 4.
      /// </summary>
      internal static double PhotoMod(double c1Param, double irradiation)
      {
         return irradiation * c1Param / 1000;
      }

      internal static double C1Berechnung(double iphSTC, double c2)
      {
         // Subtracts the temperature term at 298.15 K (25 °C) from the STC photo current per W/m²,
         // so c1 + c2*T reproduces IphSTC/1000 at STC.
         return iphSTC/1000 - c2 * 298.15;
      }

      /// <summary>
      /// Despite the name, nrOfStrings is ignored here; the value is just the module voltage per
      /// cell, e.g. 36 V over 60 cells gives 0.6 V.
      /// </summary>
      internal static double UocSTCmodule2cellMiddle(double uocSTC, double nrOfCells, double nrOfStrings)
      {
         return uocSTC/nrOfCells;
      }

      internal static double CurrentPerString(double current, double nrOfStrings)
      {
         // Divides by nrOfStrings with no zero check; zero strings gives infinity or NaN.
         return current/nrOfStrings;
      }

      /// <summary>
      /// Calculate temperature in Kelvin.
      /// </summary>
      /// <param name="temperature">Temperature in degree celsius.</param>
      /// <returns>Temperature in Kelvin.</returns>
      public static double GetTKelvin(double temperature)
      {
         return temperature + 273.15;
      }

      /// <summary>
      /// Calculate thermal voltage.
      /// </summary>
      /// <param name="tKelvin">Temperature in Kelvin.</param>
      /// <returns>Thermal voltage.</returns>
      public static double GetThermalVoltage(double tKelvin)
      {
         // Boltzmann constant over elementary charge; at 298.15 K this gives about 0.0257 V.
         return 1.3806488e-23*tKelvin/1.602176565e-19;
      }

      /// <summary>
      /// Calculate band gap.
      /// </summary>
      /// <param name="tKelvin">Temperature in Kelvin.</param>
      /// <returns>Band gap.</returns>
      public static double GetBandgapSiliciumInElectronVolts(double tKelvin)
      {
         // Varshni relation for silicon; at 300 K this gives roughly 1.125 eV.
         return 1.17 - 0.000473*tKelvin*tKelvin/(636 + tKelvin);
      }

      /// <summary>
      /// Convert band gap from electron volts to joule.
      /// </summary>
      /// <param name="tKelvin">Temperature in Kelvin.</param>
      /// <returns>Band gap.</returns>
      public static double GetBandgapSiliciumInJoule(double tKelvin)
      {
         return 1.602176565e-19*GetBandgapSiliciumInElectronVolts(tKelvin);
      }

      /// <summary>
      /// Calculate photo current.
      /// </summary>
      /// <param name="irradiation">Total irradiation in [W/m^2].</param>
      /// <param name="tKelvin">Temperature in Kelvin.</param>
      /// <param name="c1">Parameter for linear approximation.</param>
      /// <param name="c2">Parameter for linear approximation.</param>
      /// <returns>Photo current.</returns>
      public static double GetPhotoCurrent(double irradiation, double tKelvin, double c1, double c2)
      {
         return irradiation*(c1 + c2*tKelvin);
      }

      /// <summary>
      ///  Get parameter theta (leading term for calculating the current temperature dependence).
      /// </summary>
      /// <param name="tKelvin">Temperature in Kelvin.</param>
      /// <returns>Theta.</returns>
      public static double GetTheta(double tKelvin, double kassel)
      {
         // Exactly 3 is handled by plain multiplication rather than Math.Pow; any other exponent
         // goes through Math.Pow.
         if (Math.Abs(kassel - 3) < 0.000001)
         {
            return tKelvin * tKelvin * tKelvin;
         }
         else
            return Math.Pow(tKelvin, kassel);
      }

      /// <summary>
      /// Calculate parameter gamma (exponential dependence on temperature).
      /// </summary>
      /// <param name="tKelvin">Temperature in Kelvin.</param>
      /// <param name="eGap">e gap.</param>
      /// <param name="m">Ideality factor.</param>
      /// <returns>Gamma.</returns>
      public static double GetGamma(double tKelvin, double eGap, double m)
      {
         // eGap must be in joules here, not electron volts, because it is divided by k*T*m in J.
         return Math.Exp(-eGap/(1.3806488e-23*tKelvin*m));
      }
      #endregion

      #region Methoden

      /// <summary>
      /// Calculcate saturation current at operating point.
      /// </summary>
      /// <param name="cs">Parameter cs.</param>
      /// <param name="theta">Theta.</param>
      /// <param name="gamma">Gamma.</param>
      /// <returns>Saturation current.</returns>
      public static double GetSaturationCurrent(double cs, double theta, double gamma)
      {
         return cs*theta*gamma;
      }

      /// <summary>
      /// Calculate saturation current at opposite bias voltage.
      /// </summary>
      /// <param name="uocSTC">Diode voltage under SCT condition.</param>
      /// <param name="iscSTC">Diode current under SCT condition.</param>
      /// <param name="nrOfCells">Number of cells per module.</param>
      /// <param name="nrOfStrings">Number of strings per module.</param>
      /// <param name="ut">Temperature voltage in V.</param>
      /// <returns>Saturation current at opposite bias voltage.</returns>
      public static double GetIs0(double uocSTC, double iscSTC, double nrOfCells, double nrOfStrings, double ut)
      {
         // Precedence makes this uocSTC/nrOfCells*nrOfStrings, so the cell voltage is multiplied
         // by nrOfStrings, not divided by it.
         return iscSTC*Math.Exp(-uocSTC/nrOfCells*nrOfStrings/ut);
      }

      /// <summary>
      /// Calculate current leak of the diode.
      /// </summary>
      /// <param name="is0">Saturation current at opposite bias voltage of 25°C.</param>
      /// <param name="tKelvin">Actual cell temperature in Kelvin.</param>
      /// <param name="uGap">P-N junction band gap in volt.</param>
      /// <param name="ut">Temperature voltage in V.</param>
      /// <returns>Current leak of the diode.</returns>
      public static double GetIs(double is0, double tKelvin, double uGap, double ut)
      {
         const double t0 = 298.15;
         // Scales is0 from 298.15 K; at tKelvin = 298.15 both factors are 1 and is0 comes back
         // unchanged.
         return is0*Math.Exp((tKelvin/t0 - 1)*(uGap/ut))*Math.Pow(tKelvin/t0, 3);
      }

      /// <summary>
      /// Calculcate voltage at operating point.
      /// </summary>
      /// <param name="isc">Current.</param>
      /// <param name="isIst">Saturation current at operating point.</param>
      /// <param name="ut">Temperature voltage in V.</param>
      /// <returns>Voltage.</returns>
      public static double GetUoc(double isc, double isIst, double ut)
      {
         // isc/isIst must be positive; zero or a negative ratio gives -infinity or NaN.
         return ut*Math.Log(isc/isIst);
      }

      /// <summary>
      /// Calculates the number of cells per string. Rounded to even number.
      /// </summary>
      /// <param name="uocSTC">Uoc of module under standard testing conditions (STC).</param>
      /// <returns>The number of cells per string.</returns>
      public static int GetCalculatedNrOfCellsPerString(double uocSTC)
      {
         // Assumes about 0.6 V per cell. For example, 21.7 V / 0.6 = 36.17, which rounds to 36 and
         // is already even; 22.5 V rounds to 38.
         int numberOfCells = (int)Math.Round(uocSTC / 0.6);
         // An odd count is lowered by one, never raised.
         if (numberOfCells % 2 != 0)
         {
            numberOfCells--;
         }
         return numberOfCells;
      }

      /// <summary>
      /// Get the number of cells per string.
      /// </summary>
      /// <param name="nrOfCellsCalc">The theoretical value of cells per string.</param>
      /// <param name="nrOfCellsPerModule">Total number of cells of the module.</param>
      /// <returns>The number of cells per string.</returns>
      public static int GetNrOfCellsPerString(int nrOfCellsCalc, int nrOfCellsPerModule)
      {
         // A module count within 4 of the estimate wins; every other branch returns the estimate.
         if (Math.Abs(nrOfCellsPerModule - nrOfCellsCalc) < 5)
         {
            return nrOfCellsPerModule;
         }
         else if (nrOfCellsPerModule < 2)
         {
            return nrOfCellsCalc;
         }
         else if (nrOfCellsPerModule % nrOfCellsCalc == 0)
         {
            return nrOfCellsCalc;
         }
         else
            return nrOfCellsCalc;
      }

      /// <summary>
      /// Get the number of strings.
      /// </summary>
      /// <param name="nrOfCellsCalc">The theoretical value of cells per string.</param>
      /// <param name="nrOfCellsPerModule">Total number of cells of the module.</param>
      /// <returns>The number of strings.</returns>
      public static int GetNrOfStrings(int nrOfCellsCalc, int nrOfCellsPerModule)
      {
         // nrOfCellsCalc of zero throws DivideByZeroException; a count that does not divide evenly
         // falls back to a single string.
         if (nrOfCellsPerModule % nrOfCellsCalc == 0)
            return nrOfCellsPerModule / nrOfCellsCalc;
         else
            return 1;
      }

      #endregion
   }
}
