/*
 * Splits horizontal global irradiance into diffuse and direct parts each time step, using the
 * clearness index (global irradiance over extraterrestrial irradiance on the horizontal) and the
 * sun's elevation. SimulateTimeStep waits until all four inputs have new values and sets every
 * output to zero when the sun is well below the horizon. It treats low-sun irradiance as fully
 * diffuse and otherwise takes the diffuse part from anisotropieIndex, which builds it from
 * smoothDirectSolarFractionDiff and Fd_skart86. A loss fraction, held between 0 and 1 by
 * Initialise, scales global and diffuse alike, and direct is their difference.
 */
using System;
using System.Runtime.CompilerServices;
using QuareTix.Simulation;
using QuareTix.SimulationLibrary;

namespace QuareTix.SimulationGeneral
{

    public class EinstrahlungHorizontal_Skartveit86 : Component
    {

        /// <summary>
        /// Fraction removed from both global and diffuse irradiance; for example, 0.02 keeps 98 %
        /// of each.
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
        public EinstrahlungHorizontal_Skartveit86(string name, SimulationInfo info) : base(name, info)
        {
            verlusteSpektrumsAbweichung = new Parameter<double>(this, "verlusteSpektrumsAbweichung", Faktor0bis1.Instance);
            einstrahlungIn = new AveragePort(this, "einstrahlungIn", info, RadiationContext.Instance, PortClassification.Input);
            einstrahlungExtrateristrischIn = new AveragePort(this, "einstrahlungExtrateristrischIn", info, RadiationContext.Instance, PortClassification.Input);
            hoehenWinkelSonneIn = new AveragePort(this, "hoehenWinkelSonneIn", info, AngleContext.Instance, PortClassification.Input);
            azimutSonneIn = new AveragePort(this, "azimutSonneIn", info, AngleContext.Instance, PortClassification.Input);
            einstrahlungDirektOut = new AveragePort(this, "einstrahlungDirektOut", info, RadiationContext.Instance, PortClassification.Output);
            einstrahlungDiffusOut = new AveragePort(this, "einstrahlungDiffusOut", info, RadiationContext.Instance, PortClassification.Output);
            einstrahlungOut = new AveragePort(this, "einstrahlungOut", info, RadiationContext.Instance, PortClassification.Output);
            strahlungsEnergieOut = new SumPort(this, "strahlungsEnergieOut", info, RadiationEnergyContext.Instance, PortClassification.Output);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            // If any one input lacks a new value, no output is written this step.
            if (!einstrahlungIn.NewValueAvailable || !einstrahlungExtrateristrischIn.NewValueAvailable || !hoehenWinkelSonneIn.NewValueAvailable || !azimutSonneIn.NewValueAvailable)
                return SimulationStatus.NoNewDataAvailable;
            else
            {
                double einstrahlung = einstrahlungIn.NewValue;
                double einstrahlungExtrateristrisch = einstrahlungExtrateristrischIn.NewValue;
                double hoehenWinkelSonne = hoehenWinkelSonneIn.NewValue;
                double azimutSonne = azimutSonneIn.NewValue;
                double einstrahlungDirekt, einstrahlungDiffus;
                // The elevation is used in radians here, since Math.Sin takes radians.
                double sinElevationSun = Math.Sin(hoehenWinkelSonne);
                if (sinElevationSun < -0.05) // below about -3 deg
                {
                    einstrahlungDiffusOut.NewValue = 0;
                    einstrahlungDirektOut.NewValue = 0;
                    einstrahlungOut.NewValue = 0;
                    strahlungsEnergieOut.NewValue = 0;
                    return SimulationStatus.Success;
                }
                else 
                {
                    // Between the two thresholds the whole global irradiance counts as diffuse, so
                    // direct comes out as zero, and global is not capped against the
                    // extraterrestrial value.
                    if (sinElevationSun < 0.08) // less than 4.5 deg
                    {
                    einstrahlungDiffus = einstrahlung;

                    }
                    else
                    {
                        // Passed by ref because anisotropieIndex may lower einstrahlung to
                        // sin(elevation) times extraterrestrial, and the lowered value is what
                        // reaches every output.
                        einstrahlungDiffus = anisotropieIndex(sinElevationSun, ref einstrahlung, einstrahlungExtrateristrisch);
                    }
                    // Scaling both terms by the same factor keeps direct equal to (1 - loss) times
                    // the unscaled difference.
                    einstrahlung *= (1 - verlusteSpektrumsAbweichung.Value);
                    einstrahlungDiffus *= (1 - verlusteSpektrumsAbweichung.Value);
                    einstrahlungDirekt = einstrahlung - einstrahlungDiffus;
                    einstrahlungDiffusOut.NewValue = einstrahlungDiffus;
                    einstrahlungDirektOut.NewValue = einstrahlungDirekt;
                    einstrahlungOut.NewValue = einstrahlung;
                    // The irradiance times the step length gives the energy of this step.
                    strahlungsEnergieOut.NewValue = einstrahlung * info.StepSize;

                    return SimulationStatus.Success;
                }
            }
        }

        /// <summary>
        /// For a clearness index kT at or below 0.2, returns all of global as diffuse. Up to 1.09
        /// times KTh, it returns global times Fd_skart86. Above that, the direct part is held at
        /// the value it has at kT = 1.09·KTh. Example at 30° elevation: KTh ≈ 0.777, Fc ≈ 0.221,
        /// and kT = 0.5 gives a diffuse fraction of about 0.69.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double anisotropieIndex(double sinElevation, ref double globalRadiation, double irradianceExtra)
        {
            double diffusRadiation;
            double altitudeSun = Math.Asin(sinElevation)*180/Math.PI;
            double KTl = 0.2;
            double KTh = 0.87 - 0.56*Math.Exp(-0.06*altitudeSun);
            double anisotropeF = 1.090;
            double Fc = 0.15 + 0.43*Math.Exp(-0.06*altitudeSun);
            double a = 0.27;
            double b = 0;
            double sinElevationxIrradianceExtra = sinElevation*irradianceExtra;
            // Capping global at the extraterrestrial horizontal value keeps kT at or below 1.
            if (globalRadiation > sinElevationxIrradianceExtra) globalRadiation = sinElevationxIrradianceExtra;

            double kT = globalRadiation/sinElevationxIrradianceExtra;

            // direct formula use due to saving computation time
            if (kT <= KTl)
            {
                diffusRadiation = globalRadiation;
            }
            else
            {
                double Fd_KTl; //intermediate steps
                double Fdfunc;
                if (kT <= anisotropeF * KTh)
                {
                    Fd_KTl = smoothDirectSolarFractionDiff(kT, KTl, KTh);
                    Fdfunc = Fd_skart86(Fd_KTl, a, b, Fc);
                    diffusRadiation = globalRadiation * Fdfunc;
                }
                else
                {
                    Fd_KTl = smoothDirectSolarFractionDiff(anisotropeF * KTh, KTl, KTh);
                    Fdfunc = Fd_skart86(Fd_KTl, a, b, Fc);
                    // Since global/kT equals sinElevation·irradianceExtra, this leaves a direct
                    // part of 1.09·KTh·sinElevation·irradianceExtra·(1 - Fdfunc), which does not
                    // change as kT rises.
                    diffusRadiation = globalRadiation * (1 - (anisotropeF*KTh*(1 - Fdfunc)/kT));
                }
            }

            // The result is kept from going below zero.
            if (diffusRadiation < 0) diffusRadiation = 0;
            return diffusRadiation;
        }
        /// <summary>
        /// Sine ramp that is 0 at KTlow and 1 at KThigh, with zero slope at both ends. For example,
        /// KT halfway between the two gives 0.5.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double smoothDirectSolarFractionDiff(double KT, double KTlow, double KThigh)
        {
            return 0.5 * (1 + Math.Sin(Math.PI*((KT - KTlow)/(KThigh - KTlow)-0.5)));
        }
        /// <summary>
        /// Gives 1 (all diffuse) when Fd_KTl is 0 and Fc when it is 1; with b = 0 the linear term
        /// drops out.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double Fd_skart86(double Fd_KTl, double a, double b, double Fc)
        {
            return 1 - (1 - Fc) * (a * Math.Sqrt(Fd_KTl) + b * Fd_KTl + (1 - a - b) * Fd_KTl * Fd_KTl);
        }

        /// <summary>
        /// Runs before the time steps, so SimulateTimeStep can rely on the loss fraction lying
        /// between 0 and 1.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Initialise()
        {
            base.Initialise();

            // A loss fraction outside 0 to 1 is clamped to 1 or 0 through SetValueFromString.
            if (verlusteSpektrumsAbweichung.Value > 1) verlusteSpektrumsAbweichung.SetValueFromString("1");
            if (verlusteSpektrumsAbweichung.Value < 0) verlusteSpektrumsAbweichung.SetValueFromString("0");
        }
    }
}
