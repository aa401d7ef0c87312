/*
 * Forwards a latitude in radians and a day number to a new SonnenstandsBerechnung on every call.
 * The result is either one value for that day or its list of arrays for 24 hours, and no state is
 * kept between calls.
 */
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Data.Entity;
using QuareTix.Simulation;
using AutoMapper;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Calculation.Simulation
{
    public class HoehenwinkelCalculation
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public double CalculateFromMeteo(double latitudeRad, int tagHoechsteSonne)
        {
            QuareTix.SimulationGeneral.Methods.SonnenstandsBerechnung sonnenstand = new QuareTix.SimulationGeneral.Methods.SonnenstandsBerechnung();
            return sonnenstand.Hoehenwinkel(latitudeRad, tagHoechsteSonne);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<double[]> HoehenwinkelFuerTag(double latitudeRad, int tag)
        {
            // The list from HoehenwinkelFuer24h is returned as it comes, without any change.
            QuareTix.SimulationGeneral.Methods.SonnenstandsBerechnung sonnenstand = new QuareTix.SimulationGeneral.Methods.SonnenstandsBerechnung();
            return sonnenstand.HoehenwinkelFuer24h(latitudeRad, tag);
        }
    }
}
