/*
 * Holds the header data of the selected meteo file and the file name as a GUI value, and formats
 * coordinates and time zone as text for display. The constructor reads the stored file name and
 * passes it to SetMeteoFile. SetMeteoFile copies the file into ConfigInfo.TempDir, stores that
 * copy's path and, if the copy exists, fills the header properties. Until a readable file is set,
 * those properties keep their defaults.
 */
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.UnitConversion;
using System.IO;
using QuareTix.PV.Main.ProgramConfiguration;

namespace QuareTix.PV.Main.Meteo
{
    public class MeteoModel
    {
        /// <summary>
        /// After SetMeteoFile this holds the path inside ConfigInfo.TempDir, not the path that was
        /// passed in.
        /// </summary>
        private readonly ValueForGui<string> mw_Filename;

        public MeteoModel()
        {
            this.VerlusteDurchSpektrumsAbweichung = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.VerlusteDurchSpektrumsAbweichung);
            this.mw_Filename = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.MeteoFile);
            // MeteoName is still null here, so SetMeteoFile's early return cannot skip this first
            // load.
            SetMeteoFile(this.mw_Filename.Value);
        }

        public string MeteoName { get; private set; }
        public string MeteoLand { get; private set; }

        public double MeteoLat { get; private set; }
        public string TextLatitude()
        {
            // The value is split from its absolute value into whole degrees, minutes and seconds,
            // and the sign is reapplied to the degrees only. For example, -47.5 gives grad 47, min
            // 30, sec 0 and sign -1, so the result is "-47° 30'' 0'' (-47.5 °)".
            var B = Math.Abs(this.MeteoLat);
            int grad = (int)Math.Floor(B);
            int min = (int)Math.Floor((B - grad) * 60D);
            int sec = (int)Math.Floor(((B - grad) - (min / 60.0)) * 3600);
            var vorzeichen = ((int)(MeteoLat / Math.Abs(MeteoLat)));
            return String.Format("{0}° {1}'' {2}'' ({3} °)", vorzeichen * grad, min, sec, Math.Round(MeteoLat, 2));
        }
        public double MeteoLon { get; private set; }
        public string TextLongitude()
        {
            var B = Math.Abs(this.MeteoLon);
            int grad = (int)Math.Floor(B);
            int min = (int)Math.Floor((B - grad) * 60D);
            int sec = (int)Math.Floor(((B - grad) - (min / 60.0)) * 3600);
            // The longitude is shown with its sign negated. A stored 8.25 gives grad 8, min 15,
            // sec 0 and sign -1, so the result is "-8° 15'' 0'' (-8.25 °)".
            var vorzeichen = ((int)(-MeteoLon / Math.Abs(MeteoLon)));
            return String.Format("{0}° {1}'' {2}'' ({3} °)", vorzeichen * grad, min, sec, Math.Round(-MeteoLon, 2));
        }

        public double MeteoZeitzone { get; private set; }
        public string TextZeitzone()
        {
            var tzString = "GMT";
            // Zero gives plain "GMT", 1.5 gives "GMT+1.5", and -3 gives "GMT-3".
            if (this.MeteoZeitzone > 0)
            {
                tzString += "+" + Math.Abs(this.MeteoZeitzone);
            }
            if (this.MeteoZeitzone < 0)
            {
                tzString += "-" + Math.Abs(this.MeteoZeitzone);
            }
            return tzString;
        }
        public string MeteoGm { get; private set; }
        public string MeteoTm { get; private set; }
        public string MeteoZeitraum { get; private set; }

        public string GetMeteoFile
        {
            get { return this.mw_Filename.Value; }
        }

        public ValueForGui<string> GetMeteoValueForGui
        {
            get { return this.mw_Filename; }
        }

        public ValueForGui<double> VerlusteDurchSpektrumsAbweichung;

        public GeometricDataFromMeteo GeometricData { get; private set; }

        public void SetMeteoFile(string filename)
        {
            // A reload is skipped only when the name equals the stored temp path and a header was
            // already read. Passing the original path again therefore reloads.
            if ((this.mw_Filename.Value == filename) && (this.MeteoName != null))
                return;

            var settedFilename = applyWorkingDirectory(filename);
            this.mw_Filename.Value = settedFilename;

            if(File.Exists(settedFilename)) 
            { 
                var data = WbvFileReader.GetFileContent(settedFilename);
                this.MeteoName = data.Header.Name;
                this.MeteoLand = data.Header.Country;
                this.MeteoLat = data.Header.Lat;
                this.MeteoLon = data.Header.Lon;
                this.MeteoZeitzone = data.Header.TZone;
                // Gm is divided by 1000 and rounded to a whole number. For example, 1234567 shows
                // as "1235" followed by the unit symbol.
                this.MeteoGm = Math.Round(data.Header.Gm / 1000D, 0) + " " + QuareTix.Common.UnitConversion.Unit.KiloWattstundeProQM.Symbol;
                this.MeteoTm = Math.Round(data.Header.Tm, 1) + " " + QuareTix.Common.UnitConversion.Unit.Celsius.Symbol;
                // Years of 1900 or earlier, including the default year 1, show as empty, giving
                // for example "2001 - ".
                var von = (data.Header.ZeitraumVon.Year > 1900) ? data.Header.ZeitraumVon.Year.ToString() : "";
                var bis = (data.Header.ZeitraumBis.Year > 1900) ? data.Header.ZeitraumBis.Year.ToString() : "";
                this.MeteoZeitraum = von + " - " + bis;
                this.GeometricData = new GeometricDataFromMeteo(data.Header);


            }
        }


        private string applyWorkingDirectory(string fileName)
        {
            // Only the file name is kept, so files with the same name from different folders go to
            // the same temp path and overwrite each other.
            var friendlyPath = Path.Combine(ConfigInfo.TempDir, Path.GetFileName(fileName));
            if (!Directory.Exists(ConfigInfo.TempDir))
            {
                Directory.CreateDirectory(ConfigInfo.TempDir);
            }
            // When the given name already is the temp path, no copy is made.
            if (friendlyPath != fileName)
            {
                File.Copy(fileName, friendlyPath, true);
            }
            return friendlyPath;
        }
    }
}
