/*
 * Imports a SolarGIS hourly file as one location. Convert parses the file, lets the importer fill
 * in missing location data and tags the source as SolarGIS. It then writes a WBV file from the
 * converter's hourly rows, refuses an existing file or location, imports, and reports each outcome
 * as a splash message. ConvertFile is a path without messages: it takes country and time zone from
 * the geo service and raises CountryIsUpdated after a successful import.
 */
using System;
using System.Threading;
using QuareTix.MeteoSynModul.Properties;


namespace QuareTix.MeteoSynModul
{
    public class SolarGisHourlyImportManager : IImportManager
    {
        private readonly IClimaConverter _fileConverter;
        private readonly IGeoWebServices _geoservice;
        private readonly ILocationImporter _importer;

        public SolarGisHourlyImportManager(IClimaConverter converter,
                                           ILocationImporter importer,
                                           IGeoWebServices geoservice)
        {
            _importer = importer;
            _geoservice = geoservice;
            _fileConverter = converter;
        }

        #region IImportManager Members

        public IClimaConverter ClimaConverter
        {
            // Returns a new converter on every call, separate from the one injected in the
            // constructor.
            get { return new SolarGisHourlyFileConverter(); }
        }

        public string DisplayText
        {
            get { return Resources.SolarGisHourlyImportManager_DisplayText_SolarGis___Dateien; }
        }

        public string ExtensionFilter
        {
            get { return "SolarGIS Hourly (*.csv)|*.csv"; }
        }

        public string Message { get; set; }

        public bool Convert(string file)
        {
            if (!_fileConverter.ConvertFile(file)) return FalseAndReport(Resources.Konvertieren_fehlgeschlagen_Formatfehler_);

            // A successful conversion adds exactly one location, so only index 0 is read.
            var set = _fileConverter.ConvertedLocations[0];
            if (!_importer.CompleteLocation(ref set.location)) return FalseAndReport(Resources.Fehlende_Informationen_konnten_nicht_ermittelt_werden);

            set.location.DSource = "SolarGIS";
            // The hourly rows come from the converter, which has filled Hours during ConvertFile.
            if (!_importer.CreateWBV(ref set.location, _fileConverter.Hours)) return FalseAndReport(Resources.Wbv_File_konnte_nicht_erzeugt_werden);

            // Both duplicate checks run after CreateWBV, using the path the importer exposes in
            // Wbv.
            if (_importer.FileIsInMeteoFolder(_importer.Wbv)) return FalseAndReport(String.Format(Resources.File__0__ist_schon_im_Zielordner, _importer.Wbv));
            if (_importer.LocationIsInDatabase(set.location)) return FalseAndReport(String.Format(Resources._0__ist_schon_in_der_Datenbank, set.location.Name));
            if (!_importer.ImportLocation(_importer.Wbv, set.location)) return FalseAndReport(Resources.WbvLocationModel_ImportWbv_import_failed);

            SendMessage(String.Format(Resources._0_importiert, set.location.Name));
            return true;
        }

        #endregion IImportManager Members

        public bool ConvertFile(string file)
        {
            if (!_fileConverter.ConvertFile(file)) return false;

            Location loc = _fileConverter.ConvertedLocations[0].location;
            // Overwrites any country and time zone read from the file with the geo service's
            // answers.
            loc.Country = _geoservice.GetCountryCode(loc);
            loc.TZone = _geoservice.GetTimeZone(loc);

            // Here the database check comes before the WBV file is written, and any failure
            // returns false without a message.
            if (_importer.LocationIsInDatabase(loc)) return false;
            if (!_importer.CreateWBV(ref loc, _fileConverter.Hours)) return false;
            if (!_importer.ImportLocation(_importer.Wbv, loc)) return false;

            DomainEvents.Raise(new CountryIsUpdated { CountryCode = loc.Country });
            return true;
        }

        private bool FalseAndReport(string msg)
        {
            SendMessage(msg);
            return false;
        }

        private void SendMessage(string msg)
        {
            DomainEvents.Raise(new SplashMessage { Message = msg });
            // The pause blocks the calling thread so each message stays visible.
            Thread.Sleep(200);
        }
    }
}
