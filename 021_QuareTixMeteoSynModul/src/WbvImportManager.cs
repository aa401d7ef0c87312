/*
 * Imports existing WBV files. Convert reads the location from the file header and rejects the file
 * when its name already exists in the meteo folder or the location is already in the database.
 * Otherwise it copies the file and saves the location. Failures are logged and every outcome is
 * stored in Message. ConvertFile runs the two checks in the opposite order and reports failures as
 * splash messages instead of through Message.
 */
using System;
using QuareTix.MeteoSynModul.Infrastructure;
using QuareTix.MeteoSynModul.Properties;
using log4net;

namespace QuareTix.MeteoSynModul
{
    public class WbvImportManager : IImportManager
    {
        private readonly IClimaConverter _converter;
        private readonly ILocationImporter _importer;
        public static ILog Log = LogManager.GetLogger(typeof (WbvImportManager));

        public WbvImportManager(IClimaConverter converter, ILocationImporter importer)
        {
            _importer = importer;
            _converter = converter;
        }

        /// <summary>
        /// Unlike the other managers, this returns the injected converter itself.
        /// </summary>
        public IClimaConverter ClimaConverter
        {
            get { return _converter; }
        }

        public string DisplayText
        {
            get { return Resources.WbvImportManager_DisplayText_WBV___Dateien; }
        }

        public string ExtensionFilter
        {
            get { return "WBV (*.wbv)|*.wbv"; }
        }

        public string Message { get; set; }

        public bool Convert(string file)
        {
            if (!_converter.ConvertFile(file))
            {
                Log.Debug(_converter.ConvertMessage);
                Message = _converter.ConvertMessage;
                return false;
            }

            var location = _converter.ConvertedLocations[0].location;

            // The source file itself is checked, since no temporary WBV is written for this
            // format.
            if (_importer.FileIsInMeteoFolder(file))
            {
                Log.Debug(Messages.FileExistiertSchon);
                Message = Messages.FileExistiertSchon;
                return false;
            }

            if (_importer.LocationIsInDatabase(location))
            {
                Log.Debug(Messages.FileIstSchonInDerDatenbank);
                Message = Messages.FileIstSchonInDerDatenbank;
                return false;
            }

            if (!_importer.ImportLocation(file, location))
            {
                Log.Debug(Messages.FehlerBeimImport);
                Message = Messages.FehlerBeimImport;
                return false;
            }
            else
            {
                Message = Messages.FileIstImportiert;
                
            }

            return true;
        }

        public bool ConvertFile(string file)
        {
            if (!_converter.ConvertFile(file))
            {
                return false;
            }
            var loc = _converter.ConvertedLocations[0].location;
            if (_importer.LocationIsInDatabase(loc))
            {
                return FalseAndReport(String.Format(Messages.FileIstSchonInDerDatenbank));
            }

            if (_importer.FileIsInMeteoFolder(file))
            {
                return FalseAndReport(String.Format(Messages.FileIstSchonImOrdner, file));
            }

            // Returns the import result directly, with no message on failure.
            return _importer.ImportLocation(file, loc);
        }

        private bool FalseAndReport(string msg)
        {
            Log.Debug(msg);
            SendMessage(msg);
            return false;
        }

        /// <summary>
        /// Blocks the calling thread for 200 ms after raising the event.
        /// </summary>
        private void SendMessage(string msg)
        {
            // sending away message quickly
            DomainEvents.Raise(new SplashMessage {Message = msg});
            System.Threading.Thread.Sleep(200);
        }
    }
}
