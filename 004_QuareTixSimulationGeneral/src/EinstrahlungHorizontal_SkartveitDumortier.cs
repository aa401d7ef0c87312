/*
 * Splits measured horizontal irradiance into diffuse and direct parts, using the sun's elevation
 * and the extraterrestrial irradiance, and turns the total into energy per step. SimulateTimeStep
 * zeroes all outputs when the sun is set and treats low-sun irradiance as wholly diffuse.
 * Otherwise it gets the diffuse part from BerechneDiffusenAnteil, which combines the shape
 * functions Xtoi and Hti and may cap the total by reference. Initialise clamps the spectral loss
 * parameter into 0 to 1 before it scales both parts.
 */
using System;
using System.Runtime.CompilerServices;
using QuareTix.Simulation;

namespace QuareTix.SimulationGeneral
{
    /// <summary>
    /// Berechnung der Direkten und Diffusen einstrahlung die auf einer Horizontalen Fläche das Erdbodens kommt.
    /// </summary>
    public class EinstrahlungHorizontal_SkartveitDumortier : Component
    {
        /// <summary>
        /// Verlust des Spektrums Unterschiede vom Vergleichsspektrum.
        /// </summary>
        
        public Parameter<double> verlusteSpektrumsAbweichung;

        /// <summary>
        /// Summe der Direkten und Diffusen Einstrahlung.
        /// Entspricht der nach unten gerichteten Strahlung Diffus+Direkt*sin(höhenwinkelDerSonne)=G
        /// </summary>
        public AveragePort einstrahlungIn;

        /// <summary>
        /// Extraterrestische Einstrahlung GA
        /// </summary>
        public AveragePort einstrahlungExtrateristrischIn;

        /// <summary>
        /// Der Hoehenwinkel der Sonne innerhalb der knstanten zeitschirtt
        /// </summary>
        public AveragePort hoehenWinkelSonneIn;

        /// <summary>
        /// Der Azimut der Sonne innerhalb der konstanten Zeitschritte
        /// </summary>
        public AveragePort azimutSonneIn;

        /// <summary>
        /// Die Diffuse Einstrahlung auf einer Horizontalen Fläche
        /// </summary>
        public AveragePort einstrahlungDiffusOut;

        /// <summary>
        /// Die Direkte Einstrahlung auf einer Horizontalen Fläche
        /// </summary>
        public AveragePort einstrahlungDirektOut;


        /// <summary>
        /// Summe von Direkter und Diffuser Einstrahlung
        /// </summary>
        public AveragePort einstrahlungOut;

        /// <summary>
        /// Die Einstrahlungsenergie die insgesamt die horiztönales Fläche des Erdbodens trifft
        /// </summary>
        public SumPort strahlungsEnergieOut;


        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            if (!einstrahlungIn.NewValueAvailable || !einstrahlungExtrateristrischIn.NewValueAvailable || !hoehenWinkelSonneIn.NewValueAvailable || !azimutSonneIn.NewValueAvailable) return SimulationStatus.Invalid;

            double einstrahlung = einstrahlungIn.NewValue;
            double einstrahlungExtra = einstrahlungExtrateristrischIn.NewValue;
            double hoehenWinkel = hoehenWinkelSonneIn.NewValue;
            double azimuth = azimutSonneIn.NewValue;

            double einstrahlungDirekt;
            double einstrahlungDiffus;

            double sinus = Math.Sin(hoehenWinkel);
            // A sine below -0.05 (about -2.9 degrees) counts as a set sun: all four outputs, the
            // energy included, are 0.
            if (sinus < -.05)
            {
                einstrahlungDiffusOut.NewValue = 0;
                einstrahlungDirektOut.NewValue = 0;
                einstrahlungOut.NewValue = 0;
                strahlungsEnergieOut.NewValue = 0;
                return SimulationStatus.Valid;
            }

            // Up to a sine of 0.08 (about 4.6 degrees) everything counts as diffuse, so the direct
            // part below comes out as exactly 0.
            if (sinus < 0.08)
            {
                einstrahlungDiffus = einstrahlung;
            }
            else
            {
                // einstrahlung is passed by reference because the model caps it at the projected
                // extraterrestrial value, and the capped value feeds the total, direct and energy
                // outputs.
                einstrahlungDiffus = BerechneDiffusenAnteil(sinus, ref einstrahlung, einstrahlungExtra);
            }

            // One factor scales both total and diffuse, so the diffuse share is kept: a loss of
            // 0.05 turns 300 and 112.8 into 285 and 107.16.
            einstrahlung *= (1.0-verlusteSpektrumsAbweichung.Value);
            einstrahlungDiffus *= (1.0 - verlusteSpektrumsAbweichung.Value);


            // For non-negative inputs every branch gives a diffuse part between 0 and the total,
            // so the direct part stays in that range too.
            einstrahlungDirekt = einstrahlung - einstrahlungDiffus;

            einstrahlungDiffusOut.NewValue = einstrahlungDiffus;
            einstrahlungDirektOut.NewValue = einstrahlungDirekt;
            einstrahlungOut.NewValue = einstrahlung;

            // Energy is irradiance times the step length, e.g. 285 over a step of 3600 gives
            // 1,026,000.
            strahlungsEnergieOut.NewValue = einstrahlung * info.StepSize;
            return SimulationStatus.Valid;

        }

        /// <summary>Berechnung des Diffusen anteils
        /// Teil des Modells von Skartveit und Dumortier. wird verwendet auf eine horizontale Fläche zu berechnen
        /// </summary>
        /// <param name="sinus">Sinus winkel zwischen Sonne und Fläche</param>
        /// <param name="einstrahlung">Einstrahlungsintensität</param>
        /// <param name="einstrahlungExtra">Extraterrestrische Einstrahlungsintensität</param>
        /// <returns>Diffuser anteil</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        double BerechneDiffusenAnteil(double sinus, ref double einstrahlung, double einstrahlungExtra)
        {
            double diffusAnteil;
            // The exponential terms below take the elevation in degrees; a sine of 0.5 gives 30.
            double winkelzahl = System.Math.Asin(sinus)*180.0/System.Math.PI;

            const double kappa = 0.2;
            // At 30 degrees exp(-1.8) is about 0.165, so epsilon is about 0.736, beta about 0.196
            // and delta*epsilon about 0.802.
            double epsilon = 0.82 - 0.51*System.Math.Exp(-0.06*winkelzahl);
            const double delta = 1.09;
            double beta = 0.12 + 0.46*System.Math.Exp(-0.06*winkelzahl);
            const double alpha = 0.27;
            const double m = 0.0;

            // Horizontal projection of the extraterrestrial irradiance, e.g. 1000 times 0.5 is
            // 500; capping the measured value at it keeps kappaStern at most 1.
            double emax = einstrahlungExtra*sinus;

            // Maximalwert abkappen
            if (einstrahlung > emax)
                einstrahlung = emax;

            // 300 over 500 gives a kappaStern of 0.6; at or below kappa (0.2) the irradiance
            // counts as fully diffuse.
            double kappaStern = einstrahlung/emax;

            if (kappaStern <= kappa)
            {
                diffusAnteil = einstrahlung;
            }
            else
            {
                // In this band h falls from 1 toward beta: for 0.6, Xtoi gives about 0.85 and Hti
                // about 0.376, so the diffuse part is about 112.8.
                if (kappaStern <= delta*epsilon)
                {
                    double x1 = Xtoi(kappaStern, kappa, epsilon);
                    double h = Hti(x1, alpha, m, beta);
                    diffusAnteil = einstrahlung*h;
                }
                else
                {
                    // Above delta*epsilon, h stays at its boundary value. Because
                    // einstrahlung/kappaStern equals emax, the direct part is held at
                    // delta*epsilon*(1-h)*emax and any further rise goes to diffuse, which meets
                    // the middle branch exactly at the boundary.
                    double x1 = Xtoi((delta)*epsilon, kappa, epsilon);
                    double h = Hti(x1, alpha, m, beta);
                    diffusAnteil = einstrahlung*(1.0 - (delta*epsilon)*(1.0 - h)/kappaStern);
                }
            }

            if (diffusAnteil < 0)
                diffusAnteil = 0;

            return diffusAnteil;
        }

        /// <summary>
        /// Half sine wave running from 0 at kappaStern = kappa, through 0.5 halfway, to 1 at
        /// epsilon.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double Xtoi(double kappaStern, double kappa, double epsilon)
        {
            return 0.5*(1 + System.Math.Sin(System.Math.PI*((kappaStern - kappa)/(epsilon - kappa) - 0.5)));
        }

        /// <summary>
        /// Gives 1 at x = 0 and beta at x = 1, since the weights alpha, m and 1-alpha-m add up to
        /// 1.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double Hti(double x, double alpha, double m, double beta)
        {
            return 1 - (1 - beta)*(alpha*System.Math.Sqrt(x) + m*x + (1 - alpha - m)*x*x);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Initialise()
        {
            base.Initialise();

            // Keeps the factor 1 minus the loss between 0 and 1 for every step.
            if (verlusteSpektrumsAbweichung.Value>1d)
                verlusteSpektrumsAbweichung.SetValueFromString("1");
            if (verlusteSpektrumsAbweichung.Value<0d)
                verlusteSpektrumsAbweichung.SetValueFromString("0");

        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public EinstrahlungHorizontal_SkartveitDumortier(string name, SimulationInfo info) : base(name, info)
        {
            verlusteSpektrumsAbweichung = new Parameter<double>(this, "VerlusteSpektrumsAbweichung", Faktor0bis1.Instance);
            einstrahlungIn = new AveragePort(this, "EinstrahlungIn", info, RadiationContext.Instance, PortClassification.Input);
            einstrahlungExtrateristrischIn = new AveragePort(this, "EinstrahlungExtraterristrischIn", info, RadiationContext.Instance, PortClassification.Input);
            hoehenWinkelSonneIn= new AveragePort(this, "HoehenWinkelSonneIn", info, AngleContext.Instance, PortClassification.Input);
            azimutSonneIn= new AveragePort(this, "AzimutSonneIn", info, AngleContext.Instance, PortClassification.Input);
            einstrahlungDirektOut = new AveragePort(this, "EinstrahlungDirektOut", info, RadiationContext.Instance, PortClassification.Output);
            einstrahlungDiffusOut = new AveragePort(this, "EinstrahlungDiffusOut", info, RadiationContext.Instance, PortClassification.Output);
            einstrahlungOut = new AveragePort(this, "EinstrahlungOut", info, RadiationContext.Instance, PortClassification.Output);
            strahlungsEnergieOut= new SumPort(this,"StrahlungsEnergieOut", info, RadiationEnergyContext.Instance, PortClassification.Output);
        }
    }
}
