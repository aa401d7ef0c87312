/*
 * Computes the sun's elevation and azimuth and the extraterrestrial irradiance each step for a
 * site given by latitude, longitude and time zone. Time is sampled at the middle of the step.
 * Day-dependent values (irradiance, declination with its sine and cosine, and the equation-of-time
 * term) are recomputed only when the day of year changes and are kept in state variables. Site
 * values are set once in Initialise, which must run before the first step because the helper
 * object is created there.
 */
using System;
using QuareTix.Simulation;
using System.Runtime.CompilerServices;
using QuareTix.SimulationGeneral;
using QuareTix.SimulationGeneral.Methods;
namespace QuareTix.SimulationGeneral
{
    public class SonnenStand_DIN5034 : Component
    {
        #region Parameters
        /// <summary>Breitengrad in grad</summary>
        public Parameter<double> breitenGrad;
        /// <summary>Längengrad in grad</summary>
        public Parameter<double> laengenGrad;
        /// <summary>ZeitZone in h 0=UTC ; +1=Berlin</summary>
        public Parameter<double> zeitZone;
        #endregion

        /// <summary>letzte berechnete Tag- wird nur neu gemacht wenn nötig </summary>
        public StateVariable<int> tag;
        /// <summary>ab tageswechsel konstant</summary>
        public StateVariable<double> einstrahlungExtrateristisch;
        /// <summary>ab tageswechsel konstant </summary>
        public StateVariable<double> deklination;
        /// <summary>ab tageswechsel konstant </summary>
        public StateVariable<double> sinDeklination;
        /// <summary>ab tageswechsel konstant </summary>
        public StateVariable<double> cosDeklination;
        /// <summary>Zeitgleichung (ohne Zeitzonentreffen) wird beim Tageswechsel berechnet (eq of time)</summary>
        public StateVariable<double> ZGL;

        #region Ports
        /// <summary>Sonnenhöhenwinkel zum Horizont [rad]</summary>
        public Port<double> hoehenWinkelSonneOut;
        /// <summary>Sonnenazimutalwinkel in rad</summary>
        public Port<double> azimutSonneOut;
        /// <summary>Einstrahlung ohne Atmosphäre W/m2</summary>
        public Port<double> einstrahlungExtrateristischOut;
        #endregion

        #region InternVariables
        private double sinBreite;
        private double cosBreite;
        private double zeitUTC;
        private SonnenstandsBerechnung sonnenStandsBerechnung;
        #endregion
        #region Constructor
        [MethodImpl(MethodImplOptions.NoInlining)]
        public SonnenStand_DIN5034(string name, SimulationInfo info)
            : base(name, info)
        {
            breitenGrad = new Parameter<double>(this, "Breitengrad (°)", AngleContext.Instance);
            laengenGrad = new Parameter<double>(this, "Längengrad (°)", AngleContext.Instance);

            zeitZone = new Parameter<double>(this, "Zeitzone (UTC+...)");

            tag = new StateVariable<int>(this, "tag", info);
            einstrahlungExtrateristisch = new StateVariable<double>(this, "einstrahlungExtrateristisch", info, RadiationContext.Instance);
            deklination = new StateVariable<double>(this, "deklination", info, AngleContext.Instance);

            cosDeklination = new StateVariable<double>(this, "cosDeklination", info);
            sinDeklination = new StateVariable<double>(this, "sinDeklination", info);
            ZGL = new StateVariable<double>(this, "ZGL", info);

            hoehenWinkelSonneOut = new Port<double>(this, "hSonneOut", info, AngleContext.Instance, PortClassification.Output);
            azimutSonneOut = new Port<double>(this, "azimutSonneOut", info, AngleContext.Instance, PortClassification.Output);
            einstrahlungExtrateristischOut = new Port<double>(this, "EextratOut", info, RadiationContext.Instance, PortClassification.Output);
        }

        #endregion
        #region SimulationMethods

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            // Sampling at the middle of the step, for example time 3600 with step 3600 gives 5400,
            // so the angles represent the step's average position.
            double betrachteterZeitPunkt = info.SimulationTime + info.StepSize / 2d;

            // The daily values are only recomputed when the day of year differs from the one
            // stored in tag, so later steps on the same day reuse the cached state.
            if (info.DayOfYear(betrachteterZeitPunkt) != tag.Value)
            {
                tag.Value = info.DayOfYear(betrachteterZeitPunkt);
                calcSonneStandwerte(tag.Value);
            }
            einstrahlungExtrateristischOut.NewValue = einstrahlungExtrateristisch.Value;

            //anschaulicher macken
            double stunde = info.HourOfDay(betrachteterZeitPunkt) + info.MinuteOfHour(betrachteterZeitPunkt) / 60d;

            // The offset computed in Initialise from time zone and longitude is added to local
            // clock hours, giving the time the angle methods expect.
            double GMTf = stunde + zeitUTC;

            // The elevation combines the current time with the cached daily declination terms and
            // the site's latitude terms.
            double hoehenwinkelSonne = sonnenStandsBerechnung.Hoehenwinkel(GMTf, ZGL.Value, cosBreite, cosDeklination.Value, sinBreite, sinDeklination.Value);
            hoehenWinkelSonneOut.NewValue = hoehenwinkelSonne;

            // Azimuth takes the elevation just computed as input, so it must be calculated after
            // it.
            double azimutSonne = sonnenStandsBerechnung.AzimutSonne(hoehenwinkelSonne, GMTf, ZGL.Value, sinBreite, cosBreite, sinDeklination.Value);
            azimutSonneOut.NewValue = azimutSonne;

            return SimulationStatus.COMPUTATION_NEEDED;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void calcSonneStandwerte(int tagdesJahres)
        {
            // The constant is varied by ±3.3% over the year with the day number. Day 365 gives
            // 1367 × 1.033 ≈ 1412 W/m2, and around day 182 it gives about 1367 × 0.967 ≈ 1322
            // W/m2.
            einstrahlungExtrateristisch.Value = 1367 * (1.0 + 0.033 * Math.Cos(2 * Math.PI * tagdesJahres / 365));
            //zeug														  
            double EOT;//Zeitgleichung
            // Deklination also returns the raw equation of time through EOT, which ZGL converts
            // into the stored value, so these two calls must stay in this order.
            deklination.Value = sonnenStandsBerechnung.Deklination(tagdesJahres, out EOT);
            ZGL.Value = sonnenStandsBerechnung.ZGL(EOT);
            // Sine and cosine of the declination are cached here so each step only evaluates the
            // time-dependent terms.
            cosDeklination.Value = Math.Cos(deklination.Value);
            sinDeklination.Value = Math.Sin(deklination.Value);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Initialise()
        {
            base.Initialise();

            // The latitude terms depend only on the parameter, so they are computed once rather
            // than every step.
            sinBreite = Math.Sin(breitenGrad.Value);
            cosBreite = Math.Cos(breitenGrad.Value);
            sonnenStandsBerechnung = new SonnenstandsBerechnung();
            // The time offset depends only on the time zone and longitude parameters and stays
            // fixed for the whole run.
            zeitUTC = sonnenStandsBerechnung.OffSetZeitZone(zeitZone.Value, laengenGrad.Value);
        }

        #endregion
    }
}
