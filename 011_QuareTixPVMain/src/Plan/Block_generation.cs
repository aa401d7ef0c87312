/*
 * Builds the symbol blocks of a PV wiring plan out of polygons, circles, lines and text. Each
 * public builder lays out its primitives around a standard square or line and hands them to
 * ProduceBlock or CreateBlock. Those name the block, give it one left and one right port, move the
 * primitives onto the block layer and append a legend text as the block's last element. The plan
 * type given to the constructor decides, through IstReduziertesSchema, whether fills are coloured
 * or plain white and black. LegendenText relies on the legend being last, which Wechselrichter
 * uses to strip the legend from a nested switch.
 */
using System;
using SlimDX;
using QuareTix.Common.CAD;
using QuareTix.PV.Main.ProgramConfiguration;
using System.Text.RegularExpressions;
using QuareTix.PV.Main.Properties;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;


namespace QuareTix.PV.Main.Plan {
    public class BlockGeneration {
        /// <summary>
        /// Fixed per instance, so every block this generator builds uses the colour scheme of one
        /// plan type.
        /// </summary>
        private readonly PlanArt _planAusfuehrung;

        public BlockGeneration(PlanArt planAusfuehrung) {
            _planAusfuehrung = planAusfuehrung;
        }

        /// <summary>
        /// True for Schema, Kabelseite and ReducedSchema; those plan types get coloured fills, all
        /// others fall back to white or black.
        /// </summary>
        private bool IstReduziertesSchema { get { return _planAusfuehrung == PlanArt.Schema || _planAusfuehrung == PlanArt.Kabelseite || _planAusfuehrung == PlanArt.ReducedSchema; } }

        #region Blöcke

        public PlanBlock Generatoranschlusskasten() {
            return ProduceBlock(Resources.RS_Generatoranschlusskasten.ToUpper(), new List<PlanElement> { Viereck() });
        }

        public PlanBlock Hausanschlusskasten() {
            var viereck = Viereck();
            viereck.FillColor = IstReduziertesSchema ? ColorsPV.Instance.YellowFillColor : Color.White;
            return ProduceBlock(Resources.RS_Uebergabestelle.ToUpper(), new List<PlanElement> { viereck });
        }

        public PlanBlock PvModul() {
            // The outer module outline is filled light blue in reduced plans and white otherwise;
            // the smaller inner polygon is filled a darker blue or black. The block spans two
            // widths.
            var grosseWiese = new PlanPolygon(StandardVektoren.Null, StandardVektoren.ModulToList) { FillColor = IstReduziertesSchema ? Color.FromArgb(142, 171, 206) : Color.White };
            var kleineWiese = new PlanPolygon(StandardVektoren.ZweimalBreite - StandardVektoren.HalbeBreite, new List<Vector2> { StandardVektoren.HalbeBreite, StandardVektoren.HalbeHoehe, StandardVektoren.HalbeBreite + StandardVektoren.Hoehe, StandardVektoren.HalbeBreite }) { FillColor = IstReduziertesSchema ? Color.FromArgb(86, 130, 182) : Color.Black };

            return CreateBlock(Resources.RS_PVModul.ToUpper(), new List<PlanElement> { grosseWiese, kleineWiese }, StandardVektoren.ZweimalBreite, StandardVektoren.Hoehe);
        }

        public PlanBlock Schalter(bool mitTEndeNichtPfeil, bool withViereck) {
            var abstandVideck = StandardVektoren.ZweimalBreite / 10f;
            var viereck = Viereck();
            // abstandVideck is a tenth of ZweimalBreite. A lead of that length starts at the
            // square's left port, and the left circle is shifted up by half its diameter so the
            // lead ends at the circle's middle.
            var leitungLinks = Leitung(viereck.LeftPorts[0], abstandVideck);
            var ovalLinks = new PlanCircle(leitungLinks.RightPorts[0] - new Vector2(0, StandardVektoren.Kreisdurchmesser.Y / 2f), StandardVektoren.Kreisdurchmesser);
            ovalLinks.LeftPorts.Add(ovalLinks.OrtsVector + new Vector2(0, ovalLinks.Radius));
            ovalLinks.RightPorts.Add(ovalLinks.LeftPorts[0] + new Vector2(StandardVektoren.Kreisdurchmesser.X, 0));
            // The right lead ends exactly on the square's right port, and the right circle sits
            // directly to its left, mirroring the left side.
            var leitungRechts = Leitung(viereck.RightPorts[0] - abstandVideck, abstandVideck);
            var ovalRechts = new PlanCircle(leitungRechts.LeftPorts[0] - new Vector2(StandardVektoren.Kreisdurchmesser.X,
                StandardVektoren.Kreisdurchmesser.Y / 2f), StandardVektoren.Kreisdurchmesser);
            ovalRechts.LeftPorts.Add(leitungRechts.LeftPorts[0] - new Vector2(StandardVektoren.Kreisdurchmesser.X, 0));
            ovalRechts.RightPorts.Add(leitungRechts.LeftPorts[0]);

            // lBreite is the gap left between the two circles once both leads and both diameters
            // are taken from one width. It becomes the horizontal reach of the switch blade.
            var lBreite = StandardVektoren.Breite.X - 2 * abstandVideck.X - 2 * StandardVektoren.Kreisdurchmesser.X;
            var pfeil = new PlanPolygon(ovalLinks.RightPorts[0],new List<Vector2> { StandardVektoren.Hoehe / 4f, new Vector2(lBreite, 0)});
            // A short stroke at the blade's midpoint, offset by an eighth of the height; its end
            // point anchors the T bar or the arrowhead below.
            var pfeilSchraeg = Leitung(pfeil.OrtsVector + new Vector2(lBreite, 0) / 2f + StandardVektoren.Hoehe / 8f, StandardVektoren.Hoehe / 4f);

            PlanElement tEnde;
            // A true value draws a 4-unit bar centred on the stroke end (a T end). Otherwise a
            // black filled triangle is drawn whose tip is 2 units right of that end.
            if (mitTEndeNichtPfeil)
                tEnde = Leitung(pfeilSchraeg.RightPorts[0] - new Vector2(2, 0), new Vector2(4, 0));
            else {
                var tempNeig = new Vector2(0, 2);
                var tempKl = new Vector2(2, 0);
                tEnde = new PlanPolygon(pfeilSchraeg.RightPorts[0] - tempKl - tempNeig / 2f,
                    new List<Vector2> { StandardVektoren.Null, tempNeig + tempKl, 2 * tempKl, StandardVektoren.Null,}) { FillColor = Color.Black };
            }

            var elements = new List<PlanElement> { leitungLinks, ovalLinks, leitungRechts, ovalRechts, pfeil, pfeilSchraeg, tEnde };
            // Inserted at index 0 so the square is drawn first, under the switch lines.
            // Wechselrichter passes false because it draws its own frame.
            if (withViereck) {
                elements.Insert(0, viereck);
            }

            return ProduceBlock(Resources.RS_Schalter.ToUpper(), elements);
        }

        public PlanBlock Sicherung() {
            // Uses only half the height, and CreateBlock receives HalbeHoehe as well. This puts
            // the ports at a quarter of the full height, on the line drawn at HalbeHoehe/2.
            var viereck = StandardVektoren.Viereck(StandardVektoren.Null, StandardVektoren.Breite, StandardVektoren.HalbeHoehe);
            var leitung = StandardVektoren.Leitung(StandardVektoren.HalbeHoehe / 2, StandardVektoren.Breite);
            return CreateBlock(Resources.RS_Sicherung.ToUpper(), new List<PlanElement> { viereck, leitung }, StandardVektoren.Breite, StandardVektoren.HalbeHoehe);
        }

        public PlanBlock TStecker(int anzahl) {
            var viereck = Viereck();
            var tauchen = StandardVektoren.Hoehe * 2f / 3f;
            var ober = StandardVektoren.Hoehe * 1f / 3f;
            var tEnde = new PlanPolygon(StandardVektoren.Null, new List<Vector2> { tauchen, tauchen + StandardVektoren.HalbeBreite, ober + StandardVektoren.HalbeBreite, ober });
            var quadrat = Leitung(StandardVektoren.KleinesQuadrat, StandardVektoren.HalbeBreite);
            var anzahlComponent = new PlanText(viereck.RightPorts[0] - StandardVektoren.Hoehe * 0.8f, StandardVektoren.EinZeichen + StandardVektoren.HalbeBreite) {TextAlign = PlanTextAlignTypes.BottomLeft};
            // With a count of 0 the text element is still added to the block, just without the "x
            // n" text.
            if (anzahl != 0)
                anzahlComponent.Text = String.Format("x {0}", anzahl);

            return ProduceBlock(Resources.RS_T_Stecker.ToUpper(), new List<PlanElement> { viereck, tEnde, quadrat, anzahlComponent });
        }

        public PlanBlock Verbrauch() {
            var kreis = new PlanCircle(StandardVektoren.Null, StandardVektoren.Quadrat) { FillColor = IstReduziertesSchema ? ColorsPV.Instance.GreenFillColor : Color.White };
            // The two diagonals end on the circle. For radius 10, each starts at Center minus
            // (7.07, 7.07) and spans (14.14, 14.14), so both ends are 10 from the centre.
            var sqrt = Convert.ToSingle(Math.Sqrt(2));
            var kreuz1 = Leitung(kreis.Center - new Vector2(kreis.Radius / sqrt, kreis.Radius / sqrt),
                new Vector2(kreis.Radius * sqrt, kreis.Radius * sqrt));
            var kreuz2 = Leitung(kreis.Center - new Vector2(kreis.Radius / sqrt, -kreis.Radius / sqrt),
                new Vector2(kreis.Radius * sqrt, -kreis.Radius * sqrt));
            return ProduceBlock(Resources.RS_Verbrauch.ToUpper(), new List<PlanElement> { kreis, kreuz1, kreuz2 });
        }

        /// <summary>
        /// A stroke of three fifths of the height that starts three fifths of HalbeHoehe before the
        /// given point.
        /// </summary>
        private PlanPolygon LangerBatteriestrich(Vector2 a) {
            return Leitung(a - StandardVektoren.HalbeHoehe * 3f / 5f,
                StandardVektoren.Hoehe * 3f / 5f);
        }

        private PlanPolygon KurzerBatteriestrich(Vector2 a) {
            return Leitung(a - StandardVektoren.HalbeHoehe * 1f / 5f,
                StandardVektoren.Hoehe * 1f / 5f);
        }

        /// <summary>
        /// The 3-unit start line puts the first stroke at x+3. The loop then alternates long and
        /// short strokes 2 units apart, giving eight strokes at x+3, x+5, …, x+17. Unlike the other
        /// blocks, the name is not upper-cased.
        /// </summary>
        public PlanBlock BatterieBank() {
            var viereck = Viereck();
            viereck.FillColor = IstReduziertesSchema ? Color.FromArgb(203, 192, 226) : Color.White;
            var startLeitung = Leitung(viereck.LeftPorts[0], new Vector2(3, 0));
            var tempEndeP = startLeitung.RightPorts[0];
            var elements = new List<PlanElement>();
            elements.Add(viereck);
            for (var alpha = 0; alpha < 4; alpha++) {
                elements.Add(LangerBatteriestrich(tempEndeP));
                tempEndeP += new Vector2(2, 0);

                elements.Add(KurzerBatteriestrich(tempEndeP));
                tempEndeP += new Vector2(2, 0);
            }
            var endLeitung = Leitung(viereck.RightPorts[0] - new Vector2(3, 0), new Vector2(3, 0));

            elements.Add(startLeitung);
            elements.Add(endLeitung);

            return ProduceBlock(Resources.RS_BatterieGross, elements);
        }

        public PlanBlock Wechselrichter(int anzahlMpps, bool mitTrennschalter, bool battWR) {
            var viereck = Viereck();
            // Battery inverters are filled lilac and PV inverters orange in reduced plans, both
            // white otherwise.
            viereck.FillColor = IstReduziertesSchema ? battWR ? Color.FromArgb(203, 192, 226) : Color.FromArgb(255, 117, 43) : Color.White;

            PlanBlock schalter = null;
            PlanPolygon faden = null;
            // With a disconnect switch, the inverter square moves one width to the right. A dashed
            // frame covers the freed first width, and a switch without its own square is drawn
            // there.
            if (mitTrennschalter) {
                viereck.OrtsVector = StandardVektoren.Breite;
                faden = StandardVektoren.Viereck(StandardVektoren.Null, viereck.OrtsVector, StandardVektoren.Hoehe);
                faden.PlanLineType = PlanLineTypes.Strich;
                schalter = Schalter(true, false);
                schalter.OrtsVector = StandardVektoren.Null;
                // Removes the nested switch's legend, which is its last element, so that only its
                // drawing is merged into the inverter block.
                schalter.PlanElements.Remove(schalter.LegendenText());
            }
            // Draws the diagonal of the inverter square, from its origin across the Quadrat
            // extent.
            var innenViereck = Leitung(viereck.OrtsVector, StandardVektoren.Quadrat);

            // The labels read DC in and AC out; for a battery inverter they are swapped.
            var inLabel = new PlanText(viereck.OrtsVector + new Vector2((float)(0.2d * StandardVektoren.Breite.X), StandardVektoren.Hoehe.Y * 3f / 5f), StandardVektoren.EinZeichen) { Text = battWR ? Resources.RS_AC1 : Resources.RS_DC };
            var outLabel = new PlanText(viereck.OrtsVector + new Vector2((float)(0.6d * StandardVektoren.Breite.X), (float)(StandardVektoren.Hoehe.Y * 1d / 5d)),
                StandardVektoren.EinZeichen) { Text = battWR ? Resources.RS_DC : Resources.RS_AC1 };
            var elements = new List<PlanElement> { viereck, innenViereck, inLabel, outLabel };
            var size = StandardVektoren.Breite;
            if (mitTrennschalter) {
                elements.Add(faden);
                elements.AddRange(schalter.PlanElements);
                size = StandardVektoren.ZweimalBreite;
            }

            var inverter = CreateBlock(Resources.RS_Wechselrichter.ToUpper(), elements, size, StandardVektoren.Hoehe);

            // Replaces the single left port with one port per MPP input, spaced evenly over the
            // height. For height 20 and 2 inputs, partOfHeight is 10 and the ports sit at y 5 and
            // 15. For zero or negative counts the loop adds nothing, so LeftPorts ends up empty.
            var partOfHeight = StandardVektoren.Hoehe.Y /(anzahlMpps);
            var tempX = inverter.LeftPorts[0].X;
            var tempY = inverter.OrtsVector.Y + partOfHeight / 2f;
            inverter.LeftPorts.Clear();
            for (var alpha = 0; alpha < anzahlMpps; alpha++) {
                inverter.LeftPorts.Add(new Vector2(tempX, tempY + alpha * partOfHeight));
            }

            return inverter;
        }

        public PlanBlock Zaehler(bool flussRechts) {
            var viereck = Viereck();
            // The meter square is pushed down 4 units to leave room above it for the flow line
            // plan40, drawn at y 0.
            viereck.OrtsVector = new Vector2(0, 4);
            viereck.FillColor = IstReduziertesSchema ? Color.FromArgb(210, 210, 210) : Color.White;

            var strich = Leitung(viereck.OrtsVector + StandardVektoren.HalbeHoehe * 3 / 2, StandardVektoren.Breite);
            strich.LineColor = IstReduziertesSchema ? Color.Black : Color.DimGray;
            var text = new PlanText(strich.OrtsVector - StandardVektoren.HalbeHoehe - new Vector2(0, 2), StandardVektoren.Breite + StandardVektoren.HalbeHoehe) { Text = Resources.RS_Strom1, TextAlign = PlanTextAlignTypes.TopLeft };
            var plan40 = Leitung(StandardVektoren.Null, StandardVektoren.Breite);
            var neig = new Vector2(0, 2);
            var klein = new Vector2(4, 0);
            // A black triangle whose tip lands on plan40's right end, pointing in the flow
            // direction.
            var pfeil = new PlanPolygon(plan40.RightPorts[0] - neig - klein, new List<Vector2> { StandardVektoren.Null, 2 * neig, klein + neig, StandardVektoren.Null }) { FillColor = Color.Black };
            var zaehlerElemente = new List<PlanElement> { viereck, strich, text, plan40, pfeil };
            PlanPolygon pfeil2 = null;
            // For flow in both directions, a second triangle is added with its tip on plan40's
            // left end, pointing left.
            if (!flussRechts) {
                pfeil2 = new PlanPolygon(plan40.LeftPorts[0] - neig, new List<Vector2> { neig, 2 * neig + klein, klein, neig }) { FillColor = Color.Black };
                zaehlerElemente.Add(pfeil2);
            }

            // CreateBlock places ports from the height plus the 4-unit offset. Both ports are then
            // reset to the middle of the shifted square, while the legend text keeps the position
            // CreateBlock gave it.
            var planBlock = CreateBlock(Resources.RS_Zaehler.ToUpper(), zaehlerElemente, StandardVektoren.Breite, StandardVektoren.Hoehe + viereck.OrtsVector);
            planBlock.LeftPorts[0] = viereck.OrtsVector + StandardVektoren.HalbeHoehe;
            planBlock.RightPorts[0] = planBlock.LeftPorts[0] + StandardVektoren.Breite;
            return planBlock;
        }

        #endregion

        #region Methoden

        private PlanBlock ProduceBlock(string name, IList<PlanElement> elements) {
            return CreateBlock(name, elements, StandardVektoren.Breite, StandardVektoren.Hoehe);
        }

        /// <summary>
        /// The ortsVector parameter receives a height. The left port lies at half of it, and the
        /// right port lies size further on, so a block's two ports are size apart.
        /// </summary>
        private PlanBlock CreateBlock(string name, IEnumerable<PlanElement> elements, Vector2 size,
            Vector2 ortsVector) {
            // Strips all whitespace, so a resource text such as "PV Modul" becomes the block name
            // "PVModul".
            var blockName = Regex.Replace(name, @"\s+", string.Empty);
            var pb = new PlanBlock(StandardVektoren.Null) { BlockName = blockName };
            pb.PlanElements.AddRange(elements);
            pb.LeftPorts.Add(ortsVector / 2f);
            pb.RightPorts.Add(pb.LeftPorts[0] + size);
            // Only the passed elements go on the block layer. The legend text is added afterwards
            // and stays on the legend layer.
            foreach (var planElement in elements) {
                planElement.Layer = StandardVektoren.Blocklayer;
            }

            var vautoreninformationstext =
                new PlanText(pb.RightPorts[0] + new Vector2(-StandardVektoren.EinZeichen.X, pb.RightPorts[0].Y), StandardVektoren.EinZeichen + new Vector2(10, 0))
                    {
                        LineColor = StandardVektoren.LegendColor,
                        Layer = StandardVektoren.LegendenLayer
                    };

            // Must remain the last element added, because LegendenText and Wechselrichter find the
            // legend by its last position.
            pb.PlanElements.Add(vautoreninformationstext);
            return pb;
        }

        private PlanPolygon Leitung(Vector2 vector, Vector2 size) {
            // A two-point polyline from vector to vector plus size. Its ports sit at both ends, so
            // builders can chain further parts off them.
            var leitung = new PlanPolygon(vector, new List<Vector2> { StandardVektoren.Null, size });
            leitung.LeftPorts.Add(vector);
            leitung.RightPorts.Add(vector + size);

            return leitung;
        }

        private PlanPolygon Viereck() {
            // The square's ports sit at half height on its left edge and one width to the right of
            // that.
            var viereck = new PlanPolygon(StandardVektoren.Null, StandardVektoren.QuadratToList);
            viereck.LeftPorts.Add(viereck.OrtsVector + StandardVektoren.HalbeHoehe);
            viereck.RightPorts.Add(viereck.LeftPorts[0] + StandardVektoren.Breite);

            return viereck;
        }

        #endregion
    }

    public static class PlanBlockExtend {
        /// <summary>
        /// Returns the last element cast to PlanText. The result is null when the last element is
        /// not text, for example after the legend was removed.
        /// </summary>
        public static PlanText LegendenText(this PlanBlock pb) {
            return pb.PlanElements[pb.PlanElements.Count - 1] as PlanText;
        }

        /// <summary>
        /// Black child lines take on the block's line colour; lines of any other colour keep
        /// theirs. A black block leaves its children unchanged.
        /// </summary>
        public static void SetColor(this PlanBlock pb) {
            if (pb.LineColor == Color.Black)
                return;
            foreach (var planElement in pb.PlanElements.Where(a => a.LineColor == Color.Black)) {
                planElement.LineColor = pb.LineColor;
            }
        }
    }
}
