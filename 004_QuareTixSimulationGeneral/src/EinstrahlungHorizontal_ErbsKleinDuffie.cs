/*
 * Splits a measured horizontal global irradiance into diffuse and direct parts on every simulation
 * step, using the Erbs, Klein and Duffie correlation of diffuse fraction against clearness index.
 * SimulateTimeStep waits until all four input ports hold new values. It then sorts the step into
 * one of three cases by the sine of the sun's elevation: night sets every output to zero, low sun
 * counts all radiation as diffuse, and otherwise ClearnessIndex computes the diffuse part. Total
 * and diffuse are then both scaled by the spectral-loss parameter, and direct is their difference.
 */
using System;
using System.Runtime.CompilerServices;

using QuareTix.Simulation;

// Component: Einstrahlung Direkt Diffus Horizontal (Erbs, Klein, Duffie)

namespace QuareTix.SimulationGeneral
{
    public class EinstrahlungHorizontal_ErbsKleinDuffie : Component
    {
        /// <summary>
        /// Loss fraction v registered with the Faktor0bis1 context; total and diffuse irradiance
        /// are both multiplied by (1 - v).
        /// </summary>
        public Parameter<double> verlusteSpektrumsAbweichung;

        /// <summary>
        /// Global horizontal irradiance; it is the total from which the diffuse part is derived.
        /// </summary>
        public AveragePort einstrahlungIn;
        /// <summary>
        /// Extraterrestrial irradiance; ClearnessIndex multiplies it by the sine of the elevation
        /// to get the horizontal reference for the clearness index.
        /// </summary>
        public AveragePort einstrahlungExtrateristrischIn;
        /// <summary>
        /// Sun elevation, passed directly to Math.Sin, so it is taken in radians.
        /// </summary>
        public AveragePort hoehenWinkelSonneIn;
        public AveragePort azimutSonneIn;

        /// <summary>
        /// Direct is always written as total minus diffuse, so the three irradiance outputs stay
        /// consistent within a step.
        /// </summary>
        public AveragePort einstrahlungDiffusOut;
        public AveragePort einstrahlungDirektOut;
        public AveragePort einstrahlungOut;

        /// <summary>
        /// Radiation energy of the step, written as the corrected total irradiance times the step
        /// size.
        /// </summary>
        public SumPort strahlungsEnergieOut;

        #region Initialisierung und Hauptschleife
        [MethodImpl(MethodImplOptions.NoInlining)]
        public EinstrahlungHorizontal_ErbsKleinDuffie(string name, SimulationInfo info) : base(name, info)
        {
            // register parameters
            this.verlusteSpektrumsAbweichung = new Parameter<double>(this, Properties.Resources._Einstrahlung_Horizontal_Komponente_Parameter_er_Spektrumsfaktor_Faktor0, Simulation.Faktor0bis1.Instance);

            // register ports
            this.einstrahlungIn = new AveragePort(this, Properties.Resources._Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_EinstrahlungIn, info, RadiationContext.Instance, PortClassification.Input);
            this.einstrahlungExtrateristrischIn = new AveragePort(this, Properties.Resources._Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_EinstrahlungExtrateristrischIn, info, RadiationContext.Instance, PortClassification.Input);
            this.hoehenWinkelSonneIn = new AveragePort(this, Properties.Resources._Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_HoehenWinkelSonneIn, info, AngleContext.Instance, PortClassification.Input);
            this.azimutSonneIn = new AveragePort(this, Properties.Resources._Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_AzimutSonneIn, info, AngleContext.Instance, PortClassification.Input);
            
            this.einstrahlungDirektOut = new AveragePort(this, Properties.Resources._Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_EinstrahlungOutDirekt, info, RadiationContext.Instance, PortClassification.Output);
            this.einstrahlungDiffusOut = new AveragePort(this, Properties.Resources._Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_EinstrahlungOutDiffus, info, RadiationContext.Instance, PortClassification.Output);
            this.einstrahlungOut = new AveragePort(this, Properties.Resources._Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_EinstrahlungOut, info, RadiationContext.Instance, PortClassification.Output);
            this.strahlungsEnergieOut = new SumPort(this, Properties.Resources._Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_StrahlungsenergieOut, info, RadiationEnergyContext.Instance, PortClassification.Output);
        }

        /// <summary>
        /// Reads the inputs once they are all available, picks the night, low-sun or correlation
        /// case, applies the spectral correction and writes all four outputs; it returns NotReady
        /// without writing anything while any input is missing.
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

            // The thresholds below compare the sine, not the angle: -0.05 is about -2.9 degrees
            // and 0.08 about 4.6 degrees of elevation.
            double sinusWinkelSonneZurHorizonat = Math.Sin(hoehenWinkelSonneIn);
            // The night case returns before the correction, so all outputs are zero even if the
            // measured input is not.
            if (sinusWinkelSonneZurHorizonat < -0.05)
            {
                // Nachts
                this.einstrahlungDiffusOut.NewValue = 0;
                this.einstrahlungDirektOut.NewValue = 0;
                this.einstrahlungOut.NewValue = 0;

                this.strahlungsEnergieOut.NewValue = 0;
                return SimulationStatus.OK;
            }

            // Near the horizon the horizontal extraterrestrial reference is tiny and the clearness
            // ratio unstable, so all radiation is treated as diffuse and direct becomes zero.
            if (sinusWinkelSonneZurHorizonat < 0.08)
            {
                einstrahlungDiffus = einstrahlungIn;
            }
            else
            {
                // ClearnessIndex only reads its ref argument, so einstrahlungIn is unchanged by
                // this call.
                einstrahlungDiffus = ClearnessIndex(sinusWinkelSonneZurHorizonat, ref einstrahlungIn, einstrahlungExtrateristrischIn);
            }//ENDE KorrekturFkt fuer Einstrahlung am Horizont
            //************************************
            // ........ERBS ET AL. 1982
            //************************************         

            //Korrektur
            einstrahlungIn = einstrahlungIn * (1 - this.verlusteSpektrumsAbweichung.Value);
            // Both values use the same factor, so direct scales by it too: with v = 0.1, total 500
            // and diffuse 200 become 450 and 180, giving direct 270.
            einstrahlungDiffus = einstrahlungDiffus * (1 - this.verlusteSpektrumsAbweichung.Value);

            // Because ClearnessIndex keeps diffuse between 0 and the total, direct is never
            // negative when the total is non-negative.
            einstrahlungDirekt = einstrahlungIn - einstrahlungDiffus;

            this.einstrahlungDiffusOut.NewValue = einstrahlungDiffus;
            this.einstrahlungDirektOut.NewValue = einstrahlungDirekt;
            this.einstrahlungOut.NewValue = einstrahlungIn;

            this.strahlungsEnergieOut.NewValue = einstrahlungIn * info.StepSize;


            return SimulationStatus.OK;
        }
        #endregion

        #region Berechnungsfunktionen 
        #region ClearnessIndex für diffuse Strahlung aus Einstrahlung (ERBS, KLEIN, DUFFIE)
        /// <summary>
        /// Computes the clearness index kt as the measured total over the horizontal
        /// extraterrestrial irradiance, then returns the total times the diffuse fraction of a
        /// three-piece correlation in kt, clamped to the total.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double ClearnessIndex(double sinusWinkelSonneZurHorizonat, ref double einstrahlung, double einstrahlungExtrateristrisch)
        {
            double einstrahlungExtrateresstrischerIndex;

            einstrahlungExtrateresstrischerIndex = einstrahlungExtrateristrisch * sinusWinkelSonneZurHorizonat;

            // clearnessIndex : clearness index (i.e. total divided by extraterrestrial)                
            double clearnessIndex = 0;
            // Here the sine is at least 0.08, so the denominator is zero only when the
            // extraterrestrial input is zero. kt is then infinite, or NaN if the total is also
            // zero. Both fail the two comparisons below and fall into the constant branch.
            clearnessIndex = (einstrahlung) / einstrahlungExtrateresstrischerIndex;

            double einstrahlungDiffus;

            // Example: kt = 0.2 gives a fraction of 1 - 0.018 = 0.982.
            if (clearnessIndex <= 0.220)        // if clearness < 0.22 then
            {
                einstrahlungDiffus = einstrahlung * (1 - 0.09 * clearnessIndex);
            }
            else if (clearnessIndex <= 0.80)    // elseif clearness <= 0.80 then
            {
                // Example: kt = 0.5 gives 0.9511 - 0.0802 + 1.0970 - 2.0798 + 0.7710, which is
                // about 0.659 of the total as diffuse.
                einstrahlungDiffus = einstrahlung * (0.9511 - 0.1604 * clearnessIndex + 4.388 * Math.Pow(clearnessIndex, 2) - 16.638 * Math.Pow(clearnessIndex, 3) + 12.336 * Math.Pow(clearnessIndex, 4));
            }
            else                               // else
            {
                // For very clear skies a constant 16.5 % diffuse fraction is used.
                einstrahlungDiffus = einstrahlung * 0.165;
            }//Ende

            // The lower clamp runs first and the upper clamp last. With a negative total, the
            // diffuse part becomes 0 and is then replaced by the total itself.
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
