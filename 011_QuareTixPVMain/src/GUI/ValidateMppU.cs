/*
 * Computes the values for the MPP voltage chart. It starts from the inverter's MPP window and
 * widens it into a relative band and an absolute band, using factors from the connection limits.
 * It then asks the shared `ModulUndElementCalculator` for one module's voltage at a lower and an
 * upper test condition and multiplies each by the modules in series. The calculator's module, area
 * and four conditions must be set before its two Calculate calls, and those settings stay on the
 * shared instance afterwards. Every drawing value ends up as an offset from the chart's lower
 * edge.
 */
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.GUI
{
    public class ValidateMppU
    {
        public ValidateMppU(MppPruefungDTO data)
        {
            InitializeFromMppPruefung( data );
        }

        public double AbsolutesMaximum { get; set; }

        public double AbsolutesMinimum { get; set; }

        public double DifferenzAbsoluteMPPSpannungen { get; set; }

        public double DifferenzObereGrenzeMinimum { get; set; }

        public double DifferenzObererWertMinimum { get; set; }

        public double DifferenzRelMaximumMinimum { get; set; }

        public double DifferenzRelMinimumMinimum { get; set; }

        public double DifferenzUntereGrenzeMinimum { get; set; }

        public double DifferenzUntererWertMinimum { get; set; }

        public string MPPTrackingBereich { get; set; }

        public double ObereGrenze { get; set; }

        public string UnterePruefstelle { get; set; }

        public double UntererWert { get; set; }

        public double ObererWert { get; set; }

        public string OberePruefstelle { get; set; }

        public double UntereGrenze { get; set; }

        public double MaximumForThePainting { get; set; }

        public double MinimumForThePainting { get; set; }

        public double DifferenzPaintingMinimumMaximum { get; set; }

        public double DifferenzAbsMinimuMinimum { get; set; }

        private void InitializeFromMppPruefung( MppPruefungDTO data )
        {
            MppWrapper MppDTO = data.MppWrapper;

            VerschaltungsGrenzen verschaltungsgrenzen = ModelClass.Instance.InverterData.Verschaltungsgrenzen;
            
            UntereGrenze = MppDTO.UmppMin;
            ObereGrenze = MppDTO.UmppMax;

            // The factors are fractions. With `UmppMin` 200, `UmppMax` 800 and relative factors
            // 0.1, the band is 180 to 880.
            double relativesMinimum = UntereGrenze * ( 1 - verschaltungsgrenzen.RelMinMppUFaktor.Value );
            double relativesMaximum = ObereGrenze * ( 1 + verschaltungsgrenzen.RelMaxMppUFaktor.Value );

            // With absolute factors 0.2, the same window gives 160 to 960.
            AbsolutesMinimum = UntereGrenze * ( 1 - verschaltungsgrenzen.AbsMinMppUFaktor.Value );
            AbsolutesMaximum = ObereGrenze * ( 1 + verschaltungsgrenzen.AbsMaxMppUFaktor.Value );

            // The drawing margin is a fixed 50 in the window's units, not a proportion, so the
            // example axis runs from 110 to 1010.
            MaximumForThePainting = AbsolutesMaximum + 50;
            MinimumForThePainting = AbsolutesMinimum - 50;

            // Only " V - " is inserted between the bounds, so no unit follows the upper value.
            MPPTrackingBereich = UntereGrenze + " V - " + ObereGrenze;

            ModulUndElementCalculator calc = ModulUndElementCalculator.Instance;

            // Modul auswählen
            calc.SelectModuleById( ((Product)data.Modul).ID );
            calc.Modulflaeche = data.area;
            // Gefundene Pruefstelle festlegen
            calc.SetNotMppVoltageLowerTemperature( verschaltungsgrenzen.TminMppU.Value );
            calc.SetNotMppVoltageLowerIrradiance( verschaltungsgrenzen.GMinMppU.Value );
            calc.SetNotMppVoltageUpperTemperature( verschaltungsgrenzen.TmaxMppU.Value );
            calc.SetNotMppVoltageUpperIrradiance( verschaltungsgrenzen.GMaxMppU.Value );

            // The calculator returns a per-module voltage, which is scaled to the whole string by
            // `NumberInSeries`.
            double untererWert = calc.CalculateNotMppVoltageLower() * data.Mpp.NumberInSeries;
            double obererWert = calc.CalculateNotMppVoltageUpper() * data.Mpp.NumberInSeries;

            // The irradiance texts (G values) go second in the format call and the temperatures go
            // first.
            string spannungResLower = verschaltungsgrenzen.GMinMppU.ValueAndUnit;
            string temperaturResLower = verschaltungsgrenzen.TminMppU.ValueAndUnit;
            string spannungResUpper = verschaltungsgrenzen.GMaxMppU.ValueAndUnit;
            string temperaturResUpper = verschaltungsgrenzen.TmaxMppU.ValueAndUnit;

            UntererWert = untererWert;
            ObererWert = obererWert;

            UnterePruefstelle = string.Format( Resources.RS_SpannungBeiGundT, temperaturResLower, spannungResLower );
            OberePruefstelle = string.Format( Resources.RS_SpannungBeiGundT, temperaturResUpper, spannungResUpper );

            // Differenzen für die Grafik berechnen
            DifferenzPaintingMinimumMaximum = MaximumForThePainting - MinimumForThePainting;
            // Most differences are heights above `MinimumForThePainting`. The exceptions are
            // `DifferenzAbsoluteMPPSpannungen` and `DifferenzRelMaximumMinimum`, which are band
            // widths, for example 960−160=800 and 880−180=700.
            DifferenzAbsMinimuMinimum = AbsolutesMinimum - MinimumForThePainting;
            DifferenzRelMinimumMinimum = relativesMinimum - MinimumForThePainting;
            DifferenzUntererWertMinimum = untererWert - MinimumForThePainting;
            DifferenzObererWertMinimum = obererWert - MinimumForThePainting;
            DifferenzAbsoluteMPPSpannungen = AbsolutesMaximum - AbsolutesMinimum;
            DifferenzUntereGrenzeMinimum = UntereGrenze - MinimumForThePainting;
            DifferenzObereGrenzeMinimum = ObereGrenze - MinimumForThePainting;
            // `relativesMaximum` is not stored elsewhere, so the relative band is available only
            // as its lower offset plus this width.
            DifferenzRelMaximumMinimum = relativesMaximum - relativesMinimum;
        }
    }
}
