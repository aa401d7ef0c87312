/*
 * Builds the vector elements of a drawing frame sized to a paper sheet: a border around the whole
 * sheet and a title block in its bottom-right corner, filled with labels and the public text
 * fields. GenerateZeichnungsrahmen draws the border, then SchriftfeldGenerieren places the title
 * block outline, and SchriftfeldInhaltGenerieren draws its grid lines and texts. The adding
 * helpers share the fields textelements and translation, which SchriftfeldInhaltGenerieren resets
 * first, so the helpers only work after it has set them. All sizes are in millimetres and come
 * from PaperFormat, with A3 as the fallback.
 */
#region Using

using System;
using System.Collections.Generic;
using System.Drawing;
using QuareTix.Common.CAD;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Properties;
using SlimDX;

#endregion

namespace QuareTix.PV.Main.Plan
{
    /// <summary>
    /// Zeichnungsrahmen für einen Verschattungsplan
    /// </summary>
    public class PlanZeichnungsRahmen
    {
        #region fields

        public const float Randabstandsfaktor = 1.05f;
        private const float textfeldbreite = 50f;
        /// <summary>
        /// Height of each text cell, and also the vertical step between the entries of a text list.
        /// </summary>
        private const float textgroesse = 4f;
        /// <summary>
        /// Passed to System.Drawing.Font, whose default unit is points.
        /// </summary>
        private const float schriftgroesse = 2f;
        /// <summary>
        /// The title block is 180 by 60, and the grid coordinates in SchriftfeldInhaltGenerieren
        /// are laid out inside this size.
        /// </summary>
        private const float schriftfeldbreite = 180f;
        private const float schriftfeldhoehe = 60f;
        
        /// <summary>
        /// Texts written into the title block cells; they default to a single space.
        /// </summary>
        public string AnlagenInfo = " ";
        public string AnlagenLeistung = " ";
        public string EinspeisePhasen = " ";
        public string Bearbeiter = " ";
        public string Titel = " ";
        public string Dokumentenart = " ";
        /// <summary>
        /// Multi-line entries, one text line each; an empty list adds nothing.
        /// </summary>
        public List<string> FirmenInfo = new List<string>();
        public List<string> KundenAdresse = new List<string>();
        public List<string> AnlagenAdresse = new List<string>();

        /// <summary>
        /// Copied in GenerateZeichnungsrahmen, which then overwrites its X and Y extents, so the
        /// frame size follows PaperFormat rather than the box passed in.
        /// </summary>
        private BoundingBox boundingBox;
        /// <summary>
        /// GenerateZeichnungsrahmen clears and returns this same list on every call, so a list
        /// returned earlier is emptied by the next call.
        /// </summary>
        private List<PlanElement> elements = new List<PlanElement>();
        /// <summary>
        /// Layer index 2, the same one GenerateZeichnungsrahmen gives the outer border.
        /// </summary>
        PlanLayer layer = new LayerList()[2];
        /// <summary>
        /// Collects the title block grid and texts; replaced by SchriftfeldInhaltGenerieren and
        /// null before it first runs.
        /// </summary>
        private List<PlanElement> textelements;
        /// <summary>
        /// Bottom-left corner of the title block on the sheet; grid polygons are offset by it and
        /// text X positions add its X.
        /// </summary>
        Vector2 translation;
        Color color;
        PaperFormat format;
        #endregion


        #region ctor

        /// <summary>
        /// Defaults are black lines on A3; both are read only when GenerateZeichnungsrahmen runs,
        /// so they can be changed before that.
        /// </summary>
        public PlanZeichnungsRahmen(BoundingBox boundingBox)
        {
            this.boundingBox = boundingBox;
            this.LineColor = Color.Black;
            this.PaperFormat = PaperFormat.A3;
        }

        #endregion

        #region properties

        public Color LineColor
        {
            get { return color; }
            set { color = value; }
        }

        public PaperFormat PaperFormat
        {
            get { return format; }
            set { format = value; }
        }

        #endregion


        #region public

        /// <summary>
        /// Returns the border followed by all title block elements, rebuilt from the current field
        /// values each time.
        /// </summary>
        public List<PlanElement> GenerateZeichnungsrahmen()
        {
            elements.Clear();

            var bb = boundingBox;
            // The paper size becomes the maximum corner and the origin the minimum, e.g. A3 gives
            // a rectangle from (0,0) to (420,297).
            bb.Maximum = new Vector3(Zeichnungsgroesse, 0);
            bb.Minimum.X = 0;
            bb.Minimum.Y = 0;

            // The last point repeats the first so the outline is closed.
            var verschattung = new PlanPolygon(new Vector2(0, 0),
                                               new[]
                                                   {
                                                       new Vector2(bb.Minimum.X, bb.Minimum.Y),
                                                       new Vector2(bb.Minimum.X, bb.Maximum.Y),
                                                       new Vector2(bb.Maximum.X, bb.Maximum.Y),
                                                       new Vector2(bb.Maximum.X, bb.Minimum.Y),
                                                       new Vector2(bb.Minimum.X, bb.Minimum.Y)
                                                   });

            verschattung.Layer = new LayerList()[2];
            verschattung.LineColor = LineColor;

            elements.Add(verschattung);

            elements.AddRange(SchriftfeldGenerieren());

            return elements;
        }

        #endregion


        #region private

        /// <summary> linker Textanfang innerhalb des Schriftfelds </summary>
        private float TextanfangX
        {
            // Adds 2 to keep text off the left grid line; e.g. with the A3 title block at X 240, a
            // cell in column 60 starts at 302.
            get { return translation.X + 2f; }
        }

        private void Elementhinzufuegen(Vector2[] pointCollection)
        {
            // Points are relative to the title block corner; the translation places them on the
            // sheet.
            var element = new PlanPolygon(translation, pointCollection);
            element.LineColor = LineColor;
            element.Layer = layer;
            textelements.Add(element);
        }

        private void Textfeldhinzufuegen(float startspaltex, float startzeile, string text)
        {
            // Y is used as given and not offset by translation; it lines up with the grid because
            // SchriftfeldGenerieren puts the title block at Y 0.
            var feld =
                new PlanText(new Vector2(TextanfangX + startspaltex, startzeile), new Vector2(textfeldbreite, textgroesse))
                    {
                        TextAlign = PlanTextAlignTypes.MiddleLeft,
                    };
            feld.Layer = layer;
            feld.LineColor = LineColor;
            feld.Text = text;
            // The font name comes from the shared GUI configuration.
            feld.TextFont = new Font(GuiConfig.Instance.AlsavexFont.Name, schriftgroesse);
            var textfeld = feld;
            textelements.Add(textfeld);
        }

        private void Texthinzufuegen(float startspaltex, float startzeile, string kopfzeile)
        {
            // Labels get a trailing colon, e.g. "Titel" becomes "Titel:".
            Textfeldhinzufuegen(startspaltex, startzeile, string.Format("{0}:", kopfzeile));
        }

        private void Textfeldhinzufuegen(float startspaltex, float startzeile, List<string> texte)
        {
            // Starting at 1 puts the first entry one text height below startzeile, clear of the
            // label there; e.g. FirmenInfo from 22 goes to 18, 14, 10 and so on.
            var i = 1;

            foreach (var text in texte)
            {
                Textfeldhinzufuegen(startspaltex, startzeile - i * textgroesse, text);
                ++i;
            }
        }

        List<PlanElement> SchriftfeldGenerieren()
        {
            var schriftfeldElements = new List<PlanElement>();

            //PVSOL Schriftfeld
            var position = Zeichnungsgroesse;
            // For A3 the corner is (240, 0); for A4 it is (30, 0).
            position.X = position.X - schriftfeldbreite;
            position.Y = 0;

            // Only the left and top edges are drawn; the right and bottom edges lie on the sheet
            // border.
            var schriftfeld = new PlanPolygon(position,
                                              new[]
                                                  {
                                                      new Vector2(0, 0),
                                                      new Vector2(0, schriftfeldhoehe),
                                                      new Vector2(schriftfeldbreite, schriftfeldhoehe)
                                                  });
            schriftfeld.LineColor = LineColor;
            schriftfeld.Layer = layer;
            schriftfeldElements.Add(schriftfeld);
            schriftfeldElements.AddRange(SchriftfeldInhaltGenerieren(position));

            return schriftfeldElements;
        }

        private List<PlanElement> SchriftfeldInhaltGenerieren(Vector2 position)
        {
            // Both shared fields are reset here before the helpers below read them.
            textelements = new List<PlanElement>();
            translation = position;

            #region Rahmen

            // The line at height 30 splits the block into upper and lower halves, x 60 separates
            // the left column, and the remaining lines cut the cells that
            // SchriftfeldTexteHinzufuegen fills.
            Elementhinzufuegen(new[]
                {
                    new Vector2(0, 0),
                    new Vector2(0, 30),
                    new Vector2(180, 30),
                });
            Elementhinzufuegen(new[]
                {
                    new Vector2(60, 0),
                    new Vector2(60, 60),
                });
            Elementhinzufuegen(new[]
                {
                    new Vector2(120, 0),
                    new Vector2(120, 20),
                });
            Elementhinzufuegen(new[]
                {
                    new Vector2(120, 30),
                    new Vector2(120, 60),
                });
            Elementhinzufuegen(new[]
                {
                    new Vector2(120, 10),
                    new Vector2(180, 10),
                });
            Elementhinzufuegen(new[]
                {
                    new Vector2(100, 20),
                    new Vector2(100, 30),
                });
            Elementhinzufuegen(new[]
                {
                    new Vector2(140, 20),
                    new Vector2(140, 30),
                });
            Elementhinzufuegen(new[]
                {
                    new Vector2(60, 20),
                    new Vector2(180, 20),
                });
            // Rows at 40 and 50 split the upper left column into three cells for the Anlagenart,
            // Anlagenleistung and Einspeisephasen labels.
            Elementhinzufuegen(new[]
                {
                    new Vector2(0, 50),
                    new Vector2(60, 50),
                });
            Elementhinzufuegen(new[]
                {
                    new Vector2(0, 40),
                    new Vector2(60, 40),
                });
            // Splits the bottom-right cell into the issue date cell and the sheet cell from 160 to
            // 180.
            Elementhinzufuegen(new[]
                {
                    new Vector2(160, 0),
                    new Vector2(160, 10),
                });

            #endregion

            SchriftfeldTexteHinzufuegen();

            return textelements;
        }

        private void SchriftfeldTexteHinzufuegen()
        {
            #region SchriftHead

            // Labels sit 5 above the bottom of their cell and the content mostly 3 lower, e.g.
            // label at 55 and AnlagenInfo at 52 in the cell from 50 to 60.
            Texthinzufuegen(0f, 25f, Resources.RS_Firma);
            Texthinzufuegen(0f, 55f, Resources.RSt_Anlagenart);
            Texthinzufuegen(0f, 35f, Resources.RS_Anlagenleistung);
            Texthinzufuegen(0f, 45f, Resources.RS_Einspeisephasen);

            Texthinzufuegen(60f, 55f, Resources.RS_Adresse_Anlage);
            Texthinzufuegen(120f, 55f, Resources.RS_Adresse_Kunde);

            Texthinzufuegen(60f, 25f, Resources.RS_Erstellt_duch);
            Texthinzufuegen(100f, 25f, Resources.RS_Genehmigt_von);
            Texthinzufuegen(140f, 25f, Resources.RS_Sachnummer);

            Texthinzufuegen(60f, 15f, Resources.RS_Titel);
            Texthinzufuegen(120f, 15f, Resources.RS_Dokumentenart);

            Texthinzufuegen(120f, 5f, Resources.RSt_Ausgabedatum);
            Texthinzufuegen(160f, 5f, Resources.RS_Blatt);

            #endregion

            #region Schriftfeldinhalt

            Textfeldhinzufuegen(0f, 52f, AnlagenInfo);
            Textfeldhinzufuegen(0f, 32f, AnlagenLeistung);
            Textfeldhinzufuegen(0f, 42f, EinspeisePhasen);

            Textfeldhinzufuegen(60f, 22f, Bearbeiter);
            Textfeldhinzufuegen(60f, 12f, Titel);
            Textfeldhinzufuegen(120f, 12f, Dokumentenart);
            // The issue date is today's month name and year in the current culture; the sheet
            // number is fixed at 1/1.
            Textfeldhinzufuegen(120f, 1f, DateTime.Today.ToString(@"MMMM yyyy"));
            Textfeldhinzufuegen(160f, 1f, @"1/1");

            // Lists start one line below their label row, as the list overload shifts each entry
            // down by its index.
            Textfeldhinzufuegen(0f, 22f, FirmenInfo);
            Textfeldhinzufuegen(60f, 52f, AnlagenAdresse);
            Textfeldhinzufuegen(120f, 52f, KundenAdresse);

            #endregion
        }

        /// <summary> papiergröße in milimeter </summary>
        private Vector2 Zeichnungsgroesse
        {
            get
            {
                // Any format other than A3 or A4 falls back to A3.
                switch (PaperFormat)
                {
                    case PaperFormat.A3:
                        return A3();
                    case PaperFormat.A4:
                        return A4();
                    default:
                        return A3();
                }
            }
        }

        Vector2 A3()
        {
            return new Vector2(420, 297);
        }

        Vector2 A4()
        {
            // A4 is portrait at 210 wide and A3 landscape at 420 wide; both are 297 high.
            return new Vector2(210, 297);
        }

        #endregion
    }
}
