using System;
using System.Linq;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Simulation;

namespace QuareTix.PV.Main.Inverter
{
    using QuareTix.Common;

    /// <summary>
    /// Shared static state: Recalculate stores the limits object so the fit step can write into it,
    /// so calls are not independent.
    /// </summary>
    public static class DimensionierungsfaktorBerechnen
    {
        private static VerschaltungsGrenzen grenzen;

        /// <summary>
        /// Mit der Methode Recalculate wird der Dimensionierungsfaktor, 
        /// d.h. das Verhaeltnis zwischen PV-Generatorleistung und Wechselrichterleistung, berechnet. 
        /// </summary>
        public static void Recalculate()
        {
            InverterModel inVal = ModelClass.Instance.InverterData;
            PvGeneratorModel module = ModelClass.Instance.PVModule;
            Recalculate(inVal.Verschaltungsgrenzen, module.Modulfelder);
        }
        /// <summary>
        /// Mit der Methode Recalculate wird der Dimensionierungsfaktor, 
        /// d.h. das Verhaeltnis zwischen PV-Generatorleistung und Wechselrichterleistung, berechnet. 
        /// </summary>
        public static void Recalculate(VerschaltungsGrenzen localGrenzen, ModuleAreaList areaList)
        {
            grenzen = localGrenzen;
            // When the limits object disables calculation, the stored limits keep their current
            // values.
            if (!grenzen.IstDimFaktorBerechnen) return;
            var sF = new SimulationFrameworkController();
            // Power-weighted mean of simulated irradiation: each field's radiation counts by its
            // share of generator power. An empty list or zero total power gives no valid factor;
            // the stored limits then keep their current values.
            double dimFaktor = areaList.Sum(feld => sF.SimulateRadiation(feld)*feld.Generatorleistung)/
                               areaList.Generatorleistung;
            if (double.IsNaN(dimFaktor) || double.IsInfinity(dimFaktor)) return;
            BerechenMitFittungsParametern(dimFaktor);
        }

        /// <summary>
        /// Die Methode berechnet den Dimensionierungsfaktor 
        ///  für die angeschlossene PV-Generatorleistung aus der leistungsgewichteten Einstrahlung
        ///  und setzt daraus die Grenzen für den Dimensionierungsfaktor.
        /// </summary>
        private static void BerechenMitFittungsParametern(double a)
        {
            // The fourth-order polynomial is only used up to 3000; higher irradiation is clamped
            // so the factor stays at its value there.
            a = Math.Min(a, 3000);
            double a4 = Math.Pow(a, 4), a3 = Math.Pow(a, 3), a2 = Math.Pow(a, 2);
            double dimFaktor = 0.000000000000038365175586*a4 - 0.00000000039612835826*a3 + 0.0000015335584755*a2 - 0.0027221251453*a + 2.7989062193;
            // Rounded to two decimals before the offsets, so all four limits share the same
            // rounding.
            dimFaktor = dimFaktor.Round(2);
            // The fitted factor is the upper design limit; design range is factor-0.4..factor,
            // tolerance range is factor-0.6..factor+0.2. Example: factor 1.10 gives 0.70..1.10 and
            // 0.50..1.30.
            grenzen.RelMaxDimFaktor.Value = dimFaktor;
            grenzen.RelMinDimFaktor.Value = dimFaktor - 0.4;
            grenzen.AbsMaxDimFaktor.Value = dimFaktor + 0.2;
            grenzen.AbsMinDimFaktor.Value = dimFaktor - 0.6;
        }
    }
}
