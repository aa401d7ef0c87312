/*
 * Works out the scale positions for the dimensioning-factor bar from the global connection limits
 * and the factor that ValidationWr computes for the given inverter and fields. The scale extends
 * 10 units beyond the absolute limits on each side. Each Differenz property is a span, or an
 * offset from that painting minimum. Everything is computed once in the constructor, so later
 * changes to the limits are not reflected.
 */
using QuareTix.Common;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    public class UeberpruefungWRLeistung
    {
        public double DifferenzAbsMinimumPaintMinimum { get; set; }

        public double MinimumForThePainting { get; set; }

        public double MaximumForThePainting { get; set; }

        public double DifferenzPaintingMinimumMaximum { get; set; }

        public double AbsolutesMaximum { get; set; }

        public double AbsolutesMinimum { get; set; }

        public double DifferenzMinimumMaximum { get; set; }

        public double DifferenzMinimumDimensionierungsfaktor { get; set; }

        public double DifferenzRelMinimumRelMaximum { get; set; }

        public double DifferenzRelMinimumPaintMinimum { get; set; }

        public UeberpruefungWRLeistung(WrObj anObj, ModuleAreaList areaListWR)
        {
            BerechenUndInitialisieren(anObj, areaListWR);
        }

        private void BerechenUndInitialisieren(WrObj a, ModuleAreaList b)
        {
            VerschaltungsGrenzen verschaltungsGrenzen = ModelClass.Instance.InverterData.Verschaltungsgrenzen;

            // The relative minimum is rounded to one decimal, so the design band uses the rounded
            // value while the absolute limits stay unrounded.
            var minimalerDelta = verschaltungsGrenzen.RelMinDimFaktor.ValueGui.Round(1);
            AbsolutesMaximum = verschaltungsGrenzen.AbsMaxDimFaktor.ValueGui;
            AbsolutesMinimum = verschaltungsGrenzen.AbsMinDimFaktor.ValueGui;

            // For example, AbsMin 80 and AbsMax 130 give a painting range of 70 to 140, a span of
            // 70 and a tolerance span of 50.
            MinimumForThePainting = AbsolutesMinimum - 10;
            MaximumForThePainting = AbsolutesMaximum + 10;

            DifferenzPaintingMinimumMaximum = MaximumForThePainting - MinimumForThePainting;

            DifferenzMinimumMaximum = AbsolutesMaximum - AbsolutesMinimum;

            var dimensionierungsfaktor = new ValidationWr(a, b).DimensionierungsfaktorInProz;
            DifferenzMinimumDimensionierungsfaktor = dimensionierungsfaktor - MinimumForThePainting;

            DifferenzRelMinimumRelMaximum = verschaltungsGrenzen.RelMaxDimFaktor.ValueGui - minimalerDelta;

            DifferenzRelMinimumPaintMinimum = minimalerDelta - MinimumForThePainting;

            DifferenzAbsMinimumPaintMinimum = AbsolutesMinimum - MinimumForThePainting;
        }
    }
}
