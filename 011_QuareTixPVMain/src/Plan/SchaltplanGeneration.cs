/*
 * Builds the list of drawing elements for a PV wiring diagram from the ModelClass.Instance model,
 * in the PlanArt variant given to the constructor. GenerateSchaltplan first draws each module area
 * with its MPP trackers, cables and connection blocks, then asks the shared PlanMppstoZaehler for
 * the inverter-to-meter section, then the grid side after the meter, and last the cable legend.
 * Some helpers append straight into _planElements while others return lists that the caller
 * appends, so elements land in the list in the order the drawing calls run. Positions are chained:
 * each helper takes a start vector and hands back a port where the next symbol attaches. The
 * legend anchors and the counter's collected MPP blocks are mutable state filled while drawing and
 * read afterwards.
 */
#region Using Directives
using System;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;

using QuareTix.Common.CAD;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Units;
using slimdx = SlimDX;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Cable;
using QuareTix.Simulation;
#endregion

namespace QuareTix.PV.Main.Plan
{
    public class SchaltplanGeneration
    {
        #region Felder
        private readonly BlockGeneration _blockgeneration;
        private readonly List<PlanElement> _planElements;
        /// <summary>
        /// Shared with the drawing helpers: it collects MPP blocks in MPPStraenge, receives
        /// IsAnlagenWR, SchalterImWR and the legend, draws cables and inverters, and supplies
        /// PaintWRToZaehler and Zaehler for the part after the module areas.
        /// </summary>
        private readonly PlanMppstoZaehler _mppStoZaehler;
        /// <summary>
        /// Its DC, string and AC anchors are set while drawing, X from the cross-section marks and
        /// Y from an area's top, and are read when the legend is emitted last.
        /// </summary>
        private PlanKabelLegende _kabelLegende;
        private CableUnitController _cableUnits;
        private PlanArt _planAusführung;
        #endregion

        /// <summary>
        /// The same plan variant goes to the block and counter builders so that all symbols match
        /// the chosen PlanArt.
        /// </summary>
        public SchaltplanGeneration(PlanArt planAusfuehrung)
        {
            _planElements = new List<PlanElement>();
            _kabelLegende = new PlanKabelLegende();
            PlanAusfuehrung = planAusfuehrung;
            _blockgeneration = new BlockGeneration(planAusfuehrung);
            _mppStoZaehler = new PlanMppstoZaehler(planAusfuehrung);
            _cableUnits = new CableUnitController();
        }

        private PlanArt PlanAusfuehrung
        {
            get { return _planAusführung; }
            set { _planAusführung = value; }
        }

        private bool _isKabelseite
        {
            get { return PlanAusfuehrung == PlanArt.Kabelseite; }
        }

        /// <summary>
        /// True for both full and reduced schema; in schema mode cable runs, cross-section marks
        /// and switches are left out.
        /// </summary>
        private bool _isSchema
        {
            get { return PlanAusfuehrung == PlanArt.Schema || _isReducedSchema; }
        }

        private bool _isReducedSchema
        {
            get { return PlanAusfuehrung == PlanArt.ReducedSchema; }
        }

        /// <summary>
        /// Call order matters: the module areas fill the counter's state before PaintWRToZaehler
        /// runs, the after-meter part reads _mppStoZaehler.Zaehler afterwards, and the legend comes
        /// last so its anchors already hold their final values. KabelData.Init runs first because
        /// the MPP cable lookups made while drawing read KabelData. The returned list is the
        /// _planElements field itself.
        /// </summary>
        public List<PlanElement> GenerateSchaltplan()
        {
            ModelClass.Instance.KabelData.Init();

            _planElements.AddRange(PaintAlleVerschaltungen());
            _planElements.AddRange(_mppStoZaehler.PaintWRToZaehler());
            // HasConsumption decides whether the consumption branch, the battery and the feed-in
            // meter appear in the output.
            _planElements.AddRange(paintAllesWasNachZaehlerKommt(ModelClass.Instance.SystemData.HasConsumption));
            _planElements.AddRange(_kabelLegende.KabelLegende(_isKabelseite));


            return _planElements;
        }

        #region KabelEigenschaften
        /// <summary>
        /// Delegates the display text of a cross-section value to CableUnitController.
        /// </summary>
        private string _getGuiCrossSection(double a)
        {
            return _cableUnits.GetGuiCrossSection(a);
        }
        #endregion

        #region Leitungen

        /// <summary>
        /// Draws the DC connection from the end of string line a. Without a connection element this
        /// is a plain line. Otherwise it is a T-connector, or in its place a switch or a generator
        /// junction box when the cable runs via a GAK, followed by the DC line with its
        /// cross-section mark and label. Returns the end of the line, where the next symbol
        /// attaches.
        /// </summary>
        private slimdx.Vector2 _drawVerknuepfung(PlanElement a, MppKabel b)
        {
            // Adds one extra Breite of line when there is neither a separate switch nor one in the
            // inverter. For example, both flags false give an offset of Breite, and any other
            // combination gives the zero vector.
            slimdx.Vector2 vectorOffset = (!b.TrennschalterSeparat && !b.TrennschalterImWR ? 1 : 0) * StandardVektoren.Breite;

            // Default for the case without a connection element: 7 Breite plus the offset. It is
            // replaced below when a block is drawn, and the line after the block is one Breite
            // shorter.
            PlanPolygon lstrangVerkn = StandardVektoren.Leitung(a.RightPorts[0], StandardVektoren.SechsmalBreite + StandardVektoren.Breite + vectorOffset);

            if (!b.VerknüpfungOhne)
            {
                // Block
                PlanBlock block = _blockgeneration.TStecker(b.DCVerknüpfung);

                if (b.VerknüpfungMitGAK)
                {
                    if (b.TrennschalterImGAK)
                    {
                        block = _blockgeneration.Schalter(true, true);
                    }
                    else
                    {
                        block = _blockgeneration.Generatoranschlusskasten();
                    }
                }

                // Shifts the block by half its height so that it sits centred on the end of the
                // incoming line.
                block.OrtsVector = a.RightPorts[0] - StandardVektoren.HalbeHoehe;
                _planElements.Add(block);

                // Leitung vor Querschnitt
                lstrangVerkn = StandardVektoren.Leitung(block.MovedRightPorts[0], StandardVektoren.SechsmalBreite + vectorOffset);

                // Querschnitt
                PlanPolygon querschnittverkn = StandardVektoren.Leitungsquerschnitt();
                // Centres the mark on the line without the offset extension. With a 7 Breite line
                // and an offset of Breite, the mark sits 3 Breite from the start, minus half the
                // mark's own extent.
                querschnittverkn.OrtsVector = lstrangVerkn.LeftPorts[0] + new slimdx.Vector2((lstrangVerkn.Width() - vectorOffset.X) / 2, 0) - querschnittverkn.Polygon[1] / 2;
                // A second mark shifted 3 units along gives the doubled stroke.
                PlanPolygon querschnittverkn_Text = StandardVektoren.Leitungsquerschnitt();
                querschnittverkn_Text.OrtsVector = querschnittverkn.OrtsVector + new slimdx.Vector2(3, 0);

                // Textblock
                PlanText blockTextverkn = new PlanText(lstrangVerkn.LeftPorts[0] + StandardVektoren.Schriftabstand, StandardVektoren.Textgroesse + StandardVektoren.ViermalBreite)
                {
                    Text = string.Format(Resources.sRS_XXmm, _getGuiCrossSection(b.QuerschnittDc.Value), b.KabellaengeDc.ValueGuiRounded(0) + "m" + b.KabellaengeDc.UnitText)
                };
                // The legend's DC column follows this mark's X; with several MPPs the last one
                // drawn sets it.
                _kabelLegende.OrtsVectorDC.X = querschnittverkn.OrtsVector.X;

                _planElements.Add(querschnittverkn);
                _planElements.Add(querschnittverkn_Text);
                _planElements.Add(blockTextverkn);

                // unverknüpfte Stänge
                if (b.VerknüpfungMitTStecker)
                {
                    // With a T-connector the label is wrapped in the sRS_anDCex2 format together
                    // with the DCVerknüpfung value.
                    blockTextverkn.Text = string.Format(Resources.sRS_anDCex2, b.DCVerknüpfung, blockTextverkn.Text);

                    // The extra text for strands not joined at the connector appears only for a
                    // non-zero count. It is placed two thirds of half a block height away from the
                    // label.
                    if (b.AnzahlUnverknuepfterStraenge != 0)
                    {
                        PlanText blockText3 = new PlanText(blockTextverkn.OrtsVector + StandardVektoren.HalbeHoehe * 2 / 3, StandardVektoren.Textgroesse + StandardVektoren.ViermalBreite)
                        {
                            Text = string.Format(Resources.sRS_OXleungendcvonrmX,
                          b.AnzahlUnverknuepfterStraenge,
                                                        _getGuiCrossSection(b.QuerschnittString.Value),
                                                        b.KabellaengeDc.ValueGuiRounded(0),
                                                        b.KabellaengeDc.UnitText)
                        };
                        _planElements.Add(blockText3);
                    }
                }
            }
            // The line is added after the block and labels in the connector branch, and on its own
            // when there is no connection element.
            _planElements.Add(lstrangVerkn);
            return lstrangVerkn.RightPorts[0];
        }
        #endregion

        #region MPP
        /// <summary>
        /// When Haeufigkeit differs from 1, draws a dashed grey frame around inverter element b
        /// with the count of identical inverters in its corner. A count of 1 draws nothing.
        /// </summary>
        private void _fStrangAngabe(WrObj a, PlanElement b)
        {
            if (a.Haeufigkeit == 1) { return; }

            slimdx.Vector2 bOrt = new slimdx.Vector2(b.RightPorts[0].X, b.TopPorts[0].Y);
            // The frame spans from b's origin to (right port X, top port Y), plus the margin
            // AbstandzuMpPs on both sides, because the frame origin is also moved back by one
            // margin.
            slimdx.Vector2 sizeOffset = bOrt - b.OrtsVector + StandardVektoren.AbstandzuMpPs * 2;

            slimdx.Vector2 cWSize = new slimdx.Vector2(sizeOffset.X, 0);
            slimdx.Vector2 cHSize = new slimdx.Vector2(0, sizeOffset.Y);
            PlanPolygon mppFrame = StandardVektoren.Viereck(b.OrtsVector - StandardVektoren.AbstandzuMpPs, cWSize, cHSize);
            mppFrame.PlanLineType = PlanLineTypes.Gestrichelt;
            mppFrame.LineColor = (Color.DimGray);
            // This right port marks the frame's right edge at the Y of the frame origin.
            mppFrame.RightPorts.Add(mppFrame.OrtsVector + cWSize);
            // A text box of size Quadrat sits 2 units inside the right edge, aligned bottom-right.
            // For example, Haeufigkeit 3 shows 3 followed by the sRS_x text.
            PlanText mppFrameNumber = new PlanText(mppFrame.OrtsVector + cWSize -
                                                   new slimdx.Vector2(2, StandardVektoren.Quadrat.Y), StandardVektoren.Quadrat)
            {
                TextAlign = PlanTextAlignTypes.RechtsUnten,
                Text = a.Haeufigkeit + Resources.sRS_x,
                LineColor = (Color.DimGray)
            };

            _planElements.Add(mppFrame);
            _planElements.Add(mppFrameNumber);

        }

        /// <summary>
        /// Draws one MPP tracker. This is its module group and, outside schema mode, the string
        /// line with its cross-section label, then the DC connection and an optional separate
        /// switch; in total-loss mode it is only a longer plain line. The returned block's single
        /// right port is rewritten to the end of this whole chain, relative to the block origin, so
        /// that callers continue from there.
        /// </summary>
        private PlanBlock _drawMppWithKabel(slimdx.Vector2 ort, MPPTracker mpp, Guid areaID)
        {
            PlanBlock block = _drawPvModule(areaID, ort, mpp.GetDescription());

            // Schema mode stops at the module group, and the block keeps the right port set by
            // _drawPvModule.
            if (_isSchema)
                return block;

            // String line of 6 Breite.
            PlanPolygon lstrangMpp = StandardVektoren.Leitung(block.MovedRightPorts[0], StandardVektoren.ZweimalBreite * 3);
            _planElements.Add(lstrangMpp);

            slimdx.Vector2 vectortonextItem;
            // Cable labels and connection elements are drawn only when the AC network is not set
            // to total loss.
            if (ModelClass.Instance.ACNetz.IsGesamtverlust == false)
            {
                PlanPolygon querschnitt = StandardVektoren.Leitungsquerschnitt();
                // Centres the mark halfway along the string line, for example 3 Breite in for its
                // 6 Breite length.
                querschnitt.OrtsVector = lstrangMpp.LeftPorts[0] + new slimdx.Vector2(lstrangMpp.Width() / 2, 0) - querschnitt.Polygon[1] / 2;
                PlanPolygon querschnitt_text = StandardVektoren.Leitungsquerschnitt();
                querschnitt_text.OrtsVector = querschnitt.OrtsVector + new slimdx.Vector2(3, 0);

                MppKabel kabel = ModelClass.Instance.KabelData.MppKabelForID(mpp);

                // The label shows the string cross-section, the string length with its unit, and
                // the number of strings on this MPP.
                PlanText blockText = new PlanText(lstrangMpp.LeftPorts[0] + StandardVektoren.Schriftabstand, StandardVektoren.Textgroesse + StandardVektoren.ViermalBreite)
                {
                    Text = string.Format(Resources.sRS_XXmmkX
                          , _getGuiCrossSection(kabel.QuerschnittString.Value), kabel.KabellaengeString.ValueGuiRounded(0) + "m" + kabel.KabellaengeString.UnitText, mpp.Strings)
                };
                _kabelLegende.OrtsVectorStrang.X = querschnitt.OrtsVector.X;

                _planElements.Add(querschnitt);
                _planElements.Add(querschnitt_text);
                _planElements.Add(blockText);

                vectortonextItem = _drawVerknuepfung(lstrangMpp, kabel);

                if (kabel.TrennschalterSeparat)
                {
                    // A separate switch sits after the end of the DC connection and moves the
                    // attachment point to its right port.
                    PlanBlock blockAC = _blockgeneration.Schalter(true, false);
                    blockAC.OrtsVector = vectortonextItem - StandardVektoren.HalbeHoehe;
                    vectortonextItem = blockAC.MovedRightPorts[0];

                    _planElements.Add(blockAC);
                }

                // Overwritten for each MPP, so the counter sees the value from the last MPP drawn.
                _mppStoZaehler.SchalterImWR = kabel.TrennschalterImWR;
            }
            else
            {
                // Without cable details the gap is bridged with a plain 8 Breite line, so the
                // chain still ends beyond the string line.
                PlanPolygon lStrang2 = StandardVektoren.Leitung(lstrangMpp.RightPorts[0], StandardVektoren.SechsmalBreite + StandardVektoren.ZweimalBreite);
                _planElements.Add(lStrang2);
                vectortonextItem = lStrang2.RightPorts[0];
            }

            // Ports are stored relative to OrtsVector, hence the subtraction. Clearing first
            // leaves exactly one right port.
            block.RightPorts.Clear();
            block.RightPorts.Add(vectortonextItem - block.OrtsVector);

            return block;
        }

        /// <summary>
        /// Draws a module group as two module symbols joined by a dotted line with a filled
        /// triangle at each end, plus its text. The returned block is not added to the plan. It
        /// only spans the group: it has the first module's left port and a right port at the second
        /// module's right port, relative to the first module's origin.
        /// </summary>
        private PlanBlock _drawPvModule(Guid moduleID, slimdx.Vector2 location, string text)
        {
            PlanBlock modul = _blockgeneration.PvModul();
            // Only the first symbol carries the module ID in Bezeichnung.
            modul.Bezeichnung = moduleID.ToString();
            modul.OrtsVector = location;
            PlanPolygon verbindung1 = StandardVektoren.Leitung(modul.MovedRightPorts[0], StandardVektoren.ZweimalBreite);
            verbindung1.PlanLineType = PlanLineTypes.Gepunktet;
            slimdx.Vector2 shift = new slimdx.Vector2(0, 2);
            slimdx.Vector2 shift1 = new slimdx.Vector2(4, 0);
            // With shift (0,2) and shift1 (4,0), the points land on the line's left end and 4
            // units along, 2 units to either side, forming a triangle that touches the start.
            PlanPolygon pacman1 = new PlanPolygon(verbindung1.LeftPorts[0] - shift,
                     new List<slimdx.Vector2> { shift, 2 * shift + shift1, shift1, shift })
            {
                FillColor = Color.Black
            };
            // Mirror image: the origin is the right end minus (4,2), and the points reach right
            // end minus (4,2), right end minus (4,-2), and the right end itself.
            PlanPolygon pacman2 = new PlanPolygon(verbindung1.RightPorts[0] - shift - shift1,
                new List<slimdx.Vector2> { StandardVektoren.Null, 2 * shift, shift1 + shift, StandardVektoren.Null })
            {
                FillColor = Color.Black
            };
            PlanText modultext = new PlanText(modul.MovedRightPorts[0] + StandardVektoren.Schriftabstand, StandardVektoren.Textgroesse)
            {
                Text = text
            };
            PlanBlock rahmen = _blockgeneration.PvModul();
            // The second symbol is centred on the end of the dotted line.
            rahmen.OrtsVector = verbindung1.RightPorts[0] - StandardVektoren.HalbeHoehe;

            _planElements.Add(modul);
            _planElements.Add(verbindung1);
            _planElements.Add(pacman1);
            _planElements.Add(pacman2);
            _planElements.Add(modultext);
            _planElements.Add(rahmen);

            PlanBlock retMod = new PlanBlock(modul.OrtsVector);
            retMod.LeftPorts.Add(modul.LeftPorts[0]);
            retMod.RightPorts.Add(rahmen.MovedRightPorts[0] - modul.OrtsVector);

            return retMod;
        }
        #endregion

        #region Modulfelder

        /// <summary>
        /// Outside the cable-side view every interconnection qualifies. On the cable side only an
        /// interconnection containing the selected inverter qualifies, which also means
        /// _drawWrAndMpp finds at least one inverter to draw.
        /// </summary>
        private bool _hasPaintableVerschaltungen(PvSystem verschaltung)
        {
            return !_isKabelseite || verschaltung.Any(wr => wr.WrGuid == ModelClass.Instance.KabelData.SelectedWRID);
        }

        /// <summary>
        /// Reduced schema: a single module symbol labelled with the total module count, then the
        /// counter's cable and inverter drawing for the first inverter of the first
        /// interconnection, labelled with the inverter count. This needs at least one
        /// interconnection with one inverter. The last element returned by PaintKabelAndWR must be
        /// a PlanBlock, because the as cast yields null otherwise.
        /// </summary>
        private IEnumerable<PlanElement> _moduleAreaWithAllWr()
        {
            PlanBlock modul = _blockgeneration.PvModul();
            modul.OrtsVector = StandardVektoren.StartPunkt + StandardVektoren.Breite;
            PlanText modultext = new PlanText(modul.MovedRightPorts[0] - new slimdx.Vector2(0, StandardVektoren.Quadrat.Y), StandardVektoren.EinZeichen + StandardVektoren.Breite)
            {
                TextAlign = PlanTextAlignTypes.RechtsUnten,
                Text = ModelClass.Instance.PVModule.AnzahlModuleGesamt + Resources.sRS_x
            };
            // Registered so that it is among the counter's collected MPP blocks when
            // PaintKabelAndWR runs.
            _mppStoZaehler.MPPStraenge.Add(modul);

            var tempVerk = _mppStoZaehler.PaintKabelAndWR(ModelClass.Instance.InverterData.Verschaltungen[0][0].WrGuid);
            PlanBlock lastBlock = tempVerk[tempVerk.Count - 1] as PlanBlock;

            PlanText wrtext = new PlanText(lastBlock.MovedRightPorts[0] - new slimdx.Vector2(0, StandardVektoren.Quadrat.Y), StandardVektoren.EinZeichen + StandardVektoren.Breite)
            {
                TextAlign = PlanTextAlignTypes.RechtsUnten,
                Text = ModelClass.Instance.InverterData.AnzahlWR + Resources.sRS_x
            };

            var retval = new List<PlanElement> { modul, modultext, wrtext };
            retval.AddRange(tempVerk);
            return retval;
        }

        /// <summary>
        /// Walks all interconnections and their occupied module areas, stacking each area rectangle
        /// 1.5 heights past the previous one's top port. Inverters that are not plant inverters are
        /// painted one by one inside _drawWechselrichter. For a plant inverter, the MPP blocks are
        /// gathered across areas, and its cable and inverter are painted once the gathered count
        /// equals AnzahlAllerBelegtenMPPStraenge.
        /// </summary>
        private IEnumerable<PlanElement> PaintAlleVerschaltungen()
        {
            // The counter gets the legend before any drawing, so both work on the same instance
            // that is emitted at the end.
            _mppStoZaehler.kabelLegende = _kabelLegende;

            List<PlanElement> retval = new List<PlanElement>();

            if (_isReducedSchema)
            {
                retval.AddRange(_moduleAreaWithAllWr());
                return retval;
            }

            // The cable-side view starts at the zero vector; the other views start at StartPunkt.
            slimdx.Vector2 wrOrt = _isKabelseite ? StandardVektoren.Null : StandardVektoren.StartPunkt;

            foreach (var v in ModelClass.Instance.InverterData.Verschaltungen)
            {
                if (!_hasPaintableVerschaltungen(v))
                    continue;

                // Set before the areas are drawn, since _drawWechselrichter reads it to decide
                // whether to paint each inverter at once.
                _mppStoZaehler.IsAnlagenWR = v.IsAnlagenWr;

                foreach (Guid moduleAreaID in v.ConnectedModulAreaIDs)
                {
                    if (v.IsFree(moduleAreaID))
                        continue;

                    ModuleArea area = ModelClass.Instance.PVModule.GetModulfeld(moduleAreaID);
                    PlanElement wrStart = _drawWrAndMpp(wrOrt, area, v);
                    wrOrt = wrStart.TopPorts[0] + StandardVektoren.AnderthalbHoehe;

                    // Checked after every area, so the shared inverter is painted right after the
                    // area that completes its set of MPP strings.
                    if (_mppStoZaehler.IsAnlagenWR && _mppStoZaehler.MPPStraenge.Count == v.AnzahlAllerBelegtenMPPStraenge)
                    {
                        retval.AddRange(_mppStoZaehler.PaintKabelAndWR(v[0].WrGuid));
                    }
                }
            }
            return retval;
        }

        /// <summary>
        /// Draws one module area. An empty rectangle is added first, then each inverter of the
        /// interconnection (only the selected one on the cable side), each placed one Hoehe past
        /// the previous inverter's top port. Finally the rectangle is sized around the last
        /// inverter.
        /// </summary>
        private PlanElement _drawWrAndMpp(slimdx.Vector2 location, ModuleArea area, IEnumerable<WrObj> paintedVerschaltung)
        {
            // Starts with no points; _fixAreaRectangleAndLegend adds them once the extent is
            // known, while the element already holds its place in the list ahead of its content.
            PlanPolygon areaRectangle = new PlanPolygon(location, new List<slimdx.Vector2>());
            _planElements.Add(areaRectangle);
            // The content starts one Breite in from the area origin.
            slimdx.Vector2 nextBlockLoc = location + StandardVektoren.Breite;
            PlanElement wrStart = null;
            foreach (WrObj wr in paintedVerschaltung.Where(wr => !_isKabelseite || wr.WrGuid == ModelClass.Instance.KabelData.SelectedWRID))
            {

                wrStart = _drawWechselrichter(wr, nextBlockLoc + StandardVektoren.Hoehe, area);
                nextBlockLoc = wrStart.TopPorts[0] + StandardVektoren.Hoehe;
                _fStrangAngabe(wr, wrStart);
            }
            _fixAreaRectangleAndLegend(location, areaRectangle, area, wrStart);
            return areaRectangle;
        }

        /// <summary>
        /// Draws this inverter's occupied MPP trackers that belong to the area, 1.5 heights apart,
        /// and collects them in the counter. Returns a port-only element: its top port is one Hoehe
        /// past the last tracker's origin, and its right port is at the counter's inverter X and
        /// the last tracker's right-port Y. Needs at least one matching tracker, since mpptrackers
        /// stays null otherwise.
        /// </summary>
        private PlanElement _drawWechselrichter(WrObj wr, slimdx.Vector2 location, ModuleArea area)
        {
            PlanBlock mpptrackers = null;
            slimdx.Vector2 nextBlockLoc = location;

            foreach (MPPTracker mpp in wr.MppListe.Where(t => t.IsFree == false && t.ModuleAreaID == area.ModulfeldId))
            {
                mpptrackers = _drawMppWithKabel(nextBlockLoc, mpp, area.Modul.ID);
                nextBlockLoc += StandardVektoren.AnderthalbHoehe;
                _mppStoZaehler.MPPStraenge.Add(mpptrackers);
            }
            PlanElement wrRect = new PlanElement(location);
            wrRect.TopPorts.Add(mpptrackers.OrtsVector + StandardVektoren.Hoehe);
            wrRect.RightPorts.Add(new slimdx.Vector2(_mppStoZaehler.CalculateWrxPos(), mpptrackers.MovedRightPorts[0].Y));
            // Non-plant inverters get their cable and inverter drawn now. The list is then cleared
            // so that the next inverter starts empty.
            if (_mppStoZaehler.IsAnlagenWR == false)
            {
                _planElements.AddRange(_mppStoZaehler.PaintKabelAndWR(wr.WrGuid));
                _mppStoZaehler.MPPStraenge.Clear();
            }
            return wrRect;
        }
        /// <summary>
        /// Gives the area rectangle its outline, from location to one Hoehe past lastElem's top
        /// port and one Breite past its right port X. It then styles the rectangle, adds its ports
        /// and ID, places the area name, and sets the legend row.
        /// </summary>
        private void _fixAreaRectangleAndLegend(slimdx.Vector2 location, PlanPolygon areaRectangle, ModuleArea area, PlanElement lastElem)
        {
            slimdx.Vector2 sizeWallV = new slimdx.Vector2(0, lastElem.TopPorts[0].Y - location.Y) + StandardVektoren.Hoehe;
            slimdx.Vector2 sizeWallH = new slimdx.Vector2(lastElem.RightPorts[0].X - location.X, 0) + StandardVektoren.Breite;
            // Five points that close back on the origin: a height vector V and a width W give the
            // corners 0, V, V+W, W and 0 again.
            areaRectangle.Polygon.AddRange(new List<slimdx.Vector2> {
                            StandardVektoren.Null,
                            sizeWallV,
                            sizeWallV + sizeWallH,
                            sizeWallH,
                            StandardVektoren.Null
                        });
            areaRectangle.PlanLineType = PlanLineTypes.Gestrichelt;
            // Grey fill (230,230,230) in schema mode, white otherwise.
            areaRectangle.FillColor = _isSchema ? Color.FromArgb(230, 230, 230) : Color.White;
            areaRectangle.TopPorts.Add(areaRectangle.OrtsVector + sizeWallV);
            areaRectangle.LeftPorts.Add(areaRectangle.OrtsVector);
            areaRectangle.Bezeichnung = area.ModulfeldId.ToString();

            PlanText ctext;
            // Marker in the legend layer at the far corner of the top edge, half a Breite in; no
            // text is set on it here.
            PlanText modultext = new PlanText(areaRectangle.TopPorts[0] + sizeWallH - StandardVektoren.HalbeBreite, StandardVektoren.EinZeichen)
            {
                LineColor = StandardVektoren.LegendColor,
                Layer = StandardVektoren.LegendenLayer
            };
            ctext = modultext;

            PlanText areaRectangleText = new PlanText(areaRectangle.TopPorts[0] + StandardVektoren.Schriftabstand,
                                                      new slimdx.Vector2(200, StandardVektoren.HalbeHoehe.Y))
            {
                Text = area.ModulflaechenName,
                TextAlign = PlanTextAlignTypes.RechtsUnten
            };

            // All three legend rows take this area's top Y, so after the loop they follow the last
            // area drawn.
            _kabelLegende.OrtsVectorDC.Y = _kabelLegende.OrtsVectorStrang.Y = _kabelLegende.OrtsVectorAC.Y = areaRectangle.TopPorts[0].Y;
            _planElements.Add(ctext);
            _planElements.Add(areaRectangleText);
        }
        #endregion

        #region Battery
        /// <summary>
        /// Battery branch off netzleit. It is empty when the system has no battery. Otherwise it
        /// holds a junction dot, a 2 Breite line, a battery inverter, a half-Breite line, the
        /// battery bank tagged with its type ID, and the battery count.
        /// </summary>
        private IEnumerable<PlanElement> _paintBattery(PlanPolygon netzleit)
        {
            var tempvar = new List<PlanElement>();

            if (ModelClass.Instance.SystemData.HasBatterySytem == false)
                return tempvar;

            // LeftPorts[0] plus half of Polygon[1] anchors both the dot and the branch line; the
            // dot is moved back by half its diameter so that it is centred on that point.
            PlanCircle cmp1 = new PlanCircle(netzleit.LeftPorts[0] + netzleit.Polygon[1] / 2 - StandardVektoren.Kreisdurchmesser / 2,
                StandardVektoren.Kreisdurchmesser)
            {
                FillColor = Color.Black
            };
            PlanPolygon wrLeitung = StandardVektoren.Leitung(netzleit.LeftPorts[0] + netzleit.Polygon[1] / 2, StandardVektoren.ZweimalBreite);
            PlanBlock batteriewr = _blockgeneration.Wechselrichter(1, false, true);
            batteriewr.OrtsVector = wrLeitung.RightPorts[0] - StandardVektoren.HalbeHoehe;
            batteriewr.Bezeichnung = "PV.BatteryWR.Symbol";
            PlanPolygon batterieleitung = StandardVektoren.Leitung(batteriewr.MovedRightPorts[0], StandardVektoren.HalbeBreite);
            PlanBlock batterieBlock = _blockgeneration.BatterieBank();
            batterieBlock.OrtsVector = batterieleitung.RightPorts[0] - StandardVektoren.HalbeHoehe;
            batterieBlock.Bezeichnung = ModelClass.Instance.BatterySystem.BatteryType.ID.ToString();

            PlanText batterieNumber = new PlanText(batterieBlock.MovedRightPorts[0] - StandardVektoren.Hoehe, StandardVektoren.EinZeichen + StandardVektoren.HalbeBreite);
            batterieNumber.Text = ModelClass.Instance.BatterySystem.NumberOfBatteries + Resources.sRS_x;
            batterieNumber.TextAlign = PlanTextAlignTypes.RechtsUnten;

            tempvar.Add(cmp1);
            tempvar.Add(wrLeitung);
            tempvar.Add(batteriewr);
            tempvar.Add(batterieleitung);
            tempvar.Add(batterieBlock);
            tempvar.Add(batterieNumber);
            return tempvar;
        }
        #endregion

        /// <summary>
        /// Draws everything after the main meter, and nothing on the cable side. CA adds the
        /// main-meter switch, the branch with battery and consumption, and the feed-in meter.
        /// Without CA those elements are built but not returned, and the AC line starts straight at
        /// the main meter. Schema mode drops the AC line and the disconnection point and draws the
        /// grid line from where the AC line would start.
        /// </summary>
        private IEnumerable<PlanElement> paintAllesWasNachZaehlerKommt(bool CA)
        {
            var retval = new List<PlanElement>();

            if (_isKabelseite)
                return retval;

            #region Leitung, Zähler, Verbrauch

            PlanPolygon toZaehler = StandardVektoren.Leitung(_mppStoZaehler.Zaehler.MovedRightPorts[0], StandardVektoren.ZweimalBreite);
            PlanBlock schalterzw = _blockgeneration.Schalter(false, false);
            schalterzw.OrtsVector = toZaehler.RightPorts[0] - StandardVektoren.HalbeHoehe;

            // In schema mode this line starts at the meter and bypasses the switch.
            PlanPolygon wrwechselrichter = StandardVektoren.Leitung(_isSchema ? _mppStoZaehler.Zaehler.MovedRightPorts[0] : schalterzw.MovedRightPorts[0]
                                                                    , StandardVektoren.ZweimalBreite);

            // Junction dot one Breite before the line end, centred by half its diameter.
            PlanCircle punktanz1 = new PlanCircle(wrwechselrichter.RightPorts[0] - StandardVektoren.Breite - StandardVektoren.Kreisdurchmesser / 2, StandardVektoren.Kreisdurchmesser)
            {
                FillColor = Color.Black
            };
            // The negative length sends the branch 4 heights against the Hoehe direction from the
            // junction.
            PlanPolygon netzleitung = StandardVektoren.Leitung(wrwechselrichter.RightPorts[0] - StandardVektoren.Breite, -StandardVektoren.Hoehe * 4);

            // The battery is drawn only when there is consumption, since _paintBattery is called
            // only here.
            if (CA)
                retval.AddRange(_paintBattery(netzleitung));

            // Verbraucher in Summe aller WR
            var storage = new List<PlanElement>();
            // A detailed plan gets a dot, a short line and the consumption text with its annual
            // value; schema mode gets a consumption block symbol instead.
            if (!_isSchema)
            {
                PlanCircle punktanz2 = new PlanCircle(netzleitung.RightPorts[0] - StandardVektoren.Kreisdurchmesser / 2, StandardVektoren.Kreisdurchmesser)
                {
                    FillColor = Color.Black
                };
                PlanPolygon vleitung = StandardVektoren.Leitung(netzleitung.RightPorts[0] - StandardVektoren.Breite, StandardVektoren.ZweimalBreite);
                PlanText vtext = new PlanText(vleitung.LeftPorts[0] - StandardVektoren.Hoehe - StandardVektoren.Breite, StandardVektoren.SechsmalBreite + StandardVektoren.HalbeHoehe)
                {
                    Text = string.Format(Resources.sR_OXYZ, Resources.RS_Verbrauch, ModelClass.Instance.VerbrauchData.Verbrauch.JahreswertGui),
                    TextAlign = PlanTextAlignTypes.Rechts
                };

                storage.AddRange(new List<PlanElement> { punktanz2, vleitung, vtext });
            }
            else
            {
                PlanBlock consumption = _blockgeneration.Verbrauch();
                consumption.OrtsVector = netzleitung.RightPorts[0] - StandardVektoren.Hoehe - StandardVektoren.HalbeBreite;
                storage.AddRange(new List<PlanElement> { consumption });
            }

            #endregion

            #region Einspeisezähler, AC-Leitung, Trennstelle

            PlanBlock einspzaehler = _blockgeneration.Zaehler(false);
            // Feed-in meter centred on the line end and shifted a further 4 units in Y.
            einspzaehler.OrtsVector = wrwechselrichter.RightPorts[0] - StandardVektoren.HalbeHoehe - new slimdx.Vector2(0, 4);

            // Without consumption the feed-in meter is not in the output, so the AC line starts at
            // the main meter.
            PlanPolygon acLeitung = StandardVektoren.Leitung(CA ? einspzaehler.MovedRightPorts[0] : _mppStoZaehler.Zaehler.MovedRightPorts[0],
                                                             StandardVektoren.ZweimalBreite);

            PlanBlock trennstelle = _blockgeneration.Schalter(false, false);
            trennstelle.OrtsVector = acLeitung.RightPorts[0] - StandardVektoren.HalbeHoehe;

            // Schema mode starts at acLeitung's origin, since acLeitung and the switch are left
            // out below.
            PlanPolygon netzleitungHak = StandardVektoren.Leitung(_isSchema ? acLeitung.OrtsVector : trennstelle.MovedRightPorts[0],
                                                   StandardVektoren.ZweimalBreite);

            PlanBlock hausanschlusskasten = _blockgeneration.Hausanschlusskasten();
            hausanschlusskasten.OrtsVector = netzleitungHak.RightPorts[0] - StandardVektoren.HalbeHoehe;
            PlanPolygon netzrest = StandardVektoren.Leitung(hausanschlusskasten.MovedRightPorts[0], StandardVektoren.ZweimalBreite);
            // A cross line of 2 Hoehe centred on the end of netzrest, starting one Hoehe before
            // it.
            PlanPolygon netzende = StandardVektoren.Leitung(netzrest.RightPorts[0] - StandardVektoren.Hoehe, StandardVektoren.Hoehe * 2);
            PlanCircle punktanz3 = new PlanCircle(netzrest.RightPorts[0] - StandardVektoren.Kreisdurchmesser / 2, StandardVektoren.Kreisdurchmesser)
            {
                FillColor = Color.Black
            };
            PlanText netztext = new PlanText(netzende.RightPorts[0] - StandardVektoren.HalbeHoehe, StandardVektoren.Textgroesse + StandardVektoren.Breite)
            {
                Text = string.Format(Resources.sR_OXYZ, ModelClass.Instance.ACNetz.NetzSpannung.ValueAndUnit, Resources.RS_Netz),
                TextAlign = PlanTextAlignTypes.Rechts
            };

            // Parts that depend on consumption.
            if (CA)
            {
                retval.Add(toZaehler);
                retval.Add(schalterzw);
                retval.Add(wrwechselrichter);
                retval.Add(netzleitung);
                retval.Add(punktanz1);
                retval.AddRange(storage);
                retval.Add(einspzaehler);
            }
            if (!_isSchema)
            {
                retval.Add(acLeitung);
                retval.Add(trennstelle);
            }
            // Grid connection parts shared by all plans except the cable-side view.
            retval.Add(netzleitungHak);
            retval.Add(hausanschlusskasten);
            retval.Add(netzrest);
            retval.Add(netzende);
            retval.Add(netztext);
            retval.Add(punktanz3);

            #endregion

            return retval;
        }
    }
}
