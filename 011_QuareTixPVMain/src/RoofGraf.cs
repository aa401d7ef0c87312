/*
 * Builds and edits the 2D roof layout of a module area by passing a Roof2D object through an XML
 * temp file that a PvsolWrapper reads and rewrites. SerializeRoof2D fills the Roof2D from the
 * area, the module and the site data, and writes it to that file. CreateRoofGraph then has the
 * wrapper render a picture, and GetRoof2D shows the wrapper's roof dialog and reads the file back
 * when the dialog returns true. BelegungenErzeugen rebuilds the allocation fields from
 * semicolon-separated "x,y" point lists: it shifts every coordinate by the size of the most
 * negative x and y, takes the roof rectangle as the bounding box, and turns each module position
 * into a rectangle. The offset and pitch fields are state shared between these steps, so the
 * helpers must run in the order BelegungenErzeugen calls them.
 */
using System;
using System.Linq;
using System.Drawing;
using System.Xml.Serialization;
using System.IO;
using QuareTix.Common;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Serialization;

namespace QuareTix.PV.Main
{
    /// <summary>
    /// Creates and edits the 2D roof layout of a module area.
    /// </summary>
    class RoofGraf
    {
        /// <summary>
        /// Horizontal and vertical pitch found by LinesCalculatePoints for the current field;
        /// BelegungenErzeugen reads them right afterwards to derive module spacing.
        /// </summary>
        private double diffHoriz;
        private double diffVert;
        /// <summary>
        /// Path of the XML file that SerializeRoof2D writes and GetRoof2D reads back.
        /// </summary>
        private string tempFileName;
        /// <summary>
        /// Size of the most negative x and y coordinate, added to every raw coordinate so the
        /// layout starts at zero or above; these back OffsetXWert and OffsetYWert.
        /// </summary>
        private double minXAltWert;
        private double minYAltWert;

        /// <summary>
        /// Initializes a new instance of the <see cref="RoofGraf"/> class.
        /// </summary>
        /// <param name="tempFileName">Name of the temp file.</param>
        public RoofGraf(string tempFileName)
        {
            this.tempFileName = tempFileName;

            // The unit system is sent to the wrapper once per instance, before any roof is
            // serialized or drawn.
            this.SetUnitSystem();
           
        }

        /// <summary>
        /// Creates the roof graph.
        /// </summary>
        /// <param name="area"></param>
        /// <returns></returns>
        public Bitmap CreateRoofGraph(PvField.ModuleArea area)
        {
            try
            {

                // The wrapper draws from the temp file, so the current area must be written to it
                // first.
                this.SerializeRoof2D (area);
				PvsolWrapper pvsWrp =  new PvsolWrapper ();

				pvsWrp.RoofPicture (ProgramConfiguration.ConfigInfo.RoofGraficFileName);
				// The picture is copied into a new bitmap and the file-backed one is disposed, so
				// the returned image no longer holds the file open and the next render can
				// overwrite it.
				Bitmap bm = new Bitmap(ProgramConfiguration.ConfigInfo.RoofGraficFileName);
               Bitmap bmNew = new Bitmap(bm);
                if (bm != null)
                {
                    bm.Dispose();
                }
                return bmNew;
            }
            catch (Exception e)
            {
                // Errors are shown to the user and reach the caller only as a null bitmap.
                System.Windows.Forms.MessageBox.Show(e.Message);
                return null;
            }
        }

        #region プロジェクトデフォルトを設定するメソッド
        /// <summary>
        /// Gets the project default values.
        /// </summary>
        public Roof2D GetProjectDefaultValues()
        {
            Roof2D roof2DDefault;
            var zip = new Zipper();
            // A fresh GUID-named folder keeps the extracted files apart from other runs; the
            // finally block deletes it whether or not reading succeeds.
            string outTempPath = System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid().ToString());
            System.IO.Directory.CreateDirectory(outTempPath);
            try
            {
            zip.UnzipFiles(ProgramConfiguration.ConfigInfo.ProjectDefaultValuesPath.Replace(".zip", "\\"), outTempPath);
            // Only the first .rst file is used; if the archive holds none, First throws and the
            // temp folder is still removed.
            var files = System.IO.Directory.GetFiles(outTempPath, "*.rst");
            using (TextReader tr = new StreamReader(files.First()))
            {
                var serializer = new XmlSerializer(typeof(Roof2D));
                roof2DDefault = serializer.Deserialize(tr) as Roof2D;
            }
            }
            finally
            {
                System.IO.Directory.Delete(outTempPath, true);
            }
            return roof2DDefault;
        }

        /// <summary>
        /// Gets the roof2 D.
        /// </summary>
        /// <returns></returns>
        public Roof2D GetRoof2D(PvField.ModuleArea area)
        {
            // The wait cursor is set before serialization; the finally block restores the default
            // cursor once the dialog closes or fails.
            System.Windows.Forms.Cursor.Current = ProgramConfiguration.ColorsPV.Instance.GardazoWaitCursor;
            SerializeRoof2D(area);
            // Without a confirmed dialog the result is the area's own Roof2D, already updated in
            // place by SerializeRoof2D; only on true is a newly deserialized object returned.
            Roof2D roof2Ddestination = area.Roof2D;
            try
            {

                var pvsWrp = new PvsolWrapper();
                var ret = pvsWrp.ShowRoofDialog();

                if (ret)
                {
                    // The dialog's result is taken from the temp file and deserialized into a new
                    // Roof2D.
                    using (TextReader tr = new StreamReader(tempFileName))
                    {
                        var serializer = new XmlSerializer(typeof(Roof2D));
                        roof2Ddestination = serializer.Deserialize(tr) as Roof2D;
                    }

                }
            }
            finally
            {
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            }
            return roof2Ddestination;
        }

        /// <summary>
        /// Serializes the roof2 D.
        /// </summary>
        /// <param name="area"></param>
        public void SerializeRoof2D (PvField.ModuleArea area)
        {
            var input3DData = ModelClass.Instance.Meteo.GeometricData;
            var modul = area.Modul;
            var roof2D = area.Roof2D;
            // Defaults are set only on the first call for an area; later calls keep the stored
            // reference module and roof azimuth and refresh only the values below.
            if (roof2D.ReferencePVModule == null)
            {
                roof2D.ReferencePVModule = new Roof2DReferencePVModule();
                roof2D.ReferencePVModule.ID = modul.ID;
                roof2D.ReferencePVModule.AbstandModuleX = "1";
                roof2D.ReferencePVModule.AbstandModuleY = "1";
                // The mounting angle is module tilt minus roof tilt; for example, 30 and 20 give
                // 10.
                roof2D.ReferencePVModule.Aufstaenderungswinkel =
                    (area.ModulneigungDirekteEingabe.Value.ToFloat() - area.Roof2D.Projektdaten.DachNeigung.ToFloat()).ToInvString();
                roof2D.ReferencePVModule.Azimut = area.ModulausrichtungDirekteEingabe.Value.ToInvString();
                roof2D.ReferencePVModule.Neigung = area.ModulneigungDirekteEingabe.Value.ToInvString();
                roof2D.ReferencePVModule.OrientierungZumDach = "1";
                roof2D.Projektdaten.AnlagenArt = area.EinbausituationDirekteEingabe.Value.ToInvString();
                // For raised mounting the roof azimuth is rounded to whole degrees and converted
                // using the hemisphere flag; otherwise the module orientation is copied in as the
                // roof azimuth.
                if (area.IsAufgestaendert)
                {
                    var nAzimutDach = roof2D.Projektdaten.Azimut_Dach.ToDouble().Round(0).ToInt();
                    roof2D.Projektdaten.Azimut_Dach = area.AzimutToAusrichtung(nAzimutDach, input3DData.IsNordHalbkugel).ToString();
                }
				else{roof2D.Projektdaten.Azimut_Dach=area.ModulausrichtungDirekteEingabe.Value.ToString();}
            }

            var referencePVModule = roof2D.ReferencePVModule;
            var projektdaten = roof2D.Projektdaten;
            // This comparison runs before the ID is overwritten below, so it records whether the
            // stored module differs from the current one; swapping the order would always compare
            // the module with itself.
            referencePVModule.IstNeuesPVModul =
                (new Guid(referencePVModule.ID.ToString()) != modul.ID).ToString();
            referencePVModule.Height = area.Modul.HoeheInMetern().ToInvString();
            referencePVModule.Width = area.Modul.BreiteInMetern().ToInvString();
            referencePVModule.ID = modul.ID;
            referencePVModule.PV_Power = modul.NennleistungInKw().ToInvString();
            referencePVModule.PVModuleDescription = modul.Name;
            referencePVModule.Laengengrad = input3DData.Laengengrad.ToInvString();
            referencePVModule.Breitengrad = input3DData.Breitengrad.ToInvString();
            projektdaten.HoehenWinkel = input3DData.Hoehenwinkel.ToInvString();
            projektdaten.Datum = input3DData.DatumHoehenwinkel.ToInvString();
            projektdaten.ModulflaechenName = area.ModulflaechenName;

            // The temp file is overwritten on every call.
            var serializer = new XmlSerializer(typeof(Roof2D));
            using (TextWriter textWriter = new StreamWriter(tempFileName))
            {
                serializer.Serialize(textWriter, roof2D);
            }
        }

        private void SetUnitSystem()
        {
            var sws = new PvsolWrapper();

            // 2 selects US metric, 1 any other unit system.
            int nFlag = (Units.UnitSystems.CurrentSystem == Units.UnitEnum.USmetric)? 2 : 1;
            sws.SetUnitSystem(nFlag);
        }
        #endregion

        /// <summary>
        /// Gets  offset x value.
        /// </summary>
        private double OffsetXWert
        {
            get { return minXAltWert; }
            set { minXAltWert = value; }
        }

        /// <summary>
        /// Gets offset y value.
        /// </summary>
        private double OffsetYWert
        {
            get { return minYAltWert; }
            set { minYAltWert = value; }
        }


        /// <summary>
        /// Analyses the textfile given in the parameters.
        /// </summary>
        /// <param name="lines">The lines.</param>
        private void LinesExtractBelegungsfelderMinMax(string[] lines)
        {
            // Because both offsets start at zero, only negative coordinates produce an offset; for
            // example, "-2,3;1,-0.5;" gives offsets 2 and 0.5, and all-positive input gives 0 and
            // 0.
            OffsetYWert = 0;
            OffsetXWert = 0;

            foreach (string line in lines)
            {
                var Punkte = line.Split(';');
                // Empty parts, such as the one after a trailing semicolon, are skipped; each
                // remaining part is read as "x,y".
                foreach (var currentRef in Punkte.Where(x => !x.IsEmpty()).Select(point => point.Split(',')))
                {
                    OffsetYWert = Math.Min(OffsetYWert, currentRef[1].ToDouble());    // y           
                    OffsetXWert = Math.Min(OffsetXWert, currentRef[0].ToDouble());    // x
                }
            }

            OffsetXWert = Math.Abs(OffsetXWert);
            OffsetYWert = Math.Abs(OffsetYWert);
        }

        /// <summary>
        /// Initializes dachfläche.
        /// </summary>
        private void IninalisiereDachFlaeche(Roof2D roof2D, string[] Belegungen)
        {
            // Minimums start at 100 and maximums at 0, so the roof rectangle's low edge is never
            // above 100 and its high edge never below 0, wherever the points lie.
            var xMin = 100.0;
            var yMin = 100.0;

            var xMax = 0.0;
            var yMax = 0.0;

            // One allocation field is created per entry, replacing any existing fields.
            roof2D.AllocationField = new Roof2DAllocationField[Belegungen.Length];


            for (int i = 0; i < Belegungen.Length; i++) // 1. Abfall Belegungsfeld 1 - n
            {
                var wert = Belegungen[i];
                var punkte = wert.Split(';');

                roof2D.AllocationField[i] = new Roof2DAllocationField();
                roof2D.AllocationField[i].RoofItem = new RoofItemType();
                // The array has one slot fewer than the split parts, matching entries that end in
                // a semicolon whose empty last part is skipped below.
                roof2D.AllocationField[i].RoofItem.Point = new PointType[punkte.Length - 1];
                roof2D.AllocationField[i].RoofItem.Name = Properties.Resources.RS_Belegungsfeld;

                for (int j = 0; j < punkte.Length; j++) // 2. Abfall für die einzelnen Punkte
                {
                    if (punkte[j].IsEmpty())
                        continue;

                    var kooridinaten = punkte[j].Split(',');
                    xMin = Math.Min(xMin, XiyWertBerichtigen(kooridinaten[0]).ToDouble());
                    xMax = Math.Max(xMax, XiyWertBerichtigen(kooridinaten[0]).ToDouble());

                    yMin = Math.Min(yMin, IyxWertBerichtigen(kooridinaten[1]).ToDouble());
                    yMax = Math.Max(yMax, IyxWertBerichtigen(kooridinaten[1]).ToDouble());

                    // Stored points are shifted by the offsets, so they match the bounding box
                    // computed from the same shifted values.
                    roof2D.AllocationField[i].RoofItem.Point[j] = new PointType
                    {
                        X = XiyWertBerichtigen(kooridinaten[0]),
                        Y = IyxWertBerichtigen(kooridinaten[1])
                    };
                }
            }


            // The roof outline is the bounding box of all fields; for example, shifted points
            // (0,0) and (5,3) give corners (0,0), (5,0), (5,3), (0,3). Roof.RoofItem.Point must
            // already hold at least four entries.
            roof2D.Roof.RoofItem.Point[0].X = xMin.ToInvString();
            roof2D.Roof.RoofItem.Point[0].Y = yMin.ToInvString();

            roof2D.Roof.RoofItem.Point[1].X = xMax.ToInvString();
            roof2D.Roof.RoofItem.Point[1].Y = yMin.ToInvString();

            roof2D.Roof.RoofItem.Point[2].X = xMax.ToInvString();
            roof2D.Roof.RoofItem.Point[2].Y = yMax.ToInvString();

            roof2D.Roof.RoofItem.Point[3].X = xMin.ToInvString();
            roof2D.Roof.RoofItem.Point[3].Y = yMax.ToInvString();
        }

        /// <summary>
        /// X iy wert berichtigen.
        /// </summary>
        private string XiyWertBerichtigen(string strWert)
        {
            // Adds the X offset and formats the result with the invariant culture; for example,
            // "-2" with offset 2 gives "0".
            return (strWert.ToDouble() + minXAltWert).ToInvString();
        }

        /// <summary>
        /// Iy xwert berichtigen.
        /// </summary>
        private string IyxWertBerichtigen(string strWert)
        {
            // Applies the same shift to Y, using the Y offset.
            return (strWert.ToDouble() + minYAltWert).ToInvString();
        }

        /// <summary>
        /// Schneevolleinbauten the specified roof2D.
        /// </summary>
        public void BelegungenErzeugen(Roof2D roof2D, double xAbstand, double yAbstand, string[] belegungsfelder, string[] schneevollEinbauten)
        {
            // The offsets must exist before IninalisiereDachFlaeche and the corner conversions
            // below use them.
            LinesExtractBelegungsfelderMinMax(belegungsfelder);
            IninalisiereDachFlaeche(roof2D, belegungsfelder);

            //Randabstände
            roof2D.Roof.RoofItem.Randabstand = new RoofItemTypeRandabstand[0];
            // Restricted areas are cleared along with the edge distances, so a rebuild keeps none
            // from before.
            roof2D.RestrictedArea = new RoofItemType[0];

            // Each module-position list is matched by index to the field with the same index, so
            // there must be no more lists than fields.
            for (int nZaehler = 0; nZaehler < schneevollEinbauten.Length; nZaehler++)
            {
                var punkteDesForms = schneevollEinbauten[nZaehler].Split(';');
                // allocatefield the dimension of the points in this allocates

                roof2D.AllocationField[nZaehler].AllocationFieldItems = new RoofItemType[punkteDesForms.Length - 1];

                // calculate the width or length if it is horizontal or vertical
                LinesCalculatePoints(xAbstand, yAbstand, roof2D.AllocationField[nZaehler], punkteDesForms);
                // LinesCalculatePoints must run first, because it sets both the orientation and
                // the pitch fields read here; width and height are swapped according to that
                // orientation.
                var isHorizontal = roof2D.AllocationField[nZaehler].IsHorizontal.ToBool();
                var modulBreite = isHorizontal ? xAbstand : yAbstand;
                var modulHoehe = isHorizontal ? yAbstand : xAbstand;

                // the distance between each module
                roof2D.AllocationField[nZaehler].AbstandModuleX = (diffHoriz - modulBreite).ToInvString();
                // Spacing is pitch minus module extent; for example, pitch 1.02 and width 1.0 give
                // 0.02. When no pitch was found, the pitch is 0.
                roof2D.AllocationField[nZaehler].AbstandModuleY = (diffVert - modulHoehe).ToInvString();

                // now take out the points of the required area/Form
                for (int wertZaehler = 0; wertZaehler < punkteDesForms.Length - 1; wertZaehler++)
                {
                    if (punkteDesForms[wertZaehler].IsEmpty())
                        continue;

                    roof2D.AllocationField[nZaehler].AllocationFieldItems[wertZaehler] = new RoofItemType { Point = new PointType[4] };
                    var punkte = punkteDesForms[wertZaehler].Split(',');

                    var axWert1 = XiyWertBerichtigen(punkte[0]);
                    var ayWert1 = IyxWertBerichtigen(punkte[1]);

                    // The far corner is the raw position plus module size plus offset, which
                    // equals the shifted near corner plus module size; for example, x -2 with
                    // offset 2 and width 1.0 spans 0 to 1.
                    var axWert2 = (punkte[0].ToDouble() + modulBreite + OffsetXWert).ToInvString();
                    var ayWert2 = (punkte[1].ToDouble() + modulHoehe + OffsetYWert).ToInvString();

                    // Corners are stored in the order (x1,y1), (x1,y2), (x2,y2), (x2,y1).
                    roof2D.AllocationField[nZaehler].AllocationFieldItems[wertZaehler].Point[0] = new PointType { X = axWert1, Y = ayWert1 };
                    roof2D.AllocationField[nZaehler].AllocationFieldItems[wertZaehler].Point[1] = new PointType { X = axWert1, Y = ayWert2 };
                    roof2D.AllocationField[nZaehler].AllocationFieldItems[wertZaehler].Point[2] = new PointType { X = axWert2, Y = ayWert2 };
                    roof2D.AllocationField[nZaehler].AllocationFieldItems[wertZaehler].Point[3] = new PointType { X = axWert2, Y = ayWert1 };
                }

            }
        }

        /// <summary>
        /// Calculates the points.
        /// </summary>
        /// <param name="xAbstand">The x abstand.</param>
        /// <param name="yAbstand">The y abstand.</param>
        /// <param name="HorizVertArea">The horiz vert area.</param>
        /// <param name="Einbauten">The einbauten.</param>
        private void LinesCalculatePoints(double xAbstand, double yAbstand, Roof2DAllocationField HorizVertArea, string[] Einbauten)
        {
            // Both pitches are reset for each field so no value carries over from an earlier one;
            // with fewer than two entries both stay 0 and IsHorizontal is left as it was.
            diffHoriz = 0.0;
            diffVert = 0.0;

            if (Einbauten.Length < 2)
                return;

            for (int i = 0; i < Einbauten.Length - 1; i++)
            {
                string[] aktxy = Einbauten[i].Split(',');

                // Stops before the pair that would reach the last part, so only consecutive
                // non-final positions are compared.
                if (i + 1 >= Einbauten.Length - 1) break;
                // Stops early once both pitches have been found.
                if (diffHoriz >= 0.1 && diffVert >= 0.1) break;

                string[] nextxy = Einbauten[i + 1].Split(',');

                // A step counts as pitch only if it is within 0.5 of either module dimension, and
                // the first accepted step is kept; for example, with dimensions 1.0 and 1.7, an x
                // step of 1.02 is accepted and a y step of 0 is not.
                if (diffHoriz < 0.1)
                {
                    double cuniffHoriz = (nextxy[0].ToDouble() - aktxy[0].ToDouble());
                    if (Math.Abs(cuniffHoriz - xAbstand) < 0.5 || Math.Abs(cuniffHoriz - yAbstand) < 0.5)
                    {
                        diffHoriz = cuniffHoriz;
                    }
                }
                if (diffVert < 0.1)
                {
                    double cuniffVert = (nextxy[1].ToDouble() - aktxy[1].ToDouble());
                    if (Math.Abs(cuniffVert - xAbstand) < 0.5 || Math.Abs(cuniffVert - yAbstand) < 0.5)
                    {
                        diffVert = cuniffVert;
                    }
                }
            }


            // With no vertical pitch, the field is horizontal if the horizontal pitch is near
            // xAbstand; with no horizontal pitch, if the vertical pitch is near yAbstand; with
            // both, if the horizontal pitch is larger. For example, diffHoriz 1.02, diffVert 0 and
            // xAbstand 1.0 give horizontal.
            if (diffVert < 0.1)
            {
                HorizVertArea.IsHorizontal = (Math.Abs(diffHoriz - xAbstand) < 0.5);
            }
            else if (diffHoriz < 0.1)
            {
                HorizVertArea.IsHorizontal = (Math.Abs(diffVert - yAbstand) < 0.5);
            }
            else
                HorizVertArea.IsHorizontal = diffHoriz > diffVert;
        }
    }
}
