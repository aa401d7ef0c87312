/*
 * Computes irradiance on a tilted collector from horizontal direct and diffuse irradiance,
 * extraterrestrial irradiance, and the sun and collector angles. It splits the result into a
 * directional part (beam plus circumsolar diffuse) and an isotropic part (remaining sky diffuse
 * plus ground reflection). Each step waits until all seven inputs carry new values, then writes
 * five outputs. The energy output is the total irradiance times the step size. Albedo is a monthly
 * array prepared in Initialise and indexed by the month at the step's midpoint.
 */
using System;

using QuareTix.Simulation;
using System.Runtime.CompilerServices;
using QuareTix.SimulationGeneral;
namespace QuareTix.SimulationGeneral
{
    public class EinstrahlungGeneigteFlaeche_HayDavies : Component
    {
        #region Parameters
        /// <summary>Albedo- Rückstrahlvermögen, Annahmen Mittelwert</summary>
        public ParameterArray<double> albedo;
        #endregion

        #region StateVariables
        #endregion

        #region Ports

        /// <summary>Aufstellwinkel Solarkollektor - rad</summary>
        public Port<double> aufstellWinkelKollektorIn;
        /// <summary>Horizontwinkel grad</summary>
        public Port<double> azimutKollektorIn;
        /// <summary>Sonnenhöhenwinkel in rad</summary>
        public Port<double> hoehenWinkelSonneIn;
        /// <summary>Sonnenazimutalwinkel in rad</summary>
        public Port<double> azimutSonneIn;
        /// <summary>Sonneneinstrahlung ohne Atmosphäre W/m2</summary>
        public AveragePort einstrahlungExtrateristischIn;
        /// <summary>Globalstrahlung auf Horizontale Ebene Diffus W/m2</summary>
        public AveragePort einstrahlungDiffusHorizontalIn;
        /// <summary>Globalstrahlung auf Horizontale Ebene direkt W/m2</summary>
        public AveragePort einstrahlungDirektHorizontalIn;

        /// <summary>Anisotropseinstrahlung(gerichterter Strahlunsanteil) in W/m2</summary>
        public AveragePort einstrahlungAnisotropOut;
        /// <summary>Globalstrahlung auf gneigte Ebene isotroper Anteil/Gesamtstrahlung W/m2</summary>
        public AveragePort einstrahlungIsotropOut;
        /// <summary>Gesamtstrahlung auf gneigte Ebene W/m2</summary>
        public AveragePort einstrahlungBruttoOut;

        /// <summary>Gesamtstrahlung auf gneigte Ebene J/m2</summary>
        public SumPort strahlungsEnergieBruttoOut;

        /// <summary>Absorbations-Winkel in rad</summary>
        public AveragePort cosEinfallsWinkelOut;
        #endregion

        #region Constructor
        [MethodImpl(MethodImplOptions.NoInlining)]
        public EinstrahlungGeneigteFlaeche_HayDavies(string name, SimulationInfo info)
            : base(name, info)
        {
            // After Initialise this holds one albedo value per month, and SimulateTimeStep reads
            // the entry for the current month.
            albedo = new ParameterArray<double>(this, "Albedo", Faktor0bis1.Instance);
            aufstellWinkelKollektorIn = new Port<double>(this, "aufstellWKollektorIn", info, AngleContext.Instance, PortClassification.Input);
            azimutKollektorIn = new Port<double>(this, "azimutKollektorIn", info, AngleContext.Instance, PortClassification.Input);
            hoehenWinkelSonneIn = new Port<double>(this, "hSonneIn", info, AngleContext.Instance, PortClassification.Input);
            azimutSonneIn = new Port<double>(this, "azimutSonneIn", info, AngleContext.Instance, PortClassification.Input);

            einstrahlungExtrateristischIn = new AveragePort(this, "EextratIn", info, RadiationContext.Instance, PortClassification.Input);
            einstrahlungDirektHorizontalIn = new AveragePort(this, "EdirektHorizontalIn", info, RadiationContext.Instance, PortClassification.Input);
            einstrahlungDiffusHorizontalIn = new AveragePort(this, "EdiffusHorizontalIn", info, RadiationContext.Instance, PortClassification.Input);

            einstrahlungIsotropOut = new AveragePort(this, "EIsotropOut", info, RadiationContext.Instance, PortClassification.Output);
            einstrahlungAnisotropOut = new AveragePort(this, "EAnIsotropOut", info, RadiationContext.Instance, PortClassification.Output);
            einstrahlungBruttoOut = new AveragePort(this, "EBruttoOut", info, RadiationContext.Instance, PortClassification.Output);
            strahlungsEnergieBruttoOut = new SumPort(this, "strahlungsEnergieBruttoOut", info, RadiationEnergyContext.Instance, PortClassification.Output);
            cosEinfallsWinkelOut = new AveragePort(this, "cosEinfalsWKollektorOut", info, AngleContext.Instance, PortClassification.Output);

        }
        #endregion Constructor

        #region SimulationMethods
        /// <summary>
        /// EinstrahlungNachHayDavies
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {

            // Outputs are only written once every input has a new value, so a step never mixes
            // fresh and stale inputs; until then the component reports that it is waiting.
            if (!(azimutSonneIn.NewValueAvailable && hoehenWinkelSonneIn.NewValueAvailable && einstrahlungExtrateristischIn.NewValueAvailable && einstrahlungDiffusHorizontalIn.NewValueAvailable && einstrahlungDirektHorizontalIn.NewValueAvailable && aufstellWinkelKollektorIn.NewValueAvailable && azimutKollektorIn.NewValueAvailable))
            {
                return SimulationStatus.WAITING_FOR_INPUT;
            }

            double azimutSonne = azimutSonneIn.NewValue;
            double hoehenWinkelSonne = hoehenWinkelSonneIn.NewValue;
            double einstrahlungExtrateristisch = einstrahlungExtrateristischIn.NewValue;
            double einstrahlungDiffusHorizontal = einstrahlungDiffusHorizontalIn.NewValue;
            double einstrahlungDirektHorizontal = einstrahlungDirektHorizontalIn.NewValue;
            double azimutKollektor = azimutKollektorIn.NewValue;
            double horwinkelkoll = aufstellWinkelKollektorIn.NewValue;

            // Both horizontal components being exactly zero is treated as night. All irradiance
            // and energy outputs become zero, and the cosine of incidence is reported as 1 instead
            // of being computed.
            if (einstrahlungDiffusHorizontal == 0 && einstrahlungDirektHorizontal == 0)
            {//Nachts
                einstrahlungAnisotropOut.NewValue = 0;
                einstrahlungIsotropOut.NewValue = 0;
                einstrahlungBruttoOut.NewValue = 0;
                strahlungsEnergieBruttoOut.NewValue = 0;
                cosEinfallsWinkelOut.NewValue = 1;
                return SimulationStatus.COMPUTATION_NEEDED;
            }
            //cosEinfallswinkel
            double cos_einfall = -1 * Math.Cos(hoehenWinkelSonne) * Math.Sin(horwinkelkoll) * Math.Cos(azimutSonne - azimutKollektor + Math.PI) + Math.Sin(hoehenWinkelSonne) * Math.Cos(horwinkelkoll);
            // This is the cosine of the angle between the sun direction and the collector normal.
            // For a horizontal collector (tilt 0) it reduces to sin(sun elevation), so 30°
            // elevation gives 0.5.
            cosEinfallsWinkelOut.NewValue = cos_einfall;
            double flaechenentlastung;
            // When the sun is behind or grazing the collector plane (cosine below 0.01), the tilt
            // factor is zero, which removes both the beam and the circumsolar part.
            if (cos_einfall < 0.01)
            {
                flaechenentlastung = 0;
            }
            else
            {
                // The tilt factor converts horizontal values to the tilted plane as cos_einfall /
                // sin(elevation); zero elevation is guarded to avoid dividing by zero. With tilt 0
                // and 30° elevation the factor is 0.5 / 0.5 = 1.
                if (hoehenWinkelSonne == 0) flaechenentlastung = 0;
                else flaechenentlastung = cos_einfall / (Math.Sin(hoehenWinkelSonne));
            }

            //b
            double nenner = einstrahlungExtrateristisch * Math.Sin(hoehenWinkelSonne);
            // This is the share of direct irradiance relative to extraterrestrial irradiance on a
            // horizontal plane, and it is zero when that denominator is zero. For example, 400
            // W/m2 direct, 1360 W/m2 extraterrestrial and sin 0.5 give 400 / 680 ≈ 0.59.
            double verschiebung = nenner == 0 ? 0 : einstrahlungDirektHorizontal / nenner;
            double eBeam, eDifuse, eSurroundingSurface, eReflection;//              =Ecosinc*Eoh/Eox
            // The month is taken at the middle of the step; subtracting one turns the month number
            // 1–12 into an index 0–11 into the 12-entry array.
            double albedo_mt = albedo.Value[info.MonthOfYear(info.SimulationTime + (int)(info.StepSize / 2d)) - 1];
            // The diffuse share not assigned to the circumsolar region is weighted by the sky view
            // factor (1 + cos tilt) / 2. That factor is 1 for a horizontal collector and 0.5 for a
            // vertical one.
            eDifuse = einstrahlungDiffusHorizontal * (1 - verschiebung) * ((1 + Math.Cos(horwinkelkoll)) / 2);
            // Ground reflection uses global horizontal irradiance times albedo and the ground view
            // factor (1 - cos tilt) / 2. It is therefore zero for a horizontal collector and half
            // of global times albedo for a vertical one.
            eReflection = (einstrahlungDiffusHorizontal + einstrahlungDirektHorizontal) * albedo_mt * ((1 - Math.Cos(horwinkelkoll)) / 2);

            // Beam on the tilted plane is the horizontal direct value scaled by the tilt factor.
            eBeam = einstrahlungDirektHorizontal * flaechenentlastung;
            // The circumsolar diffuse share is treated like beam, using the same tilt factor.
            eSurroundingSurface = einstrahlungDiffusHorizontal * verschiebung * flaechenentlastung;


            // Zusammensetzung des Anteils der Globalstrahlungseinwirkung auf die geneigte Fläche:
            double anisotroperAnteil = eBeam + eSurroundingSurface;
            double isotroperAnteil = eDifuse + eReflection;

            //diffuse Anteil Anisotrop -must-
            einstrahlungAnisotropOut.NewValue = anisotroperAnteil;
            //isotroper Anteil
            einstrahlungIsotropOut.NewValue = isotroperAnteil;
            //sum Strahlungsenergie
            einstrahlungBruttoOut.NewValue = anisotroperAnteil + isotroperAnteil;
            //sum Strahlungsenergie
            strahlungsEnergieBruttoOut.NewValue = (anisotroperAnteil + isotroperAnteil) * info.StepSize;

            return SimulationStatus.COMPUTATION_NEEDED;
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Initialise()
        {
            base.Initialise();
            // SimulateTimeStep indexes albedo by month, so this 12-month setup has to be done
            // before the first step.
            albedo.Initialise12MonthArray();
        }
        #endregion
    }

}
