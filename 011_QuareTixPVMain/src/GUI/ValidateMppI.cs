/*
 * Derives the scale bounds for checking an MPP tracker's current. The constructor reads the DTO
 * and the global inverter connection limits once. It stores a lower bound, the generator current,
 * the DC current limit, two tolerance maxima and a drawing maximum, each also as a distance from
 * the lower bound. Later changes to the DTO or limits are not reflected.
 */
using System;
using System.Linq;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.GUI
{
    public class ValidateMppI
    {
        public ValidateMppI(MppPruefungDTO data)
        {
            InitValues(data);
        }

        public double AbsolutesMaximum { get; set; }
        public double DifferenzAbsMaximumMinimum { get; set; }
        public double DifferenzObereGrenzeMinimum { get; set; }
        public double DifferenzOberePruefungMinimum { get; set; }
        public double DifferenzRelMaximumMinimum { get; set; }
        public double Minimum { get; set; }
        public double ObereGrenze { get; set; }
        public double OberePruefung { get; set; }
        public double MaximumForThePainting { get; set; }
        public double DifferenzPaintMaximumMinimum { get; set; }
        void InitValues(MppPruefungDTO a)
        {
            VerschaltungsGrenzen b = ModelClass.Instance.InverterData.Verschaltungsgrenzen;
            ObereGrenze = a.MaxDcCurrent;
            OberePruefung = a.StromImGenerator;

            // The lower bound is 60% of the smaller of limit and generator current, so a limit of
            // 10 A and a generator current of 12 A give 6 A.
            Minimum = 0.6 * Math.Min(ObereGrenze, OberePruefung);

            // RelMaxIwr and AbsMaxIwr are added to 1 as fractions: with a 10 A limit, 0.1 and 0.25
            // give 11 A and 12.5 A, and the drawing maximum becomes 13.75 A.
            double relMaximum = ObereGrenze * (1 + b.RelMaxIwr.Value);
            AbsolutesMaximum = ObereGrenze * (1 + b.AbsMaxIwr.Value);

            MaximumForThePainting = 1.1 * AbsolutesMaximum;
            DifferenzPaintMaximumMinimum = MaximumForThePainting - Minimum;

            DifferenzAbsMaximumMinimum = AbsolutesMaximum - Minimum;
            DifferenzRelMaximumMinimum = relMaximum - Minimum;
            DifferenzObereGrenzeMinimum = ObereGrenze - Minimum;
            DifferenzOberePruefungMinimum = OberePruefung - Minimum;
        }


    }
}
