/*
 * Derives the scale bounds for checking an MPP tracker's power, in the same steps as the current
 * check. ObereGrenze is MaxLeistung, which follows OneMpp, and OberePruefung is the module-based
 * generator power. All values are computed once from the DTO and the global inverter limits, and
 * each bound is also stored as a distance from the lower bound.
 */
using System;
using System.Linq;
using QuareTix.PV.Main.Inverter;

namespace QuareTix.PV.Main.GUI
{
    public class ValidateMppPower
    {
        public ValidateMppPower(MppPruefungDTO data)
        {
            InitValues(data);
        }

        public double AbsolutesMaximum { get; set; }
        public double DifferenzAbsMaximumMinimum { get; set; }
        public double DifferenzObereGrenzeMinimum { get; set; }
        public double DifferenzOberePruefungMinimum { get; set; }
        public double DifferenzRelMaximumMinimum { get; set; }
        public double Leistung { get; set; }
        public double Minimum { get; set; }
        public double ObereGrenze { get; set; }
        public double OberePruefung { get; set; }
        public double MaximumForThePainting { get; set; }
        public double DifferenzPaintMaximumMinimum { get; set; }


        void InitValues(MppPruefungDTO a)
        {
            VerschaltungsGrenzen b = ModelClass.Instance.InverterData.Verschaltungsgrenzen;
            ObereGrenze = a.MaxLeistung;
            OberePruefung = a.Generatorleistung;

            Minimum = 0.6 * Math.Min(ObereGrenze, OberePruefung);

            // Unlike the current check, RelMaxDimFaktor and AbsMaxDimFaktor multiply the limit
            // directly. For example, a 5000 W limit with a 6000 W generator gives a 3000 W
            // minimum, and factors 1.1 and 1.2 give 5500 W and 6000 W.
            double relMaximum = ObereGrenze * b.RelMaxDimFaktor.Value;
            AbsolutesMaximum = ObereGrenze * b.AbsMaxDimFaktor.Value;

            MaximumForThePainting = 1.1 * AbsolutesMaximum;
            DifferenzPaintMaximumMinimum = MaximumForThePainting - Minimum;

            DifferenzAbsMaximumMinimum = AbsolutesMaximum - Minimum;
            DifferenzRelMaximumMinimum = relMaximum - Minimum;
            DifferenzObereGrenzeMinimum = ObereGrenze - Minimum;
            DifferenzOberePruefungMinimum = OberePruefung - Minimum;
        }
    }
}
