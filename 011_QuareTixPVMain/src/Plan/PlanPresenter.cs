/*
 * Builds a PV circuit plan as a list of PlanElement objects and outputs it either as a GDI+ bitmap
 * or as a DXF file. Elements come from SchaltplanGeneration, with an optional legend from
 * PlanLegende and an optional drawing frame from PlanZeichnungsRahmen. For bitmaps, PaintElements
 * must run before PaintSchaltplan: it stores the generated elements and sets Width and
 * HeightBitmap, which PaintSchaltplan then uses for scaling, drawing and pen widths. Pens and
 * brushes are cached in shared lists while drawing and are disposed at the end of each
 * PaintSchaltplan call.
 */
namespace QuareTix.PV.Main.Plan
{
    using SlimDX;
    using System;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Drawing.Text;
    using System.Linq;
    using System.Runtime.CompilerServices;
    using QuareTix.Common;
    using QuareTix.Common.CAD;
    using QuareTix.PV.Main.Project;
    using QuareTix.PV.Main.ProgramConfiguration;
    using QuareTix.PV.Main.Properties;

    /// <summary>
    /// Presenter für die Erstellung eines Plans
    /// </summary>
    public class PlanPresenter : IPlanPresenter
    {
        /// <summary>
        /// Set by PaintElements and read by PaintSchaltplan; it stays null until PaintElements has
        /// run.
        /// </summary>
        private List<PlanElement> elements;
        /// <summary>
        /// Cache of brushes keyed by color, filled by GetBrush and emptied by SetFreeObjects after
        /// each bitmap.
        /// </summary>
        private List<SolidBrush> solidBrushList = new List<SolidBrush>();
        /// <summary>
        /// Cache of pens keyed by color and dash style, filled by GetPen and emptied by
        /// SetFreeObjects after each bitmap.
        /// </summary>
        private List<Pen> penList = new List<Pen>();

        /// <summary>
        /// Shared formats handed out by GetStringFormat; they only set horizontal alignment inside
        /// the text rectangle.
        /// </summary>
        private StringFormat sfCenter = new StringFormat { Alignment = StringAlignment.Center };
        private StringFormat sfLeft = new StringFormat { Alignment = StringAlignment.Near };
        private StringFormat sfRight = new StringFormat { Alignment = StringAlignment.Far };

        /// <summary>
        /// Initialisiert eine neue Instanz der <see cref="PlanPresenter"/> Klasse.
        /// </summary>
        public PlanPresenter()
        {
            // Defaults: a plain circuit plan with no frame and no extra legend; the Schema types
            // still get a legend in GenerateElements.
            this.PlanAusfuehrung = PlanArt.Schaltplan;
            this.MitZeichungsrahmen = false;
            this.MitLegende = false;
        }

        /// <summary>
        /// Gets or sets a value indicating whether eine Legende gezeichnet wird.
        /// </summary>
        /// <value><c>true</c> if [mit legende]; otherwise, <c>false</c>.</value>
        public bool MitLegende { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether [mit zeichungsrahmen].
        /// </summary>
        public bool MitZeichungsrahmen { get; set; }

        /// <summary>
        /// Gets or sets die Art des Planes (Schaltplan, DC-Schaltplan, Schema)
        /// </summary>
        public PlanArt PlanAusfuehrung { get; set; }

        /// <summary>
        /// Gets or sets die Höhe der Bitmap.
        /// </summary>
        public float HeightBitmap { get; set; }

        /// <summary>
        /// Set by PaintElements; it gives the bitmap width and also scales pen thickness in GetPen.
        /// </summary>
        private float Width { get; set; }

        private bool DCLegende
        {
            get
            {
                return this.PlanAusfuehrung == PlanArt.Schema || this.PlanAusfuehrung == PlanArt.ReducedSchema;
            }
        }

        /// <summary>
        /// Exportiert einen Plan in eine Bitmap-Datei.
        /// </summary>
        /// <param name="bmpFileName">Name of the BMP file.</param>
        public void ExportToBitmap(string bmpFileName)
        {
            // The height that PaintElements computes from the aspect ratio is overwritten on the
            // next line. The bitmap is therefore always 1680 by 1188, which is 4 times 420 by 297,
            // the A3 page used for the frame.
            this.PaintElements(1680f);

            this.HeightBitmap = 1188f;

            using (var bitmap = this.PaintSchaltplan())
            {
                bitmap.Save(bmpFileName);
            }

            // Opens the saved file with its associated program; if that fails, the exception is
            // ignored and the file stays saved.
            try
            {
                Process.Start(bmpFileName);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Exportiert einen Plan in eine DXF-Datei
        /// </summary>
        /// <param name="dxfFileName">Name of the DXF file.</param>
        public void ExportToDxf(string dxfFileName)
        {
            // Generated fresh here and independent of the elements field; SetColor is not applied,
            // so the DXF keeps the generator's colors.
            var elements = this.GenerateElements();

            var grafic = new DxfGraficPainter();
            // The handler is empty, so DXF generation errors reported through it have no effect
            // here.
            grafic.ErrorHandler = this.OnDxfGenerationError;
            // Only top-level PlanBlocks are renamed, so equal-geometry blocks share a DXF block
            // name and differing ones get distinct suffixes.
            SetBlockNameToEachElemente(elements.OfType<PlanBlock>().Select(a => a).ToList());

            grafic.DrawItems(elements);

            // The file is only opened when SaveDxfFile reports success.
            if (grafic.SaveDxfFile(dxfFileName))
            {
                try
                {
                    Process.Start(dxfFileName);
                }
                catch (Exception)
                {
                }
            }
        }

        /// <summary>
        /// Errechnet dw Höhe der Grafik auf der Basis der angegeben Breite
        /// und stellt die Elemente so ein, dass sie der Zeichenfläche beginnend bei 0 Pixel pasen.
        /// </summary>
        /// <param name="width">Breite der Grafik</param>
        public void PaintElements(float width)
        {
            // Each call regenerates the whole plan, so earlier scaling or offsets on the old list
            // do not carry over.
            this.elements = this.GenerateElements();
            SetColor(this.elements);

            // The extent is measured from element origins (OrtsVector) only, not from their
            // dimensions. An empty list makes Max throw InvalidOperationException.
            float right = this.elements.Max(a => a.OrtsVector.X);
            float up = this.elements.Max(a => a.OrtsVector.Y);
            float left = this.elements.Min(a => a.OrtsVector.X);
            float down = this.elements.Min(a => a.OrtsVector.Y);

            // Example: X spanning 0 to 400 and Y spanning 0 to 200 with width 1680 gives
            // HeightBitmap = 200 * (1680 / 400) = 840. If all X values are equal, the span is zero
            // and the height is not a finite number.
            float realheightwidth = right - left;
            float realheight = up - down;

            this.HeightBitmap = realheight * (width / realheightwidth);
            this.Width = width;
        }

        /// <summary>
        /// Zeichnet den Schaltplan in eine Bitmap
        /// </summary>
        /// <returns> PV-Schaltplan als Bitmap</returns>
        public Bitmap PaintSchaltplan()
        {
            // Passes the bitmap size, origin to (Width, HeightBitmap), as the target box for the
            // elements before drawing.
            PlanElementOperator.ChangeDimension(new BoundingBox(default(Vector3), new Vector3(this.Width, this.HeightBitmap, 0)), this.elements);
            // Width and HeightBitmap are converted with ToInt, so the bitmap size depends on that
            // conversion of the float values.
            var image = new Bitmap(this.Width.ToInt(), this.HeightBitmap.ToInt());

            // Damit der Schaltplan mit höherer Qualität gedruckt werden kann
            image.SetResolution(300, 300);

            using (System.Drawing.Graphics graficBitmap = System.Drawing.Graphics.FromImage(image))
            {
                // Die Bild möchte ich weiß haben
                graficBitmap.Clear(Color.White);

                // Antialiasing smooths diagonal lines and circle outlines.
                graficBitmap.SmoothingMode = SmoothingMode.AntiAlias;

                // TextContrast 0 together with ClearType grid fitting controls how the plan labels
                // are rendered.
                graficBitmap.TextContrast = 0;
                graficBitmap.TextRenderingHint = TextRenderingHint.ClearTypeGridFit;
                graficBitmap.InterpolationMode = InterpolationMode.High;

                // Elemente mit den Farben zeichnen.
                this.WriteSchaltplan(graficBitmap, this.elements);
            }

            // Runs after drawing is finished; the next call creates new pens whose width follows
            // the then-current Width. The returned bitmap belongs to the caller, who must dispose
            // it.
            this.SetFreeObjects();

            return image;
        }

        /// <summary>
        /// Disposes every cached GDI+ object and clears both lists, so no disposed pen or brush can
        /// be returned by a later cache lookup.
        /// </summary>
        private void SetFreeObjects()
        {
            foreach (var element in penList)
            {
                element.Dispose();
            }

            foreach (var element in solidBrushList)
            {
                element.Dispose();
            }

            this.penList.Clear();
            this.solidBrushList.Clear();
        }

        /// <summary>
        /// Receives DXF errors and deliberately does nothing with them.
        /// </summary>
        private void OnDxfGenerationError(object theOwner, DxfGenerationErrorArg theError)
        {
        }

        /// <summary>
        /// Generiert den Schaltplan und den Legende (Schaltplan, Legende)
        /// </summary>
        /// <returns> Den Schaltplan </returns>
        private List<PlanElement> GenerateElements()
        {
            // The base plan for the current PlanAusfuehrung; the legend below is built from these
            // elements.
            var planElements = new SchaltplanGeneration(this.PlanAusfuehrung).GenerateSchaltplan();

            // A legend is produced when MitLegende is set or the type is Schema or ReducedSchema;
            // otherwise an empty list keeps the AddRange calls below harmless.
            var legendeElements = this.MitLegende || this.PlanAusfuehrung == PlanArt.Schema || this.PlanAusfuehrung == PlanArt.ReducedSchema ? new PlanLegende(this.PlanAusfuehrung).GenerateLegende(planElements) : new List<PlanElement>();

            // Without a frame, neither list is rescaled here; scaling happens only later in
            // PaintSchaltplan or the DXF painter.
            if (this.MitZeichungsrahmen)
            {
                // Hier wird den Rahmen für den Plan emittelt, die Zeichnung je nach Bedarf enstaucht bzw. gestreckt
                // Die Werte 420mm breite und 297 mm hoehe enstehen aus der A3 Seite, die angedruckt wird.
                // Aus der optischen Ausrichtung heraus, liegen die Werte 100 in der Höhe für die Legende an.
                PlanElementOperator.ChangeDimension(
                    new BoundingBox(default(Vector3), new Vector3(420, 297, 0)), planElements, 0, 100);
                // The legend gets its own 230 by 100 box with zero offsets, separate from the
                // plan's box.
                PlanElementOperator.ChangeDimension(
                    new BoundingBox(default(Vector3), new Vector3(230, 100, 0)), legendeElements, 0, 0);

                // Zeichungsrahmen generieren
                planElements.AddRange(this.PlanZeichnungsrahmenGeneration());
            }

            // The legend is appended after the plan and frame, so in the bitmap it is drawn last.
            planElements.AddRange(legendeElements);
            return planElements;
        }

        /// <summary>
        /// Generiert einen Zeichnungsrahmen für einen PV-Plan
        /// </summary>
        /// <returns> <see cref="PlanElement"/>-Ereignisse</returns>
        private List<PlanElement> PlanZeichnungsrahmenGeneration()
        {
            // Frame texts come from the model singleton, the project data and the user data in
            // IniObj.
            var project = ModelClass.Instance.ProjectData;

            // Created with a default bounding box; GenerateZeichnungsrahmen turns the assigned
            // texts into frame elements.
            var planZeichnungsRahmen = new PlanZeichnungsRahmen(default(BoundingBox));

            // Informationen der Firma
            planZeichnungsRahmen.FirmenInfo = new List<string> 
                                       {
                                            IniObj.Instance.UserData.Unternehmen,
                                            IniObj.Instance.UserData.Adresse1,
                                            IniObj.Instance.UserData.Adresse2
                                        };

            // Anschriften
            planZeichnungsRahmen.AnlagenAdresse = project.AnlagenStandort.Anschrift.Value.Replace(Resources.CAD_FontNewLine, string.Empty).Split('\n').ToList();
            // Font newline markers are removed first, then the address is split on '\n' so each
            // line becomes one list entry.
            planZeichnungsRahmen.KundenAdresse = project.KundenAdresse.Anschrift.Value.Replace(Resources.CAD_FontNewLine, string.Empty).Split('\n').ToList();

            // Informationen der Anlage
            planZeichnungsRahmen.AnlagenInfo = new WRInfoValidator().GetSelectedWRInfo().DisplayName;
            // The inverter info comes from the currently selected entry of WRInfoValidator.
            planZeichnungsRahmen.AnlagenLeistung = ModelClass.Instance.PVModule.GeneratorleistungText;
            planZeichnungsRahmen.EinspeisePhasen = ModelClass.Instance.ACNetz.TextPhasen();
            planZeichnungsRahmen.Bearbeiter = project.Bearbeiterin.Value;
            planZeichnungsRahmen.Titel = project.Projekttitel.Value;
            planZeichnungsRahmen.Dokumentenart = Resources.RS_Schaltplan;

            return planZeichnungsRahmen.GenerateZeichnungsrahmen();
        }

        #region Private Funktionen

        /// <summary>
        /// Testet zwei Blöcken auf Identitaet
        /// </summary>
        /// <param name="a">1. zu vergleichender Block</param>
        /// <param name="b">2. zu vergleichender Block</param>
        /// <returns>True (sind gleich), False(sind unterschiedlich)</returns>
        private bool AreBlocksIdentical(PlanBlock a, PlanBlock b)
        {
            // Blocks count as identical when they have the same number of children and matching
            // polygon points at each position. Children that are not polygons in block a are not
            // compared, so two blocks with one differing text each still count as identical.
            if (a.PlanElements.Count != b.PlanElements.Count)
            {
                return false;
            }

            for (int i = 0; i < a.PlanElements.Count; i++)
            {
                // Only a polygon in block a forces b to have a polygon at the same index; polygon
                // origins (OrtsVector) are not compared.
                if (a.PlanElements[i] is PlanPolygon)
                {
                    if (!(b.PlanElements[i] is PlanPolygon))
                    {
                        return false;
                    }

                    PlanPolygon aPolygon = a.PlanElements[i] as PlanPolygon;
                    PlanPolygon bPolygon = b.PlanElements[i] as PlanPolygon;

                    if (aPolygon.Polygon.Count != bPolygon.Polygon.Count)
                    {
                        return false;
                    }

                    for (int j = 0; j < aPolygon.Polygon.Count; j++)
                    {
                        Vector2 aPoint = aPolygon.Polygon[j];
                        Vector2 bPoint = bPolygon.Polygon[j];

                        // Coordinates are compared with exact float equality, with no tolerance.
                        if (aPoint.X != bPoint.X)
                        {
                            return false;
                        }

                        if (aPoint.Y != bPoint.Y)
                        {
                            return false;
                        }
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Renames top-level blocks that share a BlockName so each distinct geometry gets its own
        /// numbered name. Example: blocks A, B and C are all named "WR", and A and C are identical
        /// while B differs. For j=0, A and C become "WR0" and i becomes 1. For j=1, B becomes
        /// "WR1". For j=2, C now ends in a digit and is skipped.
        /// </summary>
        private void SetBlockNameToEachElemente(List<PlanBlock> listBlocks)
        {
            var blockNames = listBlocks.Select(a => a.BlockName).Distinct();
            var bNames = new List<string>();
            bNames.AddRange(blockNames);

            foreach (var name in bNames)
            {
                var allEqulsNameBlocks = listBlocks.Where(block => block.BlockName == name);

                var lBlocks = new List<PlanBlock>();
                lBlocks.AddRange(allEqulsNameBlocks);

                // A name used by only one block is left unchanged.
                if (lBlocks.Count() == 1)
                {
                    continue;
                }

                int i = 0;
                for (int j = 0; j < lBlocks.Count(); j++)
                {
                    var block = lBlocks.ElementAt(j);

                    // Takes the last character of the current name; an empty BlockName would make
                    // Substring throw.
                    string sub_lastElement = block.BlockName.Substring(block.BlockName.Length - 1, 1);

                    try
                    {
                        // If the last character parses as a number, the block was already renamed
                        // in this loop or came with a digit suffix, so it is skipped. Otherwise a
                        // FormatException is caught and renaming continues.
                        Convert.ToInt16(sub_lastElement);
                        continue; // wenn schon numerischer Zusatz, den Paten nicht bearbeiten
                    }
                    catch (Exception)
                    {
                    }

                    // Den ersten Blocknamen genauso aussehen lassen wie alle anderen identischen
                    block.BlockName = name.ToString() + i.ToString();

                    // zweiter Schritt alle weitere Paten mit gleichem Namen gleich berabeiten
                    for (int k = j + 1; k < lBlocks.Count(); k++)
                    {
                        // Later blocks with identical geometry get the same suffix, so when the
                        // outer loop reaches them they end in a digit and are skipped.
                        if (this.AreBlocksIdentical(block, lBlocks.ElementAt(k)))
                        {
                            lBlocks.ElementAt(k).BlockName = name.ToString() + i.ToString();
                        }
                    }

                    // The counter only advances for blocks that started a new name, so suffixes
                    // run 0, 1, 2 within each group.
                    i++;
                }
            }
        }

        /// <summary>
        /// Flips Y because the plan's Y axis points up while GDI+ Y points down; with HeightBitmap
        /// 1188, a plan Y of 100 maps to pixel row 1088.
        /// </summary>
        private float realHeightToPaintHeight(float real)
        {
            return this.HeightBitmap - real;
        }

        /// <summary>
        /// Draws each element by type; any other element type is skipped. Block children are
        /// shifted in place by the block's origin before recursion, so nested blocks build up
        /// absolute positions level by level and the list is left with those moved positions.
        /// </summary>
        private void WriteSchaltplan(System.Drawing.Graphics g, IEnumerable<PlanElement> elements)
        {
            foreach (var item in elements)
            {
                if (item is PlanPolygon)
                {
                    this.WritelinePolygon(g, item as PlanPolygon);
                }

                if (item is PlanText)
                {
                    this.WriteText(g, item as PlanText);
                }

                if (item is PlanCircle)
                {
                    this.WriteCircle(g, item as PlanCircle);
                }

                if (item is PlanBlock)
                {
                    foreach (var subitem in (item as PlanBlock).PlanElements)
                    {
                        subitem.OrtsVector = subitem.OrtsVector + item.OrtsVector;
                    }

                    this.WriteSchaltplan(g, (item as PlanBlock).PlanElements);
                }
            }
        }

        /// <summary>
        /// OrtsVector is the lower-left corner in plan coordinates, so the top edge used by GDI+ is
        /// Y + Dimension.Y after flipping. The ellipse is filled first and then outlined.
        /// </summary>
        private void WriteCircle(System.Drawing.Graphics g, PlanCircle element)
        {
            var pen = this.GetPen(element.LineColor, PlanLineTypes.Normal);
            var brush = this.GetBrush(element.FillColor);

            g.FillEllipse(brush, element.OrtsVector.X, this.realHeightToPaintHeight(element.OrtsVector.Y + element.Dimension.Y), element.Dimension.X, element.Dimension.Y);
            g.DrawEllipse(pen, element.OrtsVector.X, this.realHeightToPaintHeight(element.OrtsVector.Y + element.Dimension.Y), element.Dimension.X, element.Dimension.Y);
        }

        /// <summary>
        /// Maps the line type to a dash style, reuses a cached pen with the same color and style,
        /// and otherwise creates one. The width is Width / 1200, for example 1680 / 1200 = 1.4
        /// pixels.
        /// </summary>
        private Pen GetPen(Color color, PlanLineTypes type)
        {
            var myStyle = DashStyle.Solid;
            if (type == PlanLineTypes.Strokeline)
            {
                myStyle = DashStyle.Dash;
            }

            if (type == PlanLineTypes.Pointline)
            {
                myStyle = DashStyle.Dot;
            }

            var ret = this.penList.Find(anPen => anPen.Color == color && anPen.DashStyle == myStyle);

            if (ret == null)
            {
                ret = new Pen(color) { DashStyle = myStyle, Width = this.Width / 1200 };

                if (myStyle != DashStyle.Solid)
                {
                    // The dash pattern is in units of pen width: dots use 1.5 on and 1.5 off,
                    // dashes use 3 on and 3 off.
                    var dashPattenValue = myStyle == DashStyle.Dot ? 1.5f : 3f;
                    ret.DashPattern = new float[] { dashPattenValue, dashPattenValue };
                }

                this.penList.Add(ret);
            }

            return ret;
        }

        private SolidBrush GetBrush(Color color)
        {
            // Brushes are reused by exact color match, so each distinct color creates only one
            // brush per render.
            var ret = this.solidBrushList.Find(anBr => anBr.Color == color);
            if (ret == null)
            {
                ret = new SolidBrush(color);
                this.solidBrushList.Add(ret);
            }

            return ret;
        }

        /// <summary>
        /// Polygon points are relative to the element's OrtsVector and are flipped to bitmap rows.
        /// </summary>
        private void WritelinePolygon(System.Drawing.Graphics g, PlanPolygon element)
        {
            var brush = this.GetBrush(element.FillColor);
            var pen = this.GetPen(element.LineColor, element.PlanLineType);

            PointF[] pointar = new PointF[element.Polygon.Count];

            float offsetX = element.OrtsVector.X;
            float offsetY = element.OrtsVector.Y;

            for (int i = 0; i < element.Polygon.Count; i++)
            {
                pointar[i].X = offsetX + element.Polygon[i].X;
                pointar[i].Y = this.realHeightToPaintHeight(offsetY + element.Polygon[i].Y);
            }

            // White fill means "unfilled": such polygons are drawn as an open polyline without a
            // closing segment. Any other fill is painted and outlined as a closed shape; black
            // fills were already turned light gray by SetColor.
            if (element.FillColor != Color.White)
            {
                g.FillPolygon(brush, pointar); 
                g.DrawPolygon(pen, pointar);
            }
            else
            {
                g.DrawLines(pen, pointar);
            }
        }

        // Help Function for String alignment
        private StringFormat GetStringFormat(PlanTextAlignTypes planTextAlign)
        {
            // Every value other than center and left, including unknown ones, maps to right
            // alignment.
            switch (planTextAlign)
            {
                case PlanTextAlignTypes.AlignCenter:
                    return this.sfCenter;

                case PlanTextAlignTypes.AlignLeft:
                    return this.sfLeft;

                default:
                    return this.sfRight;
            }
        }

        /// <summary>
        /// Text is laid out in the element's Dimension rectangle with its top edge flipped like
        /// circles, and it uses LineColor as the text color.
        /// </summary>
        private void WriteText(System.Drawing.Graphics g, PlanText element)
        {
            var brush = this.GetBrush(element.LineColor);

            g.DrawString(element.Text, element.TextFont, brush, new RectangleF(element.OrtsVector.X, this.realHeightToPaintHeight(element.OrtsVector.Y + element.Dimension.Y), element.Dimension.X, element.Dimension.Y), this.GetStringFormat(element.TextAlign));
        }
        
        /// <summary>
        /// Machet den Schaltplan farbig 
        /// </summary>
        /// <param name="elements">zu farbierende Bauelemente des Schaltplans</param>
        private void SetColor(IEnumerable<PlanElement> elements)
        {
            // Runs only on the bitmap path. Each block first applies its own SetColor and then its
            // children are processed recursively. Afterwards, black lines become dark gray and
            // black fills become light gray. The checks use Color equality, which in
            // System.Drawing also compares the known-color identity, not only ARGB.
            foreach (var element in elements)
            {
                if (element is PlanBlock)
                {
                    (element as PlanBlock).SetColor();

                    this.SetColor((element as PlanBlock).PlanElements);
                }

                if (element.LineColor == Color.Black)
                {
                    element.LineColor = Color.FromArgb(68, 68, 68);
                }

                if (element.FillColor == Color.Black)
                {
                    element.FillColor = Color.FromArgb(218, 218, 218);
                }
            }
        }
        #endregion Private Funktionen
    }
}
