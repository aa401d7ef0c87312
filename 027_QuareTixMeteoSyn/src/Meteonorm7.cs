using System;
using System.IO;
using mnd_70;

namespace QuareTix.MeteoSyn
{
    /// <summary>
    /// Meteonorm-Engine
    /// </summary>
    internal class Meteonorm7 : IMeteonormRepository
    {
        #region Variablen...

        /// <summary>
        /// Order of Return Value of irradiation in DLL
        /// </summary>
        private const IrradiationUnit Mn7IrradiationUnit = IrradiationUnit.Wh_m2;
        /// <summary>
        /// Order of Return Value of temperature in DLL
        /// </summary>
        private const TemperatureUnit Mn7TemperatureUnit = TemperatureUnit.Celsius;

        /// <summary>
        /// Converts the caller's irradiation values into the unit the DLL expects, Wh/m², before
        /// they are written into the import table.
        /// </summary>
        private readonly IrradiationConverter _irradiationConverter;
        /// <summary>
        /// Meteonorm7 data location
        /// </summary>
        private readonly string _mndPath;
        /// <summary>
        /// Converts the caller's temperatures into the unit the DLL expects, Celsius, before they
        /// are written into the import table.
        /// </summary>
        private readonly TemperatureConverter _temperatureConverter;
        /// <summary>
        /// -999 means the altitude is left to the database. See SetLocationValues.
        /// </summary>
        private float _alt;
        /// <summary>
        /// Monthly import table handed to the DLL on every calculation. Row 0 holds irradiation and
        /// row 1 temperature; a cell holding -999 is not imported.
        /// </summary>
        private mnd_class1.impdata _import;
        /// <summary>
        /// When true, the next Calculate keeps the current _import. Calculate clears it again, so
        /// measured values apply to one run only.
        /// </summary>
        private bool _importSet = false;
        private float _latitude;
        private float _longitude;
        private string _wmoId;
        /// <summary>
        /// -999 means the time zone is left to the database. See SetLocationValues.
        /// </summary>
        private float _zone;
        #endregion

        #region public properties
        /// <summary>
        /// Datenquelle (nur aufgezeichnet)
        /// </summary>
        public string DSource
        {
            get
            {
                return "drec";
            }
        }

        /// <summary>
        /// Datenquelle (wenn verfügbar, interpoliert sonst aufgezeichnet)
        /// </summary>
        public string DSourceInterpoliert
        {
            get
            {
                return "drin";
            }
        }

        #endregion

        #region Konstruktor

        /// <summary>
        /// Constructor of Meteonorm7Engine
        /// </summary>
        /// <param name="mndPath">Path to Meteonorm database</param>
        /// <param name="irradiationConverter">Converter for the IrradationUnit</param>
        /// <param name="temperatureConverter">Converter for TAmbientts</param>
        /// <exception cref="FileNotFoundException">Meteonorm DB not found</exception>
        internal Meteonorm7(string mndPath, IrradiationConverter irradiationConverter, TemperatureConverter temperatureConverter)
        {
            if (irradiationConverter == null)
                irradiationConverter = new IrradiationConverter();

            if (temperatureConverter == null)
                temperatureConverter = new TemperatureConverter();

            if (string.IsNullOrEmpty(mndPath))
                throw new FileNotFoundException("Meteonorm Daten können nicht geladen werden.");

            // Exactly one trailing directory separator is kept, because the error message below and the DLL
            // call both use the path by plain concatenation. For example "D:\mn7\\" becomes
            // "D:\mn7\".
            mndPath = mndPath.TrimEnd(new[] { '\\', '/' }) + Path.DirectorySeparatorChar;

            // sala33.mnd is the location reference file. Without it the DLL reports error 7, so a
            // missing file is caught here at construction instead.
            if (!File.Exists(Path.Combine(mndPath, "sala33.mnd")))
                throw new FileNotFoundException(mndPath + @"sala33.mnd nicht gefunden.");

            _mndPath = mndPath;
            _irradiationConverter = irradiationConverter;
            _temperatureConverter = temperatureConverter;
            _importSet = false;
        }

        #endregion

        #region Berechnungsmethoden

        /// <summary>
        /// Zeitzone für Location bestimmen
        /// </summary>
        /// <param name="location">Ort</param>
        /// <returns>Zeitzone</returns>
        /// <exception cref="NotSupportedException"></exception>
        public double CalcTZone(Location location)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Engine für Zeitraum starten
        /// </summary>
        /// <param name="location">Ort</param>
        /// <returns>Meteo.hours to start calculation</returns>
        public mnd_class1.f8763_4s Calculate(Location location)
        {
            // Makes sure an import table exists before the first calculation.
            if (_import.Equals(null))
                ResetImport();

            // Must run before the import check, because it only fills the scalar fields and never
            // touches _import.
            SetLocationValues(location);
            //if not already set - reset (override) import values
            if (!_importSet)
                ResetImport();
            // The flag is cleared after the check, so the following call starts again from an all
            // -999 table unless a caller sets new values.
            _importSet = false;

            // Fixed arguments are passed here: the flag 1 and the "c:\" path. The year range is the
            // location's own, 2000 to 2005 when it has none.
            var res = mnd_module1.get_meteo_gardazo_h(_wmoId, @"c:\", _latitude, _longitude, _alt, _zone, 0, (short)(location.GStart != 0 ? location.GStart : 2000), (short)(location.GStart != 0 ? location.GEnd : 2005), _import,
                                               _mndPath, 1);
            return res;
        }

        /// <summary>
        /// Stündliche Klimawerte aus dem Meteonorm-Berechnungsvorgang holen
        /// </summary>
        /// <param name="location">Ort</param>
        /// <returns>Stündliche Klimawerte</returns>
        public MeteonormHours GetHourlyClimateData(Location location)
        {
            // Non-short-circuit |, so both sides are always evaluated. With no WMO id or no start
            // year, the site is computed from its coordinates and the caller's object gets its
            // WmoId set to null.
            if (string.IsNullOrEmpty(location.WmoId) | (location.GStart == 0))
                location.WmoId = null;
            else
                location = new Location { WmoId = location.WmoId, GStart = location.GStart, GEnd = location.GEnd };

            var result = new MeteonormHours();
            var minuteData = Calculate(location);
            result.SetMn7Hours(minuteData);
            return result;
        }

        /// <summary>
        /// Fake via Measured values to use Measured Data as Meteonorm Values (aerial/rain noch enthalten)
        /// </summary>
        /// <param name="loc">measured values</param>
        /// <returns>MeteonormHours</returns>
        public MeteonormHours GetHourlyClimateDataForMeasuredData(LocationWithMonthlyValues loc)
        {
            //create result
            var res = new MeteonormHours();
            // Starts from an all -999 table, so only the 12 irradiation and 12 temperature cells
            // overwrite database values.
            _import = CreateImport();

            // loc.G and loc.T must hold at least 12 monthly values, with index 0 being January.
            for (var i = 0; i < 12; i++)
            {
                _import.fd[0, i] = (float) _irradiationConverter.Convert(loc.G[i], loc.IrradiationUnit, Mn7IrradiationUnit);
                _import.fd[1, i] = (float)_temperatureConverter.Convert(loc.T[i], loc.TemperatureUnit, Mn7TemperatureUnit);
            }
            // Set just before Calculate, so Calculate keeps this table instead of resetting it.
            _importSet = true;
            var minuteData = Calculate(loc.location);
            res.SetMn7Hours(minuteData);
            return res;
        }

        /// <summary>
        /// Initialisiert stündliche Meteonorm-Werte (nicht unterstützt).
        /// </summary>
        /// <returns></returns>
        public MeteonormHours InitializeMeteonormHours()
        {
            throw new NotSupportedException();
        }
        #endregion

        /// <summary>
        /// Standard-Import mit allen Werten = -999
        /// </summary>
        /// <returns></returns>
        private static mnd_class1.impdata CreateImport()
        {
            var import = new mnd_class1.impdata();
            import.Initialize();
            // The bounds cover 11 parameter rows by 12 months, the same cells that ResetImport
            // fills.
            for (var i = 0; i <= 10; i++)
                for (var j = 0; j <= 11; j++)
                    import.fd[i, j] = -999;
            return import;
        }


        /// <summary>
        /// import löschen
        /// </summary>
        private void ResetImport()
        {
            _import = new mnd_class1.impdata();
            _import.Initialize();
            for (var i = 0; i < 11; i++)
                for (var j = 0; j < 12; j++)
                    _import.fd[i, j] = -999;
            // Marks the fresh table as current, so Calculate does not reset it a second time.
            _importSet = true;
        }

        /// <summary>
        /// Import aus einem Messwert füllen
        /// (zB wenn Daten aus einem Check/Customer Projekt (WBV-File) gemeinsam (rückwirkend) mit Meteonorm genutzt werden sollen)
        /// </summary>
        /// <param name="c">Measured values</param>
        private void SetImportValuesFromMeasuredValues(LocationWithMonthlyValues c)
        {
            // Clears every row first, so rows 4 to 10 stay at -999 and are not imported.
            ResetImport();
            for (var i = 0; i < 12; i++)
            {
                _import.fd[(0), i] = (float) _irradiationConverter.Convert(c.G[i], c.IrradiationUnit, Mn7IrradiationUnit);
                _import.fd[(1), i] = (float) _temperatureConverter.Convert(c.T[i], c.TemperatureUnit, Mn7TemperatureUnit);
                // F and H are copied without unit conversion and must already be in the DLL's
                // units.
                _import.fd[(2), i] = (float) c.F[i];
                _import.fd[(3), i] = (float) c.H[i];
            }
        }

        /// <summary>
        /// Inhalt von Props nach _varname zu übertragen
        /// </summary>
        /// <param name="c">Ort</param>
        private void SetLocationValues(Location c)
        {
            _latitude = (float) c.Lat;
            _longitude = (float) c.Lon;
            // A value of 0 or below means unknown and is sent as -999. This also means sites at or
            // below sea level are never passed with their own altitude.
            _alt = c.Alt > 0 ? (float) c.Alt : -999f;
            _wmoId = !string.IsNullOrEmpty(c.WmoId) ? c.WmoId : null;
            // 0 is read as unset, so a UTC site falls back to the database zone. Values of -13 or
            // below are rejected. Signs are inverted, for example CET is -1.
            _zone = (c.TZone > (-13)) & (c.TZone != 0) ? (float) c.TZone : -999f;
        }
    }
}
