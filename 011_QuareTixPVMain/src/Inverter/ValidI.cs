/*
 * Works out the scale positions for the DC current bar. GrenzeI is the inverter's maximum DC
 * current. The absolute and relative maxima scale it by one plus the limit fractions, and the
 * delivered current comes from ValidationWr. The scale runs from 70% of the smaller of the
 * delivered current and GrenzeI up to 110% of the absolute maximum.
 */
using System;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    public class ValidI
    {
        public double AbsolutesMaximum { get; set; }
        
        public double DifferenzMinimumGrenze { get; set; }

        public double MaximumForThePainting { get; set; }

        public double DifferenzMinimumUndStrom { get; set; }

        public double DifferenzMinimumRelMaximum { get; set; }

        public double DifferenzAbsMaximumMinimum { get; set; }

        public double DifferenzPaintMaximumMinimum { get; set; }

        public double GrenzeI { get; set; }

        public double GelieferterStrom { get; set; }

        public double MinimumForThePainting { get; set; }

        public double RelativesMaximum { get; set; }

        public ValidI(WrObj anObj, ModuleAreaList areaList)
        {
            BerechnenUndInitialisieren(anObj, areaList);
        }

        private void BerechnenUndInitialisieren(WrObj a, ModuleAreaList areaList)
        {
            VerschaltungsGrenzen vG = ModelClass.Instance.InverterData.Verschaltungsgrenzen;

            GrenzeI = a.Inverter.MaxCurrentDc;

            // For example, AbsMaxIwr 0.25 with GrenzeI 20 A gives 25 A.
            AbsolutesMaximum = (1 + vG.AbsMaxIwr.Value) * GrenzeI;

            RelativesMaximum = (1 + vG.RelMaxIwr.Value) * GrenzeI;

            var bigGelieferterStrom = new ValidationWr(a, areaList);
            GelieferterStrom = bigGelieferterStrom.StromWr;

            // Taking the smaller value keeps both the limit and the current above the scale start.
            // For example, 18 A delivered against a 20 A limit gives a start of 12.6 A.
            MinimumForThePainting = 0.7*Math.Min(GelieferterStrom, GrenzeI);

            MaximumForThePainting = 1.1*AbsolutesMaximum;

            DifferenzMinimumGrenze = GrenzeI - MinimumForThePainting;

            DifferenzMinimumUndStrom = GelieferterStrom - MinimumForThePainting;

            DifferenzMinimumRelMaximum = RelativesMaximum - MinimumForThePainting;

            DifferenzAbsMaximumMinimum = AbsolutesMaximum - MinimumForThePainting;

            DifferenzPaintMaximumMinimum = MaximumForThePainting - MinimumForThePainting;
        }
    }
}
