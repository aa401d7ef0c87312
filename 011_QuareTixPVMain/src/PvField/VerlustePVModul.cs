/*
 * Holds the loss settings of a PV module: albedo and soiling, each as twelve monthly values plus a
 * yearly GUI value and a flag that starts false. It also holds GUI values for manufacturer
 * mismatch and diode losses. Copy builds an independent instance with the same values.
 */
using System;
using System.Linq;

namespace QuareTix.PV.Main.PvField
{
    public class VerlustePVModul
    {
        public Double[] AlbedoMonatswerte;
        public ValueForGui<Double> AlbedoJahreswert;
        public Boolean HatAlbedoMonatswerte;
        public Double[] VerschmutzungMonatswerte;
        public ValueForGui<Double> VerschmutzungJahreswert;
        public Boolean HatVerschmutzungsMonatswerte;
        public ValueForGui<Double> MismatchHersteller;
        public ValueForGui<Double> VerlusteInDioden;

        public VerlustePVModul()
        {
            HatAlbedoMonatswerte = false;
            // Defaults: albedo 0.2 and soiling 0.0 in each of the 12 months.
            AlbedoMonatswerte = Enumerable.Repeat(0.2, 12).ToArray();
            AlbedoJahreswert = ValueForGUIFactory.GenerateValueForGUI<Double>(GUIValueIds.Albedo);
            HatVerschmutzungsMonatswerte = false;
            VerschmutzungMonatswerte = Enumerable.Repeat(0.0, 12).ToArray();
            VerschmutzungJahreswert = ValueForGUIFactory.GenerateValueForGUI<Double>(GUIValueIds.Verschmuzung);
            MismatchHersteller = ValueForGUIFactory.GenerateValueForGUI<Double>(GUIValueIds.MismatchHersteller);
            VerlusteInDioden = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.VerlusteInDioden);
        }

        public VerlustePVModul Copy()
        {
            // The nested "X = { Value = ... }" initializers do not replace the ValueForGui
            // objects; they set Value on the ones the constructor just made. The arrays are
            // cloned, so changing the copy's monthly values leaves the original unchanged.
            VerlustePVModul lRetval = new VerlustePVModul()
            {
                HatAlbedoMonatswerte = this.HatAlbedoMonatswerte,
                AlbedoJahreswert = 
                {
                    Value = this.AlbedoJahreswert.Value
                },
                AlbedoMonatswerte = (double[])(this.AlbedoMonatswerte.Clone()),
                HatVerschmutzungsMonatswerte = this.HatVerschmutzungsMonatswerte,
                VerschmutzungJahreswert = 
                {
                    Value = this.VerschmutzungJahreswert.Value,
                },
                VerschmutzungMonatswerte = (double[])(this.VerschmutzungMonatswerte.Clone()),
                VerlusteInDioden = 
                {
                    Value = this.VerlusteInDioden.Value,
                },
                MismatchHersteller = 
                {
                    Value = this.MismatchHersteller.Value,
                }
            };
            return lRetval;
        }
    }
}
