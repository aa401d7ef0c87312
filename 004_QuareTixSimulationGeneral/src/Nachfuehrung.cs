/*
 * Sets the collector's tilt and azimuth each step from the tracking mode in artDerNachführung.
 * Mode 0 keeps both fixed, mode 1 keeps the tilt fixed and follows the sun's azimuth, and mode 2
 * follows both altitude and azimuth. Every mode waits for the sun altitude and azimuth inputs, and
 * any other mode value throws.
 */
using System;
using System.Text;
using QuareTix.Simulation;

namespace QuareTix.SimulationGeneral
{
    /// <summary>
    /// Berechnung des Auftellwinkel und Ausrichtungswinkel<para></para>
    /// bei einem ev. Nachführung des Kollektors
    /// festerAufstellWinkel fester Auftellwinkel
    /// festerAusrichtungsWinkel feste Ausrichtung
    /// </summary>
    public class Nachfuehrung : Component
    {
        /// <summary>
        /// feste Aufstellwinkel
        /// </summary>
        public Parameter<int> artDerNachführung;
        /// <summary>
        /// Used as the tilt in modes 0 and 1.
        /// </summary>
        public Parameter<double> festerAufstellWinkel;
        /// <summary>
        /// Used only in mode 0; in the tracking modes the sun azimuth replaces it.
        /// </summary>
        public Parameter<double> festerAusrichtungsWinkel;

        #region Ports MeteoData
        public Port<double> hoehenWinkelSonneIn;
        public Port<double> azimutSonneIn;
        #endregion MeteoData

        #region Ports für Kollektor
        public Port<double> aufstellWinkelKollektorOut;
        public Port<double> azimutKollektorOut;
        #endregion Ports für Kollektor

        public Nachfuehrung(string name, SimulationInfo info)
            : base(name, info)
        {
            artDerNachführung = new Parameter<int>(this, Resource.GetString("Nachfuehrung_artDerNachführung"));
            festerAufstellWinkel = new Parameter<double>(this, Resource.GetString("Nachfuehrung_festerAufstellWinkel"), AngleContext.Instance);
            festerAusrichtungsWinkel = new Parameter<double>(this, Resource.GetString("Nachfuehrung_festerAusrichtungsWinkel"), AngleContext.Instance);

            hoehenWinkelSonneIn = new Port<double>(this, Resource.GetString("Nachfuehrung_hoehenWinkelSonneIn"), info, AngleContext.Instance, PortClassification.Input);
            azimutSonneIn = new Port<double>(this, Resource.GetString("Nachfuehrung_azimutSonneIn"), info, AngleContext.Instance, PortClassification.Input);

            aufstellWinkelKollektorOut = new Port<double>(this, Resource.GetString("Nachfuehrung_aufstellWinkelKollektorOut"), info, AngleContext.Instance, PortClassification.Output);
            azimutKollektorOut = new Port<double>(this, Resource.GetString("Nachfuehrung_azimutKollektorOut"), info, AngleContext.Instance, PortClassification.Output);
        }
        
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize,ref double? requestedNextStepSize)
        {
            // Both sun inputs are required even in mode 0, where neither is read.
            if (!azimutSonneIn.NewValueAvailable ||
                !hoehenWinkelSonneIn.NewValueAvailable)
            {
                return SimulationStatus.IncompleteInput;
            }

            double azimutSonne = azimutSonneIn.NewValue;
            double höhenWinkelSonne = hoehenWinkelSonneIn.NewValue;

            double aufstellWinkel, ausrichtungsWinkel;

            switch (artDerNachführung.Value)
            {
                case 0: //feste Auftellwinkel
                    aufstellWinkel = festerAufstellWinkel.Value;
                    ausrichtungsWinkel = festerAusrichtungsWinkel.Value;
                    break;
                case 1: //diffuse Altitude getrackt
                    aufstellWinkel = festerAufstellWinkel.Value;
                    ausrichtungsWinkel = azimutSonne;
                    break;
                case 2: //direkte getrackt
                    // The tilt is set to the sun's zenith angle. For example, an altitude of π/6
                    // gives a tilt of π/3, and a sun at the horizon gives a vertical plane.
                    aufstellWinkel = Math.PI / 2.0 - höhenWinkelSonne;
                    ausrichtungsWinkel = azimutSonne;
                    break;
                // An unknown mode throws before either output is written, so the step produces no
                // orientation.
                default:
                    throw new Exception(Resource.GetString("Nachfuehrung_exceptionNachführung"));
            }
            
            //Ausgabe
            aufstellWinkelKollektorOut.NewValue = aufstellWinkel;
            azimutKollektorOut.NewValue = ausrichtungsWinkel;
            
            return SimulationStatus.OK;
        }
    }
}
