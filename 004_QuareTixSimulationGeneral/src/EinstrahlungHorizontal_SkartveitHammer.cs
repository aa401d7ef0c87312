/*
 * SimulateTimeStep waits for all four inputs and turns the solar elevation into its sine. It
 * handles the sun below or near the horizon itself. Otherwise BerechneDiffusAnteil clips the
 * global value to the extraterrestrial value on the horizontal and gets the diffuse share from
 * Uebergangsfunktion and DiffusAnteilFunktion. Because the global value is passed by ref, the
 * clipped value flows back into the totals that are output. The spectral-loss parameter then
 * scales total and diffuse, direct is taken as their difference, and Initialise first pulls that
 * parameter back into range.
 */
using QuareTix.Simulation;
using System;
using System.Runtime.CompilerServices;

namespace QuareTix.SimulationGeneral
{

    /// <summary>
    /// This component splits the global radiation on the horizontal
    /// surface into diffuse and direct radiation with the Skartveit-Hammer method
    /// </summary>
    public class EinstrahlungHorizontal_SkartveitHammer : Component
    {
        /// <summary>
        /// Fraction removed from both the total and the diffuse value after the split; the direct
        /// value is their difference, so it shrinks by the same fraction.
        /// </summary>
        public Parameter<double> verlusteSpektrumsAbweichung;
        public AveragePort einstrahlungIn;
        public AveragePort einstrahlungExtrateristrischIn;
        public AveragePort hoehenWinkelSonneIn;
        public AveragePort azimutSonneIn;
        public AveragePort einstrahlungDiffusOut;
        public AveragePort einstrahlungDirektOut;
        public AveragePort einstrahlungOut;
        public SumPort strahlungsEnergieOut;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public EinstrahlungHorizontal_SkartveitHammer(string name, SimulationInfo info)
            : base(name, info)
        {
            this.verlusteSpektrumsAbweichung = new Parameter<double>(this, StringTable.Get(4716), Faktor0bis1.Instance);
            this.einstrahlungIn = new AveragePort(this, StringTable.Get(4774), info, RadiationContext.Instance, PortClassification.Input);
            this.einstrahlungExtrateristrischIn = new AveragePort(this, StringTable.Get(4806), info, RadiationContext.Instance, PortClassification.Input);
            // The elevation is fed to Math.Sin, so it is expected in radians.
            this.hoehenWinkelSonneIn = new AveragePort(this, StringTable.Get(4870), info, AngleContext.Instance, PortClassification.Input);
            this.azimutSonneIn = new AveragePort(this, StringTable.Get(4912), info, AngleContext.Instance, PortClassification.Input);

            this.einstrahlungDirektOut = new AveragePort(this, StringTable.Get(4942), info, RadiationContext.Instance, PortClassification.Output);
            this.einstrahlungDiffusOut = new AveragePort(this, StringTable.Get(4988), info, RadiationContext.Instance, PortClassification.Output);
            this.einstrahlungOut = new AveragePort(this, StringTable.Get(5034), info, RadiationContext.Instance, PortClassification.Output);
            this.strahlungsEnergieOut = new SumPort(this, StringTable.Get(5068), info, RadiationEnergyContext.Instance, PortClassification.Output);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override SimulationStatus SimulateTimeStep(ref Nullable<double> requestedStepSize, ref Nullable<double> requestedNextStepSize)
        {
            // If any of the four inputs lacks a new value, the step reports Waiting and leaves
            // every output unchanged.
            if (!this.einstrahlungIn.NewValueAvailable ||
                !this.einstrahlungExtrateristrischIn.NewValueAvailable ||
                !this.hoehenWinkelSonneIn.NewValueAvailable ||
                !this.azimutSonneIn.NewValueAvailable )
            {
                return SimulationStatus.Waiting;
            }

            double total = this.einstrahlungIn.NewValue;
            double ezero = this.einstrahlungExtrateristrischIn.NewValue;
            double sonnenhoehe = this.hoehenWinkelSonneIn.NewValue;
            double sonnenazimut = this.azimutSonneIn.NewValue;

            double direct;
            // Kt holds the sine of the solar elevation; the ratio of global to extraterrestrial
            // radiation is formed later, inside BerechneDiffusAnteil.
            double Kt = Math.Sin(sonnenhoehe);
            // A sine below -0.05 (elevation below about -2.9°) zeroes all four outputs and skips
            // the loss scaling.
            if (Kt < -0.05)
            {
                this.einstrahlungDiffusOut.NewValue = 0;
                this.einstrahlungDirektOut.NewValue = 0;
                this.einstrahlungOut.NewValue = 0;
                this.strahlungsEnergieOut.NewValue = 0;
                return SimulationStatus.FinishedTimeStep;
            }

            double diffuse;
            // From -0.05 up to 0.08 (about 4.6° elevation), all radiation counts as diffuse, so
            // direct comes out as zero.
            if (Kt < 0.08)
            {
                diffuse = total;
            }
            else
            {
                double kt = Kt;
                // total may come back clipped, and the clipped value is what the outputs and
                // energy use.
                diffuse = this.BerechneDiffusAnteil(kt, ref total, ezero);
            }

            // Example: loss 0.02, total 400 and diffuse 162 become 392 and 158.76, so direct is
            // 233.24.
            total *= 1 - this.verlusteSpektrumsAbweichung.Value;
            diffuse *= 1 - this.verlusteSpektrumsAbweichung.Value;

            direct = total - diffuse;

            this.einstrahlungDiffusOut.NewValue = diffuse;
            this.einstrahlungDirektOut.NewValue = direct;
            this.einstrahlungOut.NewValue = total;
            // The energy is the step's average irradiance times the step size.
            this.strahlungsEnergieOut.NewValue = total * this.info.StepSize;

            return SimulationStatus.FinishedTimeStep;
        }

        /// <summary>
        /// The first argument is the sine of the elevation, not the angle. The method returns the
        /// diffuse part of the possibly clipped global value and never returns a negative value.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double BerechneDiffusAnteil(double sonnenhoehe, ref double global, double extraterristrisch)
        {
            double diffuse;
            // Recovers the elevation in degrees; 35° picks which pair of break-point formulas
            // applies.
            double x = Math.Asin(sonnenhoehe) * 180 / Math.PI;
            double CTop = 0.2;
            double ktmean = 1.09;
            double betaTop = 0.27;
            double alphaTop = 0.0;
            double breakA, breakB;
            // Example at 30°: exp(-1.8) ≈ 0.165, which gives breakA ≈ 0.736, breakB ≈ 0.196 and
            // ktmean·breakA ≈ 0.802.
            if (x <= 35)
            {
                breakA = 0.82 - 0.51 * Math.Exp(-0.06 * x);
                breakB = 0.12 + 0.46 * Math.Exp(-0.06 * x);
            }
            else
            {
                breakA = 0.87 - 0.56 * Math.Exp(-0.06 * x);
                breakB = 0.15 + 0.43 * Math.Exp(-0.06 * x);
            }
            // Extraterrestrial radiation projected onto the horizontal; with 1360 at 30° this
            // gives 680.
            double extrat = sonnenhoehe * extraterristrisch;

            // Clipping keeps kt at or below 1; because global is a ref parameter, the caller's
            // total changes too.
            if (global > extrat)
            {
                global = extrat;
            }
            double kt = global / extrat;
            // At a ratio of 0.2 or below, the whole global value is diffuse.
            if (kt <= CTop)
            {
                diffuse = global;
            }
            else if (kt <= ktmean * breakA)
            {
                // Example: global 400 over 680 gives kt ≈ 0.588, GG ≈ 0.824 and hH ≈ 0.405, so
                // diffuse ≈ 162.
                double GG = this.Uebergangsfunktion(kt, CTop, breakA);
                double hH = this.DiffusAnteilFunktion(GG, betaTop, alphaTop, breakB);
                diffuse = global * hH;
            }
            else
            {
                // Above ktmean·breakA, the curve is held at its break point. Direct then stays at
                // extrat·ktmean·breakA·(1-hH), and any further rise in global is counted as
                // diffuse.
                double GG = this.Uebergangsfunktion(ktmean * breakA, CTop, breakA);
                double hH = this.DiffusAnteilFunktion(GG, betaTop, alphaTop, breakB);
                diffuse = global * (1 - ((ktmean * breakA) * (1 - hH)) / kt);
            }
            // Clamps a negative diffuse result to zero.
            if (diffuse < 0)
            {
                diffuse = 0;
            }

            return diffuse;
        }

        /// <summary>
        /// S-shaped sine ramp that gives 0 at x = a, 0.5 halfway and 1 at x = b.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double Uebergangsfunktion(double x, double a, double b)
        {
            return 0.5 * (1 + Math.Sin(Math.PI * (((x - a) / (b - a)) - 0.5)));
        }

        /// <summary>
        /// The three coefficients sum to 1, so the result is 1 at x = 0 and breakB at x = 1; with
        /// alpha 0 the curve mixes the square root and the square of x.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double DiffusAnteilFunktion(double x, double beta, double alpha, double breakB)
        {
            return 1 - (1 - breakB) * (beta * Math.Sqrt(x) + alpha * x + (1 - beta - alpha) * x * x);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Initialise()
        {
            base.Initialise();
            // Values above 1 or below 0 are replaced by values parsed from string-table entries;
            // base.Initialise runs first.
            if (this.verlusteSpektrumsAbweichung.Value > 1)
            {
                this.verlusteSpektrumsAbweichung.SetValueFromString(StringTable.Get(5112));
            }
            if (this.verlusteSpektrumsAbweichung.Value < 0)
            {
                this.verlusteSpektrumsAbweichung.SetValueFromString(StringTable.Get(5122));
            }
        }
    }
}
