/*
 * Splits measured horizontal global irradiance into diffuse and direct parts, and derives a
 * clear-sky reference and a clearness ratio. Each step waits until all four inputs (global,
 * extraterrestrial, solar elevation and azimuth) have new values, then chooses the diffuse part.
 * When the sun is low the diffuse part is the whole global value; otherwise it comes from a
 * piecewise correlation on the clearness index. A spectral loss factor then scales global and
 * diffuse alike, direct is their difference, and the clear-sky value is extraterrestrial
 * irradiance times the sine of elevation. Azimuth is required as an input but does not enter any
 * computation.
 */
using System;
using System.Linq;
using QuareTix.Simulation;

namespace QuareTix.SimulationGeneral
{
    public class EinstrahlungHorizontal_ReindlReduziert : Component
    {
        #region Definition of Parameters
        /// <summary>
        /// Share of irradiance removed by the spectral deviation; both global and diffuse are
        /// multiplied by one minus this value.
        /// </summary>
        public Parameter<double> verlusteSpektrumsAbweichung;
        #endregion

        #region Definition of in- and output ports
        public AveragePort einstrahlungIn;
        public AveragePort einstrahlungExtrateristrischIn;
        public AveragePort hoehenWinkelSonneIn;
        public AveragePort azimutSonneIn;

        public AveragePort einstrahlungDiffusOut;
        public AveragePort einstrahlungDirektOut;
        public AveragePort clearSkyRadiationOut;
        public AveragePort kt;
        public AveragePort einstrahlungOut;
        public SumPort strahlungsEnergieOut;
        #endregion

        #region Implementation of interface

        public EinstrahlungHorizontal_ReindlReduziert(string name, SimulationInfo info) 
            : base(name, info)
        {
            verlusteSpektrumsAbweichung = new Parameter<double>(this, Lang.Strings.globalrationAbweichung, Faktor0bis1.Instance);
            einstrahlungIn = new AveragePort(this, Lang.Strings.einstrahlungIn, info, RadiationContext.Instance, PortClassification.Input);
            einstrahlungExtrateristrischIn = new AveragePort(this, Lang.Strings.extraterrReflIn, info, RadiationContext.Instance, PortClassification.Input);

            hoehenWinkelSonneIn = new AveragePort(this, Lang.Strings.sunElevation, info, AngleContext.Instance, PortClassification.Input);
            azimutSonneIn = new AveragePort(this, Lang.Strings.sunAzimuth, info, AngleContext.Instance, PortClassification.Input);

            einstrahlungDirektOut = new AveragePort(this, Lang.Strings.einstrahlungDirektOut, info, RadiationContext.Instance, PortClassification.Output);
            einstrahlungDiffusOut = new AveragePort(this, Lang.Strings.einstrahlungDiffusOut, info, RadiationContext.Instance, PortClassification.Output);
            clearSkyRadiationOut = new AveragePort(this, Lang.Strings.clearSkyRadiationOut, info, RadiationContext.Instance, PortClassification.Output);
            kt = new AveragePort(this, Lang.Strings.kt, info, Faktor0bis1.Instance, PortClassification.Output);
            einstrahlungOut = new AveragePort(this, Lang.Strings.einstrahlungOut, info, RadiationContext.Instance, PortClassification.Output);
            strahlungsEnergieOut = new SumPort(this, "strahlungsEnergieOut", info, RadiationEnergyContext.Instance, PortClassification.Output);
        }

        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            // Returning TimestepUnprocessed leaves every output unwritten for this attempt until
            // all four inputs carry new values.
            if (!(einstrahlungIn.NewValueAvailable && einstrahlungExtrateristrischIn.NewValueAvailable 
                && hoehenWinkelSonneIn.NewValueAvailable && azimutSonneIn.NewValueAvailable))
            {
                return SimulationStatus.TimestepUnprocessed;
            }

            double globalstrahlung = einstrahlungIn.NewValue; //globalstrahlung in W/m²
            double extraterrestrisch = einstrahlungExtrateristrischIn.NewValue; //extraterrestrische Strahlung in W/m²

            double clearSky; //clearsky radiation in W/m²
            double hoehenWinkel = hoehenWinkelSonneIn.NewValue; //Höhenwinkel der Sonne in RAD
            double azimut = azimutSonneIn.NewValue; //Azimutwinkel der Sonne in RAD

            //Trennung der Strahlungskomponenten nach Reindl und Co.
            double direkt;
            double diffus;
            double sinHoehe = Math.Sin(hoehenWinkel);
            // A sine of 0.08 corresponds to about 4.6 degrees of elevation. Below it all radiation
            // counts as diffuse, so direct comes out as zero, and the correlation, which divides
            // by extraterrestrial times sine, is used only above this threshold.
            if (sinHoehe < 0.08)
            {
                diffus = globalstrahlung;
            }
            else
            {
                diffus = berechneIsotropeStrahlung(sinHoehe, ref globalstrahlung, extraterrestrisch);
            }

            // The loss is applied after the split, so direct is the difference of the scaled
            // values. With loss 0.05, global 400 and diffuse 120 become 380 and 114, giving direct
            // 266.
            globalstrahlung = globalstrahlung * (1 - this.verlusteSpektrumsAbweichung.Value);
            diffus = diffus * (1 - this.verlusteSpektrumsAbweichung.Value);
            direkt = globalstrahlung - diffus;

            einstrahlungDiffusOut.NewValue = diffus;
            einstrahlungDirektOut.NewValue = direkt;

            // A negative sine is clamped to 0, so a sun below the horizon gives a clear-sky value
            // of 0, which the next line maps to a kt of 0.
            clearSky = simpleSkyModel(extraterrestrisch, Math.Max(sinHoehe, 0));

            clearSkyRadiationOut.NewValue = clearSky;

            kt.NewValue = clearSky > 0 ? globalstrahlung / clearSky : 0;

            einstrahlungOut.NewValue = globalstrahlung;

            // Irradiance times step length gives the radiant energy per area for this step,
            // written to a SumPort.
            strahlungsEnergieOut.NewValue = globalstrahlung * info.StepSize;

            return SimulationStatus.Successful;
        }

        /// <summary>
        /// Computes the diffuse part from the clearness index kt = global / (extraterrestrial ·
        /// sine of elevation) in three ranges: up to 0.3, up to 0.78, and above 0.78. Each range
        /// has its own linear form and its own bounds relative to global. The ref parameter is read
        /// but never changed.
        /// </summary>
        private double berechneIsotropeStrahlung(double solarElevation, ref double horizontalGlobalstrahlung, double extraterrestrischeStrahlung)
        {
            // Example: extraterrestrial 1000, sine 0.5 and global 400 give test 500 and kt 0.8.
            // The third branch then yields 400 · (0.486·0.8 − 0.182·0.5) = 119.12, which is above
            // the floor of 40.
            double test = extraterrestrischeStrahlung * solarElevation;
            double kt = horizontalGlobalstrahlung / test;
            double diffuseStrahlung;
            if (kt <= 0.3)
            {
                diffuseStrahlung = horizontalGlobalstrahlung * (1.020 - 0.254 * kt + 0.0123 * solarElevation);
                if (diffuseStrahlung > horizontalGlobalstrahlung) diffuseStrahlung = horizontalGlobalstrahlung;
            }
            else
            {
                if (kt <= 0.78)
                {
                    // The middle range is capped at 97% of global and floored at 10%. With kt 0.5
                    // and sine 0.5 it gives 400 · 0.614 = 245.6.
                    diffuseStrahlung = horizontalGlobalstrahlung * (1.4 - 1.749 * kt + 0.177 * solarElevation);
                    if (diffuseStrahlung > 0.97 * horizontalGlobalstrahlung) diffuseStrahlung = 0.97 * horizontalGlobalstrahlung;
                    if (diffuseStrahlung < 0.1 * horizontalGlobalstrahlung) diffuseStrahlung = 0.1 * horizontalGlobalstrahlung;
                }
                else
                {
                    diffuseStrahlung = horizontalGlobalstrahlung * (0.486 * kt - 0.182 * solarElevation);
                    if (diffuseStrahlung < 0.1 * horizontalGlobalstrahlung) diffuseStrahlung = 0.1 * horizontalGlobalstrahlung;
                }
            }
            //clip to 0
            if (diffuseStrahlung < 0) diffuseStrahlung = 0;
            return diffuseStrahlung;
        }

        /// <summary>
        /// Clear-sky irradiance is extraterrestrial irradiance times the sine of elevation, with no
        /// atmospheric attenuation.
        /// </summary>
        private double simpleSkyModel(double einstrahlungExtraterestrisch, double horizSonnenHoehe)
        {
            double value = einstrahlungExtraterestrisch * horizSonnenHoehe;
            return value;
        }
        #endregion
    }
}
