/*
 * Lays out the plan wiring from MPP string blocks into inverter blocks, and from the inverters to
 * a meter block. Each PaintKabelAndWR call consumes the blocks in MPPStraenge and draws offset
 * connector polygons into a new inverter. It records that inverter in _wechselrichter and clears
 * MPPStraenge. PaintWRToZaehler then walks every recorded inverter and looks up its cable and
 * inverter data by the Guid string in Bezeichnung. It draws lines, breaker and FI symbols,
 * cross-section marks and labels, and finally positions the meter. In the Schema and ReducedSchema
 * variants most of these details are left out.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Common.CAD;
using QuareTix.PV.Main.Cable;
using QuareTix.PV.Main.Inverter;
using SlimDX;
using System.Drawing;

namespace QuareTix.PV.Main.Plan
{
    public class PlanMppstoZaehler
    {
        private readonly BlockGeneration _blockGeneration;
        /// <summary>
        /// Grows with each PaintKabelAndWR call and is not cleared in this class.
        /// </summary>
        private readonly List<PlanBlock> _wechselrichter;
        private bool _schalterImWr;
        /// <summary>
        /// Must be assigned before KabelQuerschnitt draws marks, because that method writes the AC
        /// legend's x position.
        /// </summary>
        public PlanKabelLegende kabelLegende;
        private PV.Main.Units.CableUnitController kabelUnitController;
        private bool _isAnlagenWr;
        private List<PlanBlock> _mppStraenge;
        private PlanBlock _zaehler;
        private PlanArt _planAusfuehrung;

        public PlanMppstoZaehler(PlanArt planAusfuehrung)
        {
            MPPStraenge = new List<PlanBlock>();
            _wechselrichter = new List<PlanBlock>();
            _blockGeneration = new BlockGeneration(planAusfuehrung);
            PlanAusfuehrung = planAusfuehrung;
            kabelUnitController = new PV.Main.Units.CableUnitController();
        }

        public bool IsAnlagenWR
        {
            get { return _isAnlagenWr;  }
            set { _isAnlagenWr = value; }
        }

        public List<PlanBlock> MPPStraenge
        {
            get { return _mppStraenge; }
            set { _mppStraenge = value; }
        }

        public bool SchalterImWR
        {
            set
            {
                _schalterImWr = value;
            }
            get
            {
                // The stored flag only counts when a plan exists and the layout is not a flow
                // diagram.
                return ModelClass.Instance.SystemData.HasPlan && !IstFlussdiagramm && _schalterImWr;
            }
        }

        public PlanBlock Zaehler
        {
            get { return _zaehler; }
            set { _zaehler = value; }
        }

        private bool IstFlussdiagramm
        {
            get { return (PlanAusfuehrung == PlanArt.Schema) || (PlanAusfuehrung == PlanArt.ReducedSchema); }

        }

        private PlanArt PlanAusfuehrung
        {
            get { return _planAusfuehrung; }
            set { _planAusfuehrung = value; }
        }

        public float CalculateWrxPos()
        {
            // Example: in a Schaltplan, not an Anlagen inverter, with a switch, this gives 3 + 1 =
            // 4 widths right of the first string's port.
            var posPlus = IsAnlagenWR ? (IstFlussdiagramm ? 5 : 0) : (IstFlussdiagramm ? 8 : 3);
            if (SchalterImWR)
            {
                posPlus++;
            }
            // Requires at least one string with a moved right port.
            return MPPStraenge[0].MovedRightPorts[0].X +
                    (posPlus * StandardVektoren.Breite.X) - (IsAnlagenWR ? StandardVektoren.HalbeBreite.X : 0);
        }

        public List<PlanElement> PaintKabelAndWR(Guid id)
        {
            var result = new List<PlanElement>();
            var wechselrichter = _blockGeneration.Wechselrichter(MPPStraenge.Count, SchalterImWR, false);
            var kreisPos = KreisKoordinatenBestimmen(MPPStraenge.Count, 1);
            var posX = 0f;
            var posY = WrPosYErstellen();
            for (var cc = 0; cc < MPPStraenge.Count; cc++)
            {
                var wr = MPPStraenge[cc];
                // The horizontal run is 6 widths in flow diagrams and 1 otherwise, plus the
                // stagger offset for this string.
                var vector = ((IstFlussdiagramm) ? 6 : 1)*StandardVektoren.Breite + kreisPos[cc];
                // Vertical shift that brings the string's port level with the inverter's left port
                // cc.
                var verticalPosY = wechselrichter.LeftPorts[cc].Y + posY - wr.MovedRightPorts[0].Y;
                var polygonPos = new Vector2(0, verticalPosY);
                // Subtracting the stagger again makes all lines end at the same x, one width past
                // the base run.
                var endPoint = vector + StandardVektoren.Breite - kreisPos[cc];

                var schaltblock = PolygonErstellen(wr.MovedRightPorts[0], vector, polygonPos, endPoint);
                result.Add(schaltblock);
                // Overwritten on each pass, so the last polygon decides the inverter's x.
                posX = schaltblock.OrtsVector.X + endPoint.X;
            }
            wechselrichter.OrtsVector = new Vector2(posX, posY);
            // Stores the Guid as text; PaintWRToZaehler parses it back to look up the inverter and
            // cable.
            wechselrichter.Bezeichnung = id.ToString();
            result.Add(wechselrichter);
            _wechselrichter.Add(wechselrichter);
            // Emptied so the next call starts a fresh set of strings for the next inverter.
            MPPStraenge.Clear();
            return result;
        }

        private String GetQuerschnitt(double wert)
        {
            return kabelUnitController.GetGuiCrossSection(wert);
        }

        public List<PlanElement> PaintWRToZaehler()
        {
            var result = new List<PlanElement>();
            Zaehler = _blockGeneration.Zaehler(true);
            var kreisPos = KreisKoordinatenBestimmen(_wechselrichter.Count, 4);
            var posX = 0f;
            // The shared y level for all inverter-to-meter lines, rounded to a whole unit.
            var posY = 0f + Convert.ToSingle(Math.Round(WrPosYErstellenNeu(), 0));

            for (var cc = 0; cc < _wechselrichter.Count; cc++)
            {
                PlanPolygon linienBlock;
                Vector2 endVector;
                var bereich = _wechselrichter[cc];
                var linie = StandardVektoren.Leitung(bereich.MovedRightPorts[0], StandardVektoren.ViermalBreite);
                var wr = ModelClass.Instance.InverterData.WechselrichterObjekt(new Guid(bereich.Bezeichnung));
                result.AddRange(GetPhasen(linie, wr));
                if (!IstFlussdiagramm) result.Add(linie);
                if (!ModelClass.Instance.ACNetz.IsGesamtverlust)
                {
                    var kabel = ModelClass.Instance.KabelData.KabelForID(new Guid(bereich.Bezeichnung));
                    // Extends the gap line by one width for each missing device, so the end stays
                    // aligned: 1 width with both devices, 3 with neither.
                    var dist = 1;
                    if (!kabel.HasLeitungsschutzschalter) dist++;
                    if (!kabel.HasFI) dist++;

                    var leitungsschutzschalter = _blockGeneration.Schalter(false, false);
                    leitungsschutzschalter.Bezeichnung = kabel.Leitungsschutzschalter;
                    leitungsschutzschalter.OrtsVector = linie.RightPorts[0] - StandardVektoren.HalbeHoehe;
                    
                    // The line starts after the breaker when one is present, otherwise directly at
                    // the first line's end.
                    var leitungschutzschalterLinie = StandardVektoren.Leitung((kabel.HasLeitungsschutzschalter) ? leitungsschutzschalter.MovedRightPorts[0] : linie.RightPorts[0], dist * StandardVektoren.Breite);
                    linienBlock = leitungschutzschalterLinie;

                    var fI = _blockGeneration.Sicherung();
                    fI.Bezeichnung = kabel.FI;
                    fI.OrtsVector = leitungschutzschalterLinie.RightPorts[0] - StandardVektoren.HalbeHoehe / 2;

                    if (!IstFlussdiagramm)
                    {
                        if (kabel.HasLeitungsschutzschalter) result.Add(leitungsschutzschalter);
                        if (kabel.HasFI) result.Add(fI);
                    }

                    // The connector begins after the FI if present, else at the gap line's end.
                    endVector = (kabel.HasFI) ? fI.MovedRightPorts[0] : leitungschutzschalterLinie.RightPorts[0];
                }
                else
                {
                    // In the total-loss case no protection devices are drawn, only a fixed 3-width
                    // line.
                    var dazwischenLinie = StandardVektoren.Leitung(linie.RightPorts[0], 3*StandardVektoren.Breite);
                    linienBlock = dazwischenLinie;
                    endVector = dazwischenLinie.RightPorts[0];
                }

                var vector = StandardVektoren.SechsmalBreite + kreisPos[cc];
                var verticalPosY = StandardVektoren.HalbeHoehe.Y + posY - bereich.MovedRightPorts[0].Y;
                var schaltPolygonPos = new Vector2(0, verticalPosY);
                // A single inverter runs straight; otherwise 2 extra widths are added and the
                // stagger is removed so all lines meet at one x.
                var schaltEndPoint = (_wechselrichter.Count == 1)
                                         ? vector
                                         : vector + 2f*StandardVektoren.Breite - kreisPos[cc];
                // Flow diagrams skip the intermediate lines, so the connector starts at the
                // inverter port itself.
                var vectorFrom = (IstFlussdiagramm) ? bereich.MovedRightPorts[0] : endVector;

                var schaltblock = PolygonErstellen(vectorFrom, vector, schaltPolygonPos, schaltEndPoint);
                schaltblock.LeftPorts.Add(endVector);

                // Draws a junction dot where a vertically offset line joins the shared level.
                if (verticalPosY != 0 && _wechselrichter.Count != 1)
                {
                    var anschlusspunkt =
                        new PlanCircle(vectorFrom + vector + schaltPolygonPos - StandardVektoren.Kreisdurchmesser / 2f,
                                       StandardVektoren.Kreisdurchmesser)
                            {
                                FillColor = Color.Black
                            };
                    result.Add(anschlusspunkt);
                }

                if (!ModelClass.Instance.ACNetz.IsGesamtverlust)
                {
                    result.AddRange(KabelQuerschnitt(schaltblock.LeftPorts[0] + vector/2f));

                    var kabel = ModelClass.Instance.KabelData.KabelForID(new Guid(bereich.Bezeichnung));
                    var text = new PlanText(schaltblock.LeftPorts[0] + StandardVektoren.Schriftabstand,
                                            StandardVektoren.Textgroesse + StandardVektoren.ViermalBreite)
                                   {
                                       Text = String.Format("ACZuLeitung = {0} \n l = {1}", GetQuerschnitt(kabel.QuerschnittAc.Value), kabel.KabellaengeAc.ValueGuiRounded(0) + " "+ kabel.KabellaengeAc.UnitText),
                                       TextAlign = PlanTextAlignTypes.VerticalCenter
                                   };
                    if (!IstFlussdiagramm)
                        result.Add(text);
                }

                if (!IstFlussdiagramm) result.Add(linienBlock);
                result.Add(schaltblock);
                posX = schaltblock.OrtsVector.X + schaltEndPoint.X;
                // Bezeichnung is replaced by the inverter's Id after use, so it no longer holds
                // the lookup Guid string.
                bereich.Bezeichnung = wr.Inverter.Id.ToString();
            }
            // The meter sits at the end of the last connector, 4 units above the shared level.
            Zaehler.OrtsVector = new Vector2(posX, posY - 4f);
            result.Add(Zaehler);
            return result;
        }

        /// <summary>
        /// Returns horizontal stagger offsets so that nested connector lines don't overlap. Counts
        /// up to 3 or above 9 get all zeros. Outer entries get larger offsets in steps of 2 *
        /// number. Example: count 6 with number 1 gives x offsets 4, 2, 0, 0, 2, 4.
        /// </summary>
        private List<Vector2> KreisKoordinatenBestimmen(int count, int number)
        {
            var pos = new List<Vector2>();
            for (var cc = 0; cc < count; cc++)
            {
                var kreis = new Vector2(0);
                pos.Add(kreis);
            }
            if (count <= 3) return pos;

            var dist = (new Vector2(2, 0)*number);

            if (count == 4 || count == 5)
            {
                pos[0] = dist;
                pos[count - 1] = dist;
            }
            if (count == 6 || count == 7)
            {
                pos[0] = dist * 2;
                pos[1] = dist;
                pos[count - 2] = dist;
                pos[count - 1] = dist * 2;
            }
            if (count == 8 || count == 9)
            {
                pos[0] = dist * 3;
                pos[1] = dist * 2;
                pos[2] = dist;
                pos[count - 3] = dist;
                pos[count - 2] = dist * 2;
                pos[count - 1] = dist * 3;
            }

            return pos;
        }

        private float WrPosYErstellenNeu()
        {
            // Starts from the mean y of all inverter ports.
            var result = new {
                y = (_wechselrichter.Aggregate(0f, (summe, wr) => summe + wr.MovedRightPorts[0].Y)) / _wechselrichter.Count
            };
            // "Mittelwert" der y-Koordinaten berechnen
            foreach (var wr in _wechselrichter.Where((wr) => Math.Abs(wr.MovedRightPorts[0].Y - result.y) < 10))
            {
                result = new { y = wr.MovedRightPorts[0].Y };
            }
            return result.y - StandardVektoren.HalbeHoehe.Y;
        }

        /// <summary>
        /// For an odd string count, the middle string's OrtsVector.Y is used. For an even count,
        /// the ports of the two middle strings are averaged; for example, with 4 strings those are
        /// indices 1 and 2. Half a block height is then subtracted.
        /// </summary>
        private float WrPosYErstellen()
        {
            var wr = MPPStraenge[MPPStraenge.Count/2];
            if (MPPStraenge.Count % 2 == 1)
            {
                return wr.OrtsVector.Y;
            }
            return ((wr.MovedRightPorts[0].Y +
                    MPPStraenge[(MPPStraenge.Count/2) - 1].MovedRightPorts[0].Y)/2) - StandardVektoren.HalbeHoehe.Y;
        }

        /// <summary>
        /// Draws one cross-section mark per AC phase, 3 units apart: 1 for single-phase, 3 for
        /// three-phase, 2 otherwise.
        /// </summary>
        private IEnumerable<PlanElement> KabelQuerschnitt(Vector2 pos)
        {
            var result = new List<PlanElement>();
            if (IstFlussdiagramm)
            {
                return result;
            }
            var kreis = StandardVektoren.Leitungsquerschnitt();
            var kreis2 = StandardVektoren.Leitungsquerschnitt();
            var kreis3 = StandardVektoren.Leitungsquerschnitt();
            // Centres the first mark on pos using half of the mark polygon's second point.
            kreis.OrtsVector = pos - kreis.Polygon[1] / 2;
            kreis2.OrtsVector = kreis.OrtsVector + new Vector2(3, 0);
            kreis3.OrtsVector = kreis2.OrtsVector + new Vector2(3, 0);
            result.Add(kreis);
            kabelLegende.OrtsVectorAC.X = kreis.OrtsVector.X;
            if (ModelClass.Instance.ACNetz.IsEinPhasig)
            {
                return result;
            }
            result.Add(kreis2);
            if (ModelClass.Instance.ACNetz.IsDreiPhasig)
            {
                result.Add(kreis3);
            }
            return result;
        }

        /// <summary>
        /// Builds a path of a horizontal run to vectorTo, a vertical step by posPolygon, and a
        /// horizontal run to endOfPolygon. Both branches yield the same absolute points. For a
        /// non-positive offset, the origin moves to the upper end so that the point list stays
        /// non-negative in y.
        /// </summary>
        private PlanPolygon PolygonErstellen(Vector2 vectorFrom, Vector2 vectorTo, Vector2 posPolygon, Vector2 endOfPolygon)
        {
            PlanPolygon polygon;
            if (posPolygon.Y > 0)
            {
                polygon = new PlanPolygon(vectorFrom, new List<Vector2> { StandardVektoren.Null, vectorTo, vectorTo + posPolygon, endOfPolygon + posPolygon });
            }
            else
            {
                var moved = -posPolygon;
                polygon = new PlanPolygon(vectorFrom + posPolygon, new List<Vector2> { moved, vectorTo + moved, vectorTo, endOfPolygon });
            }
            return polygon;
        }

        private IEnumerable<PlanElement> GetPhasen(PlanElement linie, WrObj wr)
        {
            var result = new List<PlanElement>();
            // Phase labels appear only in the Schaltplan, one per PhasenText entry, stacked half a
            // block height apart.
            if (PlanAusfuehrung != PlanArt.Schaltplan)
                return result;
            for (var cc = 0; cc < wr.PhasenText.Count; cc++)
            {
                var text = new PlanText(linie.LeftPorts[0] + StandardVektoren.Schriftabstand + (cc * StandardVektoren.HalbeHoehe), StandardVektoren.Textgroesse + StandardVektoren.ZweimalBreite) { Text = wr.PhasenText[cc], TextAlign = PlanTextAlignTypes.VerticalCenter };
                result.Add(text);
            }
            return result;
        }
    }
}
