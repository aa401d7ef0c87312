/*
 * Imports DWD climate files. The converter yields locations with monthly values; for each one, the
 * importer calls Meteonorm for hourly data, writes a WBV file, rejects duplicates and imports it.
 * The first failing step ends the whole run and returns false. Each step is reported as a
 * SplashMessage event followed by a 200 ms pause.
 */
using System;
using System.Threading;
using QuareTix.MeteoSynModul.Infrastructure;
using QuareTix.MeteoSynModul.Properties;

namespace QuareTix.MeteoSynModul
{
    public class DwdImportManager : IImportManager
    {
        private readonly IClimaConverter _fileConverter;
        private readonly IGeoWebServices _geoservice;
        private readonly ILocationImporter _importer;

        public DwdImportManager(IClimaConverter converter,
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
            // Returns a new DwdConverter on every call; it is not the converter passed to the
            // constructor.
            get { return new DwdConverter(); }
        }

        public string DisplayText
        {
            get { return Resources.DWD_Dateien; }
        }

        public string ExtensionFilter
        {
            get { return "DWD (*.xlm)|*.xlm"; }
        }

        public string Message { get; set; }

        public void CompleteLocation(ref Location loc)
        {
            // Only the state is taken from the geo service's subdivision; the other fields are
            // left unchanged.
            GeoSubDivision sd = _geoservice.GetCountrySubDivision(loc);
            loc.State = sd.State;
        }

        public bool Convert(string file)
        {
            // The converter's own message is passed on, so a format or file error reaches the
            // splash display.
            if (!_fileConverter.ConvertFile(file)) return FalseAndReport(_fileConverter.ConvertMessage);
            SendMessage(string.Format(Resources.File_eingelesen, System.IO.Path.GetFileName(file)));

            foreach (LocationWithMonthlyValues set in _fileConverter.ConvertedLocations)
            {
                if (!_importer.CallMeteonorm(set)) return FalseAndReport(Resources.Meteonormaufruf_gescheitert);
                // Uses the hourly rows that CallMeteonorm has just stored in _importer.Hours, so
                // these two calls must stay in this order.
                if (!_importer.CreateWBV(ref set.location, _importer.Hours)) return FalseAndReport(Resources.Wbv_File_konnte_nicht_erzeugt_werden);

                // After a WBV file has been created, both failure paths delete it before
                // returning.
                if (_importer.LocationIsInDatabase(set.location)) { DeleteWbv(); return FalseAndReport(string.Format(Resources.Standort_0_ist_schon_in_der_Datenbank, set.location.Name)); }
                if (!_importer.ImportLocation(_importer.Wbv, set.location)) { DeleteWbv(); return FalseAndReport(Resources.Datenimport_ist_gescheitert); }
                string msg = GetImportMessage(set.location);

                SendMessage(msg);

                // The WBV file is also removed after a successful import, so the next location
                // starts without it.
                if (System.IO.File.Exists(_importer.Wbv)) System.IO.File.Delete(_importer.Wbv);
            }
            return true;
        }

        #endregion IImportManager Members

        private void DeleteWbv()
        {
            if (System.IO.File.Exists(_importer.Wbv)) System.IO.File.Delete(_importer.Wbv);
        }

        private bool FalseAndReport(string msg)
        {
            SendMessage(msg);
            return false;
        }

        private string GetImportMessage(Location location)
        {
            // A period is shown as a range, for example 1981 to 2010. A single year above 1899,
            // such as GStart = GEnd = 2010, is shown as one year. Anything else is shown as the
            // name only.
            if (location.GStart < location.GEnd)
            {
                return string.Format(Resources._0_1_2_importiert, location.Name, location.GStart, location.GEnd);
            }

            if (location.GEnd > 1899)
            {
                return string.Format(Resources._0_1_importiert, location.Name, location.GEnd);
            }

            return string.Format(Resources._0_importiert, location.Name);
        }

        private void SendMessage(string msg)
        {
            DomainEvents.Raise(new SplashMessage { Message = msg });
            // The pause blocks the calling thread for each message.
            Thread.Sleep(200);
        }
    }
}
