/*
 * Splits a measured horizontal global irradiance into diffuse and direct parts on every simulation
 * step, using the Orgill and Hollands correlation. The diffuse fraction is a continuous
 * piecewise-linear function of the clearness index. SimulateTimeStep waits for all four input
 * ports, then handles three cases by the sine of the sun's elevation: zero outputs at night, all
 * diffuse near the horizon, and the correlation in ClearnessIndex otherwise. The total and the
 * diffuse value are then reduced by the spectral-loss parameter. Direct is their difference, and
 * the energy output is the corrected total times the step size.
 */
using System;
using System.Runtime.CompilerServices;

using QuareTix.Simulation;

namespace QuareTix.SimulationGeneral
{
    public class EinstrahlungHorizontal_OrgillHollands : Component
    {
        /// <summary>
        /// Loss fraction v; total and diffuse irradiance are each multiplied by (1 - v) before
        /// direct is computed.
        /// </summary>
        public Parameter<double> verlusteSpektrumsAbweichung;

        public AveragePort einstrahlungIn;
        /// <summary>
        /// Extraterrestrial irradiance; multiplied by the sine of the elevation, it forms the
        /// denominator of the clearness index.
        /// </summary>
        public AveragePort einstrahlungExtrateristrischIn;
        /// <summary>
        /// Elevation angle in radians, as it goes straight into Math.Sin.
        /// </summary>
        public AveragePort hoehenWinkelSonneIn;
        public AveragePort azimutSonneIn;

        /// <summary>
        /// The direct output is derived as total minus diffuse, never computed on its own.
        /// </summary>
        public AveragePort einstrahlungDiffusOut;
        public AveragePort einstrahlungDirektOut;
        public AveragePort einstrahlungOut;

        /// <summary>
        /// Per-step radiation energy: corrected total irradiance times info.StepSize.
        /// </summary>
        public SumPort strahlungsEnergieOut;

        #region Initialisierung und Hauptschleife
        [MethodImpl(MethodImplOptions.NoInlining)]
        public EinstrahlungHorizontal_OrgillHollands(string name, SimulationInfo info) : base(name, info)
        {
            // register parameters
            this.verlusteSpektrumsAbweichung = new Parameter<double>(this, Properties.Resources.VerlusteSpektralFaktor, Faktor0bis1.Instance);

            // register ports
            this.einstrahlungIn = new AveragePort(this, Properties.Resources._Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_EinstrahlungIn, info, RadiationContext.Instance, PortClassification.Input);
            this.einstrahlungExtrateristrischIn = new AveragePort(this, Properties.Resources.RadiationExtaterrestrischIn, info, RadiationContext.Instance, PortClassification.Input);
            this.hoehenWinkelSonneIn = new AveragePort(this, Properties.Resources._Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_HoehenWinkelSonneIn, info, AngleContext.Instance, PortClassification.Input);
            this.azimutSonneIn = new AveragePort(this, Properties.Resources._Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_AzimutSonneIn, info, AngleContext.Instance, PortClassification.Input);

            this.einstrahlungDirektOut = new AveragePort(this, Properties.Resources._Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_EinstrahlungOutDirekt, info, RadiationContext.Instance, PortClassification.Output);
            this.einstrahlungDiffusOut = new AveragePort(this, Properties.Resources._Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_EinstrahlungOutDiffus, info, RadiationContext.Instance, PortClassification.Output);
            this.einstrahlungOut = new AveragePort(this, Properties.Resources._Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_EinstrahlungOut, info, RadiationContext.Instance, PortClassification.Output);
            this.strahlungsEnergieOut = new SumPort(this, Properties.Resources._Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_StrahlungsenergieOut, info, RadiationEnergyContext.Instance, PortClassification.Output);
        }

        /// <summary>
        /// Returns NotReady until all inputs are available. Otherwise it computes and writes all
        /// four outputs and returns OK.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            // return when not all inputs are ready
            if (!this.einstrahlungIn.NewValueAvailable || !this.einstrahlungExtrateristrischIn.NewValueAvailable || !this.hoehenWinkelSonneIn.NewValueAvailable || !this.azimutSonneIn.NewValueAvailable) return SimulationStatus.NotReady;

            // receive inputs
            double einstrahlungIn = this.einstrahlungIn.NewValue;
            double einstrahlungExtrateristrischIn = this.einstrahlungExtrateristrischIn.NewValue;
            double hoehenWinkelSonneIn = this.hoehenWinkelSonneIn.NewValue;
            double azimutSonneIn = this.azimutSonneIn.NewValue;
            //--

            double einstrahlungDirekt, einstrahlungDiffus;

            // -0.05 and 0.08 are sine values, about -2.9 and 4.6 degrees of elevation.
            double sinusWinkelSonneZurHorizonat = Math.Sin(hoehenWinkelSonneIn);
            // Night returns early with every output at zero, so the spectral correction is
            // skipped.
            if (sinusWinkelSonneZurHorizonat < -0.05)
            {
                // Nachts
                this.einstrahlungDiffusOut.NewValue = 0;
                this.einstrahlungDirektOut.NewValue = 0;
                this.einstrahlungOut.NewValue = 0;

                this.strahlungsEnergieOut.NewValue = 0;
                return SimulationStatus.OK;
            }

            // At low sun the extraterrestrial reference is near zero, so the whole measured value
            // counts as diffuse and direct is zero.
            if (sinusWinkelSonneZurHorizonat < 0.08)
            {
                einstrahlungDiffus = einstrahlungIn;
            }
            else
            {
                //****************************
                // ........ORGILL - HOLLANDS 1977
                //****************************

                einstrahlungDiffus = ClearnessIndex(sinusWinkelSonneZurHorizonat, ref einstrahlungIn, einstrahlungExtrateristrischIn);
            }//ENDE KorrekturFkt fuer Einstrahlung am Horizont

            //Korrektur
            einstrahlungIn = einstrahlungIn * (1 - this.verlusteSpektrumsAbweichung.Value);
            // Using the same factor on both keeps the diffuse-to-total ratio: v = 0.2 turns total
            // 600 and diffuse 300 into 480 and 240, leaving direct 240.
            einstrahlungDiffus = einstrahlungDiffus * (1 - this.verlusteSpektrumsAbweichung.Value);

            // Non-negative for non-negative totals, because ClearnessIndex caps diffuse at the
            // total and floors it at zero.
            einstrahlungDirekt = einstrahlungIn - einstrahlungDiffus;

            this.einstrahlungDiffusOut.NewValue = einstrahlungDiffus;
            this.einstrahlungDirektOut.NewValue = einstrahlungDirekt;
            this.einstrahlungOut.NewValue = einstrahlungIn;

            this.strahlungsEnergieOut.NewValue = einstrahlungIn * info.StepSize;


            return SimulationStatus.OK;
        }
        #endregion

        #region Berechnungsfunktionen 
        #region ClearnessIndex für diffuse Strahlung aus Einstrahlung (ELEMENTE 1ST-KLASSE - NAVAL PG_SCHOOL)
        /// <summary>
        /// Divides the measured total by extraterrestrial times sine of elevation to get kt,
        /// applies a three-piece linear diffuse fraction, and clamps the result to [0, total]. The
        /// ref argument is never written.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double ClearnessIndex(double sinusWinkelSonneZurHorizonat, ref double einstrahlung, double einstrahlungExtrateristrisch)
        {
            double einstrahlungExtrateresstrischerIndex;

            einstrahlungExtrateresstrischerIndex = einstrahlungExtrateristrisch * sinusWinkelSonneZurHorizonat;

            // clearnessIndex : clearness index (i.e. total divided by extraterrestrial)                
            double clearnessIndex = 0;
            // A zero extraterrestrial input makes kt infinite, or NaN when the total is also zero.
            // Both skip the first two branches and use the constant fraction.
            clearnessIndex = (einstrahlung) / einstrahlungExtrateresstrischerIndex;

            double einstrahlungDiffus;

            if (clearnessIndex <= 0.350)        // if (clearness .le. .35) diffusPF=1.0 - 0.249*clearness
            {
                // Example: kt = 0.35 gives 1 - 0.249 * 0.35 = 0.913, the same as the middle branch
                // yields at 0.35, so the pieces join.
                einstrahlungDiffus = einstrahlung * (1 - 0.249 * clearnessIndex);
            }
            else if (clearnessIndex <= 0.75)    // elseif (clearness .gt. .35 .and. clearness .lt. .75) then
            {
                // Example: kt = 0.5 gives 1.557 - 0.92 = 0.637. At kt = 0.75 it reaches 0.177, so
                // kt = 0.75 itself gives the same result in this branch as in the constant branch.
                einstrahlungDiffus = einstrahlung * (1.557 - 1.84 * clearnessIndex);
            }
            else                              // else
            {
                // Constant 17.7 % diffuse for clear skies, continuous with the linear piece at
                // 0.75.
                einstrahlungDiffus = einstrahlung * 0.177;
            }//Ende

            // The clamps run in this order, so a negative total ends up returned unchanged as the
            // diffuse value.
            if (einstrahlungDiffus < 0)
            {
                einstrahlungDiffus = 0;
            }

            if (einstrahlungDiffus > einstrahlung)
            {
                einstrahlungDiffus = einstrahlung;
            }

            return einstrahlungDiffus;
        }
        #endregion
        #endregion
    }
}
