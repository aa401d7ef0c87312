/*
 * Converts horizontal direct and diffuse irradiance into irradiance on a tilted collector plane.
 * The result is split into a beam-like anisotropic part and an isotropic part that includes ground
 * reflection, and the cosine of the incidence angle is also output. Each step waits until all
 * seven inputs have new values. The angles go straight into Math.Sin and Math.Cos, so they are in
 * radians. A monthly albedo value is picked by the month at the middle of the step. With no
 * horizontal irradiance, all irradiance outputs are zero and the cosine is set to 1.
 */
using System;
using System.Text;
using QuareTix.Simulation;

namespace QuareTix.SimulationGeneral
{
    /// <summary>
    /// Berechnung des Einstrahlung und Aufteilung in einen isotropen und anisotropen Anteil
    /// </summary>
    public class EinstrahlungGeneigteFlaeche_Himmelsfaktor : Component
    {
        /// <summary>
        /// Indexed with MonthOfYear(...) - 1, so the array must have an entry for every month
        /// number that call returns.
        /// </summary>
        public ParameterArray<double> albedo;
       
        //Ports Input
        #region Ports für Orientierung
        public Port<double> aufstellwinkelKollektorIn;
        public Port<double> azimutKollektorIn;
        #endregion Ports für Orientierung

        #region Ports für Sonnenstand
        public Port<double> hoehenWinkelSonneIn;
        public Port<double> azimutSonneIn;

        #endregion Ports für Sonnenstand

        #region Ports für Einstrahlung
        public AveragePort einstrahlungExtrateristischIn;
        public AveragePort einstrahlungDiffusHorizontalIn;
        public AveragePort einstrahlungDirektHorizontalIn;
        #endregion Ports für Einstrahlung


        //Ports Output
        #region Ports für Einstrahlung auf den Kollektor
        public AveragePort einstrahlungAnisotropOut;
        public AveragePort einstrahlungIsotropOut;
        public AveragePort einstrahlungBruttoOut;
        #endregion Ports für Einstrahlung auf den Kollektor

        #region Ports für den Einfallswinkel
        public AveragePort cosEinfallsWinkelOut;
        #endregion Ports für den Einfallswinkel

        public EinstrahlungGeneigteFlaeche_Himmelsfaktor(string name, SimulationInfo info)
            : base(name, info)
        {
            albedo = new ParameterArray<double>(this, Resource.GetString("EinstrahlungGeneigteFlaeche_Himmelsfaktor_albedo"));

            aufstellwinkelKollektorIn = new Port<double>(this, Resource.GetString("EinstrahlungGeneigteFlaeche_Himmelsfaktor_aufstellwinkelKollektorIn"), info, AngleContext.Instance, PortClassification.Input);
            azimutKollektorIn = new Port<double>(this, Resource.GetString("EinstrahlungGeneigteFlaeche_Himmelsfaktor_azimutKollektorIn"), info, AngleContext.Instance, PortClassification.Input);
            hoehenWinkelSonneIn = new Port<double>(this, Resource.GetString("EinstrahlungGeneigteFlaeche_Himmelsfaktor_hoehenWinkelSonneIn"), info, AngleContext.Instance, PortClassification.Input);
            azimutSonneIn = new Port<double>(this, Resource.GetString("EinstrahlungGeneigteFlaeche_Himmelsfaktor_azimutSonneIn"), info, AngleContext.Instance, PortClassification.Input);
            einstrahlungExtrateristischIn = new AveragePort(this, Resource.GetString("EinstrahlungGeneigteFlaeche_Himmelsfaktor_einstrahlungExtrateristischIn"), info, RadiationContext.Instance, PortClassification.Input);
            einstrahlungDirektHorizontalIn = new AveragePort(this, Resource.GetString("EinstrahlungGeneigteFlaeche_Himmelsfaktor_einstrahlungDirektHorizontalIn"), info, RadiationContext.Instance, PortClassification.Input);
            einstrahlungDiffusHorizontalIn = new AveragePort(this, Resource.GetString("EinstrahlungGeneigteFlaeche_Himmelsfaktor_einstrahlungDiffusHorizontalIn"), info, RadiationContext.Instance, PortClassification.Input);

            einstrahlungIsotropOut = new AveragePort(this, Resource.GetString("EinstrahlungGeneigteFlaeche_Himmelsfaktor_einstrahlungIsotropOut"), info, RadiationContext.Instance, PortClassification.Output);
            einstrahlungAnisotropOut = new AveragePort(this, Resource.GetString("EinstrahlungGeneigteFlaeche_Himmelsfaktor_einstrahlungAnisotropOut"), info, RadiationContext.Instance, PortClassification.Output);
            einstrahlungBruttoOut = new AveragePort(this, Resource.GetString("EinstrahlungGeneigteFlaeche_Himmelsfaktor_einstrahlungBruttoOut"), info, RadiationContext.Instance, PortClassification.Output);
            cosEinfallsWinkelOut = new AveragePort(this, Resource.GetString("EinstrahlungGeneigteFlaeche_Himmelsfaktor_cosEinfallsWinkelOut"), info, AngleContext.Instance, PortClassification.Output);
        }
        
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize,ref double? requestedNextStepSize)
        {
            // If any input is missing, the method returns IncompleteInput before writing any
            // output.
            if (!azimutSonneIn.NewValueAvailable ||
                !hoehenWinkelSonneIn.NewValueAvailable ||
                !einstrahlungExtrateristischIn.NewValueAvailable ||
                !einstrahlungDiffusHorizontalIn.NewValueAvailable ||
                !einstrahlungDirektHorizontalIn.NewValueAvailable ||
                !aufstellwinkelKollektorIn.NewValueAvailable ||
                !azimutKollektorIn.NewValueAvailable)
            {
                return SimulationStatus.IncompleteInput;
            }

            double azimutSonne = azimutSonneIn.NewValue;
            double höhenwinkelSonne = hoehenWinkelSonneIn.NewValue;
            double einstrahlungExtrateristisch = einstrahlungExtrateristischIn.NewValue;
            double einstrahlungDiffusHorizontal = einstrahlungDiffusHorizontalIn.NewValue;
            double einstrahlungDirektHorizontal = einstrahlungDirektHorizontalIn.NewValue;
            double aufstellwinkelKollektor = aufstellwinkelKollektorIn.NewValue;
            double azimutKollektor = azimutKollektorIn.NewValue;
            if(einstrahlungDiffusHorizontal == 0.0 && einstrahlungDirektHorizontal == 0.0)
            {
                einstrahlungAnisotropOut.NewValue = 0.0;
                einstrahlungIsotropOut.NewValue = 0.0;
                einstrahlungBruttoOut.NewValue = 0.0;
                cosEinfallsWinkelOut.NewValue = 1.0;
                return SimulationStatus.OK;
            }
            //Einfallswinkel
            double alpha, cosa;
            // cosa = sin(h)cos(β) - cos(h)sin(β)cos(γs - γc), which is largest when the azimuth
            // difference is π. Example: h = π/6, β = π/6 and a difference of π give 0.433 + 0.433
            // = 0.866. A horizontal collector (β = 0) gives sin(h).
            cosa = -1.0 * Math.Cos(höhenwinkelSonne) * Math.Sin(aufstellwinkelKollektor) * Math.Cos(azimutSonne - azimutKollektor)
                    + Math.Sin(höhenwinkelSonne) * Math.Cos(aufstellwinkelKollektor);
            // The raw cosine is published before the threshold below, so it can be negative when
            // the sun is behind the plane.
            cosEinfallsWinkelOut.NewValue = cosa;
            // Below 0.010 the sun is behind or grazing the plane, so alpha is 0 and the plane gets
            // no anisotropic irradiance.
            if (cosa < 0.010)
                alpha = 0.0;
            else
            {
                // alpha scales horizontal beam irradiance to the plane. With the numbers above,
                // 0.866 / sin(π/6) = 1.732. The check on sun altitude avoids dividing by zero.
                if (höhenwinkelSonne != 0.0)
                    alpha = cosa / Math.Sin(höhenwinkelSonne);
                else
                    alpha = 0.0;
            }
            // kg is direct horizontal over extraterrestrial horizontal radiation; at altitude zero
            // or zero extraterrestrial input the divisor vanishes, so kg is forced to zero.
            double kgNenner = einstrahlungExtrateristisch * Math.Sin(höhenwinkelSonne);
            double kg = kgNenner != 0.0 ? einstrahlungDirektHorizontal / kgNenner : 0.0;



            double einstrahlungAnisotrop;
            double einstrahlungIsotropMin, einstrahlungIsotropMax;
            double einstrahlungIsotrop;
            double direktAnteil;
            double diffusAnteil;

            // The month is taken at SimulationTime + StepSize/2, so a step that crosses a month
            // boundary uses the month of its midpoint.
            double alb = albedo.Value[info.MonthOfYear(info.SimulationTime + info.StepSize / 2.0) - 1];

            // factor = 1 + cos³β · sqrt(direct / global). A horizontal collector under purely
            // direct light gets 2, and a vertical collector always gets 1 because cos(π/2) = 0.
            double factor = 1 + Math.Pow(Math.Cos(aufstellwinkelKollektor), 3) * Math.Sqrt(einstrahlungDirektHorizontal / (einstrahlungDiffusHorizontal + einstrahlungDirektHorizontal));

            einstrahlungIsotropMax = einstrahlungDiffusHorizontal * ((1.0 - kg) * (1.0 + Math.Cos(aufstellwinkelKollektor)) / (2.0)) * factor;
            // Ground reflection: global horizontal · albedo · (1 - cosβ)/2. It is zero for a
            // horizontal collector and half of global · albedo for a vertical one.
            einstrahlungIsotropMin = (einstrahlungDiffusHorizontal + einstrahlungDirektHorizontal) * alb * (1.0 - Math.Cos(aufstellwinkelKollektor)) / 2.0;

            direktAnteil = einstrahlungDirektHorizontal * alpha;
            // The circumsolar fraction kg of the diffuse irradiance is projected with the same
            // alpha as the beam, so it falls to zero whenever alpha does.
            diffusAnteil = einstrahlungDiffusHorizontal * kg * alpha;
            einstrahlungAnisotrop = direktAnteil + diffusAnteil;
            einstrahlungIsotrop = einstrahlungIsotropMax + einstrahlungIsotropMin;
            einstrahlungAnisotropOut.NewValue = einstrahlungAnisotrop;
            einstrahlungIsotropOut.NewValue = einstrahlungIsotrop;
            // Gross irradiance on the plane is the sum of the two parts, so it is also 0 only when
            // both are.
            einstrahlungBruttoOut.NewValue = einstrahlungAnisotrop + einstrahlungIsotrop;

            return SimulationStatus.OK;
        }
    }
}
