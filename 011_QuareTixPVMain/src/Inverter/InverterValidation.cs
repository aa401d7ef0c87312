/*
 * Draws the bar-chart bitmaps for one inverter and its module fields: one for the dimensioning
 * factor and one for the DC input current. Each method gets its scale values from a helper
 * (UeberpruefungWRLeistung or ValidI) and passes them to a BalkenPainter. Every position in those
 * values is a distance from the helper's painting minimum. It then adds labelled WertMitLinie
 * markers and paints the bar.
 */
using QuareTix.Common;
using System.Drawing;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.Inverter
{
    public class InverterValidation
    {
        private readonly WrObj wechselrichter;
        private readonly ModuleAreaList areaList;

        public InverterValidation(WrObj wechselrichter, ModuleAreaList areaList)
        {
            this.wechselrichter = wechselrichter;
            this.areaList = areaList;
        }

        public Bitmap PaintDimensionierungsfaktor(int width, int height, bool WithHeader)
        {
            UeberpruefungWRLeistung wrLeisutng = new UeberpruefungWRLeistung(wechselrichter, areaList);

            // The tolerance band runs from the absolute minimum to the absolute maximum, and the
            // design band from the relative minimum to the relative maximum. Both bands are placed
            // by their start offsets from the painting minimum.
            BalkenPainter balken = new BalkenPainter(width, height)
            {
                WithHeader = WithHeader, TitelGrafik = Resources.RS_Dimensionierungsfaktor_des_Wechselrichters_prozent,

                SpanneDerWerte = wrLeisutng.DifferenzPaintingMinimumMaximum,

                MinimalerWert = wrLeisutng.MinimumForThePainting,
                MinimaleZeichengroesse = wrLeisutng.MinimumForThePainting,
                MaximaleZeichengroesse = wrLeisutng.MaximumForThePainting,

                SpanneDesToleranzbereiches = wrLeisutng.DifferenzMinimumMaximum,
                StartwertToleranz = wrLeisutng.DifferenzAbsMinimumPaintMinimum,

                SpanneDesAuslegungsbereiches = wrLeisutng.DifferenzRelMinimumRelMaximum,
                StartwertAuslegung = wrLeisutng.DifferenzRelMinimumPaintMinimum
            };

            // The marker's position is the factor minus the painting minimum. For example, a
            // factor of 105 with a painting minimum of 70 is drawn 35 units along the scale.
            WertMitLinie wertImBerich = new WertMitLinie
                { AbstandAufSkala = wrLeisutng.DifferenzMinimumDimensionierungsfaktor };
            // The label takes DimensionsierungsfaktorRound from a second ValidationWr, while the
            // marker's position comes from DimensionierungsfaktorInProz.
            var faktorAlsProzent = new ValidationWr(wechselrichter, areaList).DimensionsierungsfaktorRound;
            wertImBerich.ConcatTextAndValue(Resources.RS_Faktor, faktorAlsProzent);
            balken.WerteListe.Add(wertImBerich);

            return balken.PaintBar();
        }

        public Bitmap PaintStrom(int width, int height, bool WithHeader)
        {
            ValidI vI = new ValidI(wechselrichter, areaList);

            // No start offsets are set here, so both bands are drawn from the painting minimum and
            // differ only in their spans.
            BalkenPainter balken = new BalkenPainter(width, height)
            {
                WithHeader = WithHeader, TitelGrafik = Resources.RS_Strombereich_des_Wechselrichters_A,

                SpanneDerWerte = vI.DifferenzPaintMaximumMinimum,

                MinimalerWert = vI.MinimumForThePainting,
                MinimaleZeichengroesse = vI.MinimumForThePainting,
                MaximaleZeichengroesse = vI.MaximumForThePainting,

                SpanneDesAuslegungsbereiches = vI.DifferenzMinimumRelMaximum,
                SpanneDesToleranzbereiches = vI.DifferenzAbsMaximumMinimum
            };

            // The inverter's maximum DC current goes into GrenzWerteListe with IstHochgesetzt set,
            // apart from the value markers.
            WertMitLinie wertGrenzwert = new WertMitLinie
                  {
                      AbstandAufSkala = vI.DifferenzMinimumGrenze,
                      IstHochgesetzt = true
                  };
            wertGrenzwert.ConcatTextAndValue(Resources.RS_MaxEingangsstrom, vI.GrenzeI);
            balken.GrenzWerteListe.Add(wertGrenzwert);

            WertMitLinie wertAktuell = new WertMitLinie {AbstandAufSkala = vI.DifferenzMinimumUndStrom};
            // Only the label is rounded to one decimal; the marker's position uses the unrounded
            // current.
            var stromMitEinkommaEinstellig = vI.GelieferterStrom.Round(1);

            wertAktuell.ConcatTextAndValue(Resources.RS_StromBeiSTC, stromMitEinkommaEinstellig);
            balken.WerteListe.Add(wertAktuell);

            return balken.PaintBar();
        }
    }
}
