/*
 * Keeps a dictionary of horizon points that maps a horizontal angle to an elevation angle, both as
 * whole degrees. It edits the points from grid input, clipboard text or a file, and renders them
 * as a bitmap chart. The chart has a frame, a dashed grid, compass and elevation labels, twelve
 * monthly sun paths and the filled horizon outline. DrawHorizon is the entry point, and it first
 * calls DrawNorthSouthEastWestLegend, which sets the plot corners that every later drawing step
 * depends on. For the southern hemisphere, the compass labels, sun paths and horizon points are
 * all rotated by 180 degrees. ErrorString is shared state: ValidatePoint writes it and
 * ReadHorizonFromClipboard reads it after each call.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
using System.Globalization;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Meteo;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Calculation.Simulation;
using QuareTix.PV.Main.Properties;
using DrawingPen = System.Drawing.Pen;
using System.IO;
using System.Text.RegularExpressions;
using System.Linq;
using System.Text;

namespace QuareTix.PV.Main.PvField
{
    public class HorizonPresenter
    {
        #region members

        /// <summary>
        /// Upper-left corner of the plot rectangle in bitmap pixels, recomputed by
        /// DrawNorthSouthEastWestLegend on every DrawHorizon call and zero before the first one.
        /// </summary>
        public int PictureStartX;
        public int PictureStartY;

        private readonly HoehenwinkelCalculation _hwCalculation;
        private readonly GeometricDataFromMeteo _meteo;
        /// <summary>
        /// Rebuilt with one entry per month by BerechneSonnenPunkte on every draw.
        /// </summary>
        private readonly List<TagesSonnenStand> _sonnenstaende;
        /// <summary>
        /// Lower-right plot corner, set together with PictureStartX/Y; PictureWidth and
        /// PictureHeight are the differences between the corners.
        /// </summary>
        private int _pictureLowerRightX;
        private int _pictureLowerRightY;

        /// <summary>
        /// Reset to empty at the start of ValidatePoint and filled by the range or duplicate
        /// checks; an empty value after a call means no error was reported.
        /// </summary>
        public string ErrorString;
        /// <summary>
        /// Liste mit den Horizontpunkten
        /// Key ist der Horizontalwinkel, value ist der HoehenWinkel
        /// </summary>
        public Dictionary<int, int> HorizonList;
        private Font _usedFont;

        #endregion

        #region construction / destruction

        /// <summary>
        /// Konstruktor
        /// </summary>
        public HorizonPresenter(Dictionary<int, int> horizonPoints, GeometricDataFromMeteo meteo)
        {
            _meteo = meteo;
            _hwCalculation = new HoehenwinkelCalculation();
            _sonnenstaende = new List<TagesSonnenStand>();
            // The caller's dictionary object itself is stored, so RemoveEntry, ValidatePoint and
            // the two import methods change the caller's dictionary directly.
            HorizonList = horizonPoints;
            UsedFont = GuiConfig.Instance.SmallFont;
        }

        #endregion

        #region properties

        public Font UsedFont
        {
            get { return _usedFont; }
            set { _usedFont = value; }
        }

        public bool IsNorthernHemishere
        {
            get { return _meteo.IsNordHalbkugel; }
        }

        public int PictureHeight
        {
            get { return _pictureLowerRightY - PictureStartY; }
        }

        public int PictureWidth
        {
            get { return _pictureLowerRightX - PictureStartX; }
        }

        /// <summary>
        /// One of six bands of 15 degrees covering elevations 0 to 90; for example, a plot height
        /// of 300 px gives 50 px per band.
        /// </summary>
        private double VertikalAbstand
        {
            get { return PictureHeight / 6.0; }
        }

        /// <summary>
        /// One of four 90-degree quadrants between the five compass labels; for example, a plot
        /// width of 400 px gives 100 px.
        /// </summary>
        private double HorizontalAbstand
        {
            get { return PictureWidth / 4.0; }
        }

        #endregion

        #region public functions

        /// <summary>
        /// Berechnet das Bild als Bitmap
        /// </summary>
        /// <param name="width">Breite</param>
        /// <param name="height">Höhe</param>
        /// <returns></returns>
        public Bitmap DrawHorizon(int width, int height)
        {
            // The caller owns the returned bitmap; only the Graphics object is disposed here.
            var bmp = new Bitmap(width, height);

            using (var g = Graphics.FromImage(bmp))
            {
                g.Clear(Color.White);
                g.SmoothingMode = SmoothingMode.AntiAlias;
                g.TextContrast = 0;
                g.TextRenderingHint = TextRenderingHint.ClearTypeGridFit;
                g.InterpolationMode = InterpolationMode.High;
                
                // Must come first because it sets the plot corners used by the frame, grid, sun
                // paths and horizon polygon; the semi-transparent horizon is drawn last so it lies
                // over the sun paths.
                DrawNorthSouthEastWestLegend(g, width, height);
                var pen = new Pen(GuiConfig.Instance.ProgrammColors.Hints);
                g.DrawRectangle(pen, PictureStartX, PictureStartY, PictureWidth, PictureHeight);
                pen.Dispose();
                DrawGrid(g);

                DrawSonnenStand(g);
                DrawHorizonPoints(g);
            }

            return bmp;
        }

        public void RemoveEntry(int row)
        {
            // The row is treated as a position in the dictionary's enumeration order; a row at or
            // beyond Count leaves the list unchanged.
            if (HorizonList.Count > row)
            {
                int key = HorizonList.ElementAt(row).Key;
                HorizonList.Remove(key);
            }
        }

        /// <summary>
        /// Erzeugt anhand der Eingabe im Datagrid einen neuen Eintrag für die Liste
        /// Der neue Wert wird mit dem alten ausgetauscht (wenn es einen gibt)
        /// </summary>
        public bool ValidatePoint(int row, string horizontalwinkelStr, string hoehenwinkelStr)
        {
            // Flow: an empty horizontal angle is accepted without any change, the angle must lie
            // in 0..359 and must not belong to another row, an empty elevation is again accepted
            // without change, the elevation must lie in 0..90, and only then is the row's entry
            // replaced.
            ErrorString = string.Empty;
            if (string.IsNullOrEmpty(horizontalwinkelStr))
            {
                return true;
            }
            var horizontalwinkel = horizontalwinkelStr.ToInt();
            if (!PruefeHorizontalWinkel(row, horizontalwinkel))
            {
                return false;
            }

            if (string.IsNullOrEmpty(hoehenwinkelStr))
            {
                return true;
            }
            var hoehenwinkel = hoehenwinkelStr.ToInt();
            if (!IsValueInRange(hoehenwinkel, 90))
            {
                return false;
            }

            // Removing first lets a row keep its own key; for example, if row 2 holds key 45 and
            // only its elevation is edited, the duplicate check passes because index equals row,
            // and Add does not meet an existing 45.
            RemoveEntry(row);
            HorizonList.Add(horizontalwinkel, hoehenwinkel);
            return true;
        }

        private bool IsValueInRange(int a, int b)
        {
            // Bounds are inclusive on both ends, and the message is formatted with 0 and the given
            // upper bound.
            if (a < 0 || a > b)
            {
                ErrorString =
                    string.Format(Resources.RS_Horizon_Winkelgrenzen, 0, b);
                return false;
            }
            return true;
        }

        private bool PruefeHorizontalWinkel(int row, int horizontalwinkel)
        {
            if (!IsValueInRange(horizontalwinkel, 359))
            {
                return false;
            }

            var index = HorizonList.Keys.ToList().IndexOf(horizontalwinkel); //die Liste des Horizontes ist sortiert
            if (index != -1 && index != row)
            {
                ErrorString = string.Format(Resources.RS_Horizont_PunktSchonEingegeben, horizontalwinkel);
                return false;
            }
            return true;
        }

        public string ReadHorizonFromClipboard(int row, string content)
        {
            // Lines are split on '\n', so a trailing '\r' stays in the second cell; ParseInt
            // strips it along with other non-numeric characters.
            var message = string.Empty;
            var lines = content.Split('\n');

            foreach (var line in lines)
            {
                if (line.Length > 0)
                {
                    var parts = line.Split('\t');
                    // Lines that do not have exactly two tab-separated cells are skipped and do
                    // not advance row, so accepted pairs fill consecutive rows starting at the
                    // given one.
                    if (parts.Length == 2)
                    {
                        var winkel = ParseInt(parts[0]);
                        var hoehe = ParseInt(parts[1]);
                        // The parsed integers are turned back into strings so the same validation
                        // as for grid input applies, and each one replaces whatever entry sits at
                        // that row position.
                        ValidatePoint(row, winkel.ToString(), hoehe.ToString());
                        if (ErrorString != string.Empty)
                        {
                            // Each rejected pair adds one message line; an empty return value
                            // means every pair was accepted.
                            message = message + ErrorString + "\n";
                        }
                        row++;
                    }
                }
            }

            return message;
        }

        private int ParseInt(string s)
        {
            // Commas become dots, then the negated character class removes letters, whitespace and
            // minus signs; for example, "12,7\r" becomes "12.7" and is rounded to 13, and "-5"
            // becomes 5.
            var parseable = Regex.Replace(s.Replace(',', '.'), @"[^\d|^.]", string.Empty);
            // Text with no usable characters is read as zero instead of failing the conversion.
            if (parseable == string.Empty)
                parseable = "0";
            return Convert.ToDouble(parseable, CultureInfo.InvariantCulture).Round(0).ToInt();
        }

        /// <summary>
        /// Liest die Datei line by line ein 
        /// </summary>
        /// <param name="fileName">Der Dateiname</param>
        public void ReadHorizon(string fileName)
        {
            string[] strArr;
            // The file is opened with FileShare.ReadWrite so it can be read while another process
            // still has it open for writing.
            using (FileStream fs = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            {
                byte[] data = new byte[fs.Length];
                var sb = string.Empty;
                var encoding = new UTF8Encoding();
                while (fs.Read(data, 0, data.Length) > 0)
                {
                    sb += encoding.GetString(data);
                }
                fs.Close();
                // UTF8Encoding.GetString keeps a byte order mark as the character U+FEFF, so it is
                // trimmed before the text is split on the platform line separator.
                strArr = sb.TrimStart('\uFEFF').Split(new[] { Environment.NewLine }, StringSplitOptions.None);
            }

            // The list is cleared only after the whole file has been read, so a failure while
            // opening or reading leaves the existing points unchanged.
            HorizonList.Clear();
            foreach (var line in strArr)
            {
                // Each line needs exactly two space-separated tokens: an integer horizontal angle
                // and an elevation in invariant-culture decimal notation; any other line is
                // skipped.
                var parts = line.Split(new[] { " " }, StringSplitOptions.RemoveEmptyEntries);
                if (parts.Length != 2)
                {
                    continue;
                }
                int horizontalWinkel = 0;
                double vertikalWinkel = 0;
                if (!int.TryParse(parts[0], out horizontalWinkel))
                {
                    continue;
                }
                if (!double.TryParse(parts[1], NumberStyles.Any, CultureInfo.InvariantCulture, out vertikalWinkel))
                {
                    continue;
                }
                // File angles are shifted by 180 degrees, so -180..179 maps to 0..359; for
                // example, "-90 5.5" is stored under key 90, and any result of 360 or more is
                // dropped.
                var hinzuAddierenderWinkel = (horizontalWinkel + 180);
                if (hinzuAddierenderWinkel >= 360)
                {
                    continue;
                }

                // The indexer is used instead of Add, so a repeated angle in the file overwrites
                // the earlier value and does not throw.
                HorizonList[hinzuAddierenderWinkel] = vertikalWinkel.ToInt();
            }
        }

        #endregion

        #region private functions

        private void BerechneSonnenPunkte()
        {
            _sonnenstaende.Clear();

            var monatsnamen = new []
                                  {
                                      Resources.RS_Jan, Resources.RS_Feb, Resources.RS_Mar, Resources.RS_Apr,
                                      Resources.RS_Mai,
                                      Resources.RS_Jun, Resources.RS_Jul, Resources.RS_Aug, Resources.RS_Sep,
                                      Resources.RS_Okt, Resources.RS_Nov, Resources.RS_Dez
                                  };

            // Month names are indexed by month minus one, giving twelve paths in calendar order;
            // DrawSonnenStand depends on this order for label placement.
            for (int monat = 1; monat < 13; monat++)
            {
                var tsp = new TagesSonnenStand(monatsnamen[monat - 1], getHoehenwinkel(monat));
                _sonnenstaende.Add(tsp);
            }
        }

        /// <summary>
        /// Sonnenstände für einen Tag berechnen
        /// </summary>
        /// <returns>Die Sonnenstände als HW in Rad</returns>
        private List<double[]> getHoehenwinkel(int month)
        {
            // Uses the day of year of the 21st of each month in the non-leap year 2001; for
            // example, June gives 31+28+31+30+31+21 = 172. Each array's [0] is later read as the
            // horizontal angle and [1] as the elevation, both in radians.
            return
                _hwCalculation.HoehenwinkelFuerTag(_meteo.BreitengradInRad,
                                                   new DateTime(2001, month, 21, 12, 0, 0).DayOfYear);
        }

        /// <summary>
        /// Zeichnet die Sonnenbahnen
        /// </summary>
        /// <param name="g">das zu verwendende Graphics Object</param>
        private void DrawSonnenStand(Graphics g)
        {
            
            // The paths are recomputed on every draw from the current latitude, and their drawing
            // points use the plot corners just set by the legend step.
            BerechneSonnenPunkte();
            var pen = new DrawingPen(Color.Gray) {Width = 0.5f};
            var brush = new SolidBrush(pen.Color);
            foreach (var t in _sonnenstaende)
            {
                t.CalculateDrawingPoints(new Point(PictureStartX, PictureStartY), new Point(_pictureLowerRightX, _pictureLowerRightY), _meteo.IsNordHalbkugel);
                //wg polygon sind alle Linien geschlossen. Im Sommer aber ist ein Teil der Sonnenbahn unterhalb
                //des unteren Programmrandes von 0 Grad. Im Norden bzw. am Äquator kommt hin aber doch irgendwann noch die Sonne raus
                //(andernfalls führt der Abbruch zu Division by zero)
                if (Math.Abs(_meteo.Breitengrad) > 23)
                {
                    g.DrawCurve(pen, t.Points.ToArray());
                }
                else
                {
                    g.DrawPolygon(pen, t.Points.ToArray());
                }
                // TextLocation is a Point field, so the += changes below modify the stored label
                // position in place.
                var trenner = HalbeStringHoehe(g, t.Beschriftung);
                //wenn der Text am Rand klebt anderweitig plazieren 
                if (t.TextLocation.Y < trenner)
                {
                	t.TextLocation.Y += trenner;
                }
                // July to December get the same centred x as January to June, so their labels are
                // moved to the left of the centre line by their width plus 6 px.
                if (_sonnenstaende.IndexOf(t) > 5)
                {
                    t.TextLocation.X -= StringWidth(g, t.Beschriftung) + 6;
                }
                g.DrawString(t.Beschriftung, UsedFont, brush, t.TextLocation);
            }
            pen.Dispose();
            brush.Dispose();
        }

        /// <summary>
        /// Zeichnet die Horizontpunkte
        /// </summary>
        /// <param name="g">das zu verwendende Graphics Object</param>
        private void DrawHorizonPoints(Graphics g)
        {
            var allHorizonPoints = CalculateScreenPointsForHorizonPoints();
            // Alpha 100 on the fill and 150 on the outline keep the sun paths beneath the horizon
            // visible.
            var brush = new SolidBrush(Color.FromArgb(100, ColorsPV.Instance.Hints));
            var pen = new DrawingPen(Color.FromArgb(150, ColorsPV.Instance.HeadersAndDiagram));
            g.FillPolygon(brush, allHorizonPoints.ToArray(), FillMode.Winding);
            g.DrawPolygon(pen, allHorizonPoints.ToArray());
            brush.Dispose();
            pen.Dispose();
        }

        /// <summary>
        /// Legt die Bildgrenzen fest und zeichnet die Achsenbeschriftung
        /// </summary>
        /// <param name="g">das zu verwendende Graphics Object</param>
        /// <param name="width">Breite</param>
        /// <param name="height">Höhe</param>
        private void DrawNorthSouthEastWestLegend(Graphics g, int width, int height)
        {
            var schrift = GetNESW();
            var schriftHoehenWinkelAchse = GetPointHoehenWinkelAchse();
            var horizontalWinkel = Resources.RS_Horizontalwinkel;
            var hoehenWinkel = Resources.RS_Hoehenwinkel;

            // All label sizes are measured first because the plot margins are derived from them.
            var heightHoehenWinkel = StringHoehe(g, hoehenWinkel);
            var widthHoehenWinkel = StringWidth(g, hoehenWinkel);
            var horizontalWinkelHeight = StringHoehe(g, horizontalWinkel);
            var horizontalWinkelWidthHalf = StringWidthCenter(g, horizontalWinkel);
            var widthNorthHalf = StringWidthCenter(g, schrift[0][1]);
            var heightNorth = StringHoehe(g, schrift[0][1]);
            var widthAchse = StringWidth(g, schriftHoehenWinkelAchse[0]);
            var heightAchseHalf = HalbeStringHoehe(g, schriftHoehenWinkelAchse[0]);
            var heightAchse = StringHoehe(g, schriftHoehenWinkelAchse[0]);

            // The left margin fits the elevation heading height plus half a compass label, and is
            // at least 28 px; the top margin fits one axis label, at least 12 px.
            PictureStartX = Math.Max(heightHoehenWinkel + widthNorthHalf + 5, 28);
            PictureStartY = Math.Max(heightAchse, 12);

            // The right margin reserves the axis label width plus 12 px; the bottom reserves the
            // axis heading, two compass label rows and 17 px. For example, a 400 px wide bitmap
            // with 25 px labels ends the plot at x = 363.
            _pictureLowerRightX = width - (widthAchse + 12);
            _pictureLowerRightY = height - (horizontalWinkelHeight + heightNorth * 2 + 17);
            
            var brush = new SolidBrush(GuiConfig.Instance.ProgrammColors.Hints);
                                
            var s = 0;
            foreach (var str in schrift)
            {
                // The five compass labels are centred on 0, 90, 180, 270 and 360 degrees by
                // subtracting half a label width from each quadrant position.
                var xpos = Math.Round(PictureStartX - widthNorthHalf + s*HorizontalAbstand).ToInt();
                s++;
                // Both entries of each pair are drawn, on two rows 16 px apart below the plot.
                g.DrawString(str[0], UsedFont, brush, xpos, _pictureLowerRightY + 6);
                g.DrawString(str[1], UsedFont, brush, xpos, _pictureLowerRightY + 22);
            }
            // The axis heading is centred on the middle of the plot, two quadrants from the left
            // edge.
            int widthHorizontalWinkel = Math.Round(PictureStartX - horizontalWinkelWidthHalf + 2*HorizontalAbstand).ToInt();
            g.DrawString(horizontalWinkel, UsedFont, brush, widthHorizontalWinkel, _pictureLowerRightY + 38);

            // Labels are raised by half their height so each one is centred on its grid line.
            var y = PictureStartY - heightAchseHalf;

            // Six labels from 90 down to 15 degrees go down the right edge one band apart; the
            // bottom line at 0 degrees has no label.
            for (int h = 0; h < 6; h++)
            {
                g.DrawString(schriftHoehenWinkelAchse[h], UsedFont, brush, _pictureLowerRightX + 6, Math.Round(y + h*VertikalAbstand).ToInt());
            }
            // The elevation heading is right-aligned to the plot's right edge and placed directly
            // above the plot.
            g.DrawString(hoehenWinkel, UsedFont, brush, _pictureLowerRightX - widthHoehenWinkel, PictureStartY - heightHoehenWinkel);
            brush.Dispose();
        }

        /// <summary>
        /// Zeichnet das "Millimeterpapier" im Hintergrund
        /// </summary>
        private void DrawGrid(Graphics g)
        {
            // Horizontal lines mark 15-degree elevation steps and vertical lines mark 90-degree
            // steps, matching the axis labels.
            var pen = new DrawingPen(Color.DarkGray) {DashStyle = DashStyle.Dash, Width = 0.5f};
            for (var i = 1; i < 6; i++) //Zeichne die 5 Querlinien
            {
                var yPos = Math.Round(PictureStartY + VertikalAbstand*i).ToInt();
                g.DrawLine(pen, new Point(PictureStartX, yPos), new Point(_pictureLowerRightX, yPos));
            }

            for (var i = 1; i < 4; i++)//Zeichne die 3 Längslinien
            {
                var xPos = Math.Round(PictureStartX + HorizontalAbstand*i).ToInt();
                g.DrawLine(pen, new Point(xPos, PictureStartY), new Point(xPos, _pictureLowerRightY));
            }
            
            pen.Dispose();
        }

        /// <summary>
        /// Berechnet die Punkte, die zum Zeichnen des Horizontes notwendig sind
        /// </summary>
        /// <returns>Liste der Punkte im Bild</returns>
        private List<Point> CalculateScreenPointsForHorizonPoints()
        {
            // The outline starts at the lower-left corner so the filled shape reaches down to the
            // plot bottom.
            var retList = new List<Point> {new Point(PictureStartX, _pictureLowerRightY)};
            var winkel = HorizonListMapping;
            // Each point maps x = left + angle * width/360 and y = bottom - elevation * height/90;
            // for example, with a width of 720 px, angle 90 lands 180 px right of the left edge,
            // and with a height of 270 px, elevation 30 lands 90 px above the bottom.
            retList.AddRange(winkel.Select(a2 => new {a2, x = PictureStartX + a2.Key * (PictureWidth / 360.0)}).Select(@t1 => new {@t1, y = _pictureLowerRightY - @t1.a2.Value * (PictureHeight / 90.0)}).Select(@t => new Point(Math.Round(@t.@t1.x).ToInt(), Math.Round(@t.y).ToInt())));
            // The right edge repeats the Y of the last point on the left edge, which is the
            // 0-degree point if it exists and otherwise the lower-left start, so the outline joins
            // 360 back to 0.
            retList.Add(new Point(_pictureLowerRightX, retList.Last(a => a.X == PictureStartX).Y));
            retList.Add(new Point(_pictureLowerRightX, _pictureLowerRightY));
            return retList;
        }

        /// <summary>
        /// Sortiert die Punkte aus der HorizontList und ändert gleichzeitig die Point- Struktur der
        /// Horizontpunkte für die Verwendung im Programm
        /// </summary>
        /// <returns></returns>
        private SortedList<int, int> HorizonListMapping 
        {
            get
            {
                // A SortedList orders the points by angle, so the polygon runs left to right.
                var tmp = new SortedList<int, int>();
                foreach (var p in HorizonList)
                {
                    var key = p.Key;
                    if (!_meteo.IsNordHalbkugel)
                    {
                        // The southern hemisphere view starts at south, so each angle is rotated
                        // by 180 degrees, for example 0 to 180 and 200 to 20; within 0..359 this
                        // rotation is one-to-one, so Add meets no duplicate.
                        key = p.Key >= 180 ? p.Key - 180 : p.Key + 180;
                    }
                    tmp.Add(key, p.Value);
                }
                return tmp;
            }
        }

        private int StringHoehe(Graphics g, string s)
        {
            // Text heights and widths are rounded up to whole pixels so the margins never cut off
            // text; the half-size helpers below convert the halved float with ToInt.
            return (int)Math.Ceiling(g.MeasureString(s, UsedFont).Height);
        }

        private int HalbeStringHoehe(Graphics g, string s)
        {
            return (g.MeasureString(s, UsedFont).Height/2).ToInt();
        }

        private int StringWidth(Graphics g, string s)
        {
            return (int)Math.Ceiling(g.MeasureString(s, UsedFont).Width);
        }

        private int StringWidthCenter(Graphics g, string s)
        {
            return (g.MeasureString(s, UsedFont).Width/2).ToInt();
        }

        /// <summary>
        /// Returns five label pairs for 0, 90, 180, 270 and 360 degrees; the north list starts at
        /// north and passes east, while the south list starts at south and passes west, matching
        /// the 180-degree rotation of the points.
        /// </summary>
        private List<string[]> GetNESW()
        {
            var ret = new List<string[]>();
            string[] content;
            if (_meteo.IsNordHalbkugel)
            {
                content = new string[] { Resources.RS_Norden, Resources.RS_Norden }; 
                ret.Add(content);

                content = new[] { Resources.RS_Osten, Resources.RS_Osten };
                ret.Add(content);

                content = new[] { Resources.RS_Sueden, Resources.RS_Sueden };
                ret.Add(content);

                content = new[] { Resources.RS_Westen, Resources.RS_Westen };
                ret.Add(content);

                content = new[] { Resources.RS_Norden, Resources.RS_Norden };
                ret.Add(content);
            }
            else
            {
                content = new[] { Resources.RS_Sueden, Resources.RS_Sueden };
                ret.Add(content);

                content = new[] { Resources.RS_Westen, Resources.RS_Westen };
                ret.Add(content);

                content = new[] { Resources.RS_Norden, Resources.RS_Norden };
                ret.Add(content);

                content = new[] { Resources.RS_Osten, Resources.RS_Osten };
                ret.Add(content);

                content = new[] { Resources.RS_Sueden, Resources.RS_Sueden };
                ret.Add(content);
            }

            return ret;
        }

        /// <summary>
        /// Yields six labels, 90 down to 15 in steps of 15, which matches the six-label loop in the
        /// legend.
        /// </summary>
        private List<string> GetPointHoehenWinkelAchse()
        {
            var ret = new List<string>();
            var aktWinkel = 90;
            for (int i = 0; i < 6; i++)
            {
                ret.Add(aktWinkel + "°");
                aktWinkel -= 15;
            }
            return ret;
        }

        #endregion
        
        #region nested classes
        /// <summary>
        /// Holds one month's sun path: the radian pairs from the calculation, their screen points
        /// and the label position computed from them.
        /// </summary>
        public class TagesSonnenStand
        {
            public string Beschriftung;
            public List<PointF> Points;
            public Point TextLocation;
            private List<double[]> hoehenwinkel;


            /// <summary>
            /// Konstruktor
            /// </summary>
            public TagesSonnenStand(string text, List<double[]> hoehenwinkel)
            {
                // Points is only appended to; a fresh instance is built for each draw, so it holds
                // a single pass.
                Points = new List<PointF>();
                Beschriftung = text;
                HoehenwinkelRad = hoehenwinkel;
            }

            /// <summary>
            /// Die Höhenwinkel in Rad
            /// </summary>
            public List<double[]> HoehenwinkelRad
            {
                get { return hoehenwinkel; }
                set { hoehenwinkel = value; }
            }

            /// <summary>
            /// Berechnet die Bildschirmkoordinaten der Punkte einer Bahn
            /// </summary>
            public void CalculateDrawingPoints(Point pictureUpperLeft, Point pictureLowerRight, bool isNordHalbkugel)
            {
                // Maps horizontal angles 0..2π across the plot width and elevations 0..π/2 up the
                // plot height from the bottom; negative elevations fall below the plot.
                var width = pictureLowerRight.X - pictureUpperLeft.X;
                var height = pictureLowerRight.Y - pictureUpperLeft.Y;

                const double Pi2 = 2*Math.PI;
                const double PiHalbe = Math.PI/2;
                
                foreach (var t in HoehenwinkelRad)
                {
                    var hw = t[0];
                    // For the southern hemisphere the angle is shifted by π and wrapped into
                    // 0..2π; for example, π/2 becomes 3π/2 and lands three quarters across the
                    // plot.
                    if (!isNordHalbkugel)
                    {
                        hw -= Math.PI;
                        if (hw < 0)
                        {
                            hw += Pi2;
                        }
                    }
                    var x = pictureUpperLeft.X + hw/Pi2*width;
                    var y = pictureLowerRight.Y - t[1]/PiHalbe*height;

                    Points.Add(new PointF(x.ToFloat(), y.ToFloat()));
                }

                // The label sits 3 px right of the plot centre and 12 px above the highest point
                // of the path, but never above the plot top.
                var xPos = (width/2.0 + 3).ToInt() + pictureUpperLeft.X;
                var yPos = Math.Max(MinY() - 12, pictureUpperLeft.Y);
                
                TextLocation = new Point(xPos, yPos);
            }

            private int MinY()
            {
                // The highest point on screen has the smallest Y; Min throws
                // InvalidOperationException if Points is empty.
                return Points.Select(a => a.Y.ToInt()).Min();
            }
        }

        #endregion
    }
}
