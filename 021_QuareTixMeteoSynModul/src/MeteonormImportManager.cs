/*
 * Runs the Meteonorm import for the user interface. Convert parses the file, completes country and
 * time zone, tags the source as Meteonorm and writes a temporary WBV. It rejects the import when
 * the target file or the location already exists, and otherwise copies the WBV into the meteo
 * folder and saves the location. Each failed step, and any exception, is logged and announced as a
 * splash message before false is returned. ConvertFile is a shorter path that imports the source
 * file itself, without completing the location or writing a WBV.
 */
using System;
using QuareTix.MeteoSynModul.Infrastructure;
using QuareTix.MeteoSynModul.Properties;
using log4net;

namespace QuareTix.MeteoSynModul
{
    public class MeteonormImportManager : IImportManager
    {
        private readonly IClimaConverter _fileConverter;
        private readonly ILocationImporter _importer;
        public static ILog Log = LogManager.GetLogger(typeof (MeteonormImportManager));

        public MeteonormImportManager(IClimaConverter converter, ILocationImporter importer)
        {
            _importer = importer;
            _fileConverter = converter;
        }

        /// <summary>
        /// Returns a new MeteonormFileConverter on every get. This is not the converter passed to
        /// the constructor, which is the one Convert and ConvertFile use.
        /// </summary>
        public IClimaConverter ClimaConverter
        {
            get { return new MeteonormFileConverter(); }
        }

        public string DisplayText
        {
            get { return Resources.MeteonormImportManager_DisplayText_Meteonorm___Dateien; }
        }

        public string ExtensionFilter
        {
            get { return "Meteonorm (*.dat)|*.dat"; }
        }

        public string Message { get; set; }

        public bool Convert(string file)
        {
            try
            {
                if (!_fileConverter.ConvertFile(file))
                {
                    return FalseAndReport(Resources.Konvertieren_fehlgeschlagen_Formatfehler_);
                }
                // Only the first converted location is used. Its location field is passed by ref,
                // so the completed fields and the means from CreateWBV end up on this same entry.
                var tmpLocData = _fileConverter.ConvertedLocations[0];
                if (!_importer.CompleteLocation(ref tmpLocData.location))
                {
                    return FalseAndReport(Resources.Fehlende_Informationen_konnten_nicht_ermittelt_werden);
                }

                tmpLocData.location.DSource = "Meteonorm";

                if (!_importer.CreateWBV(ref tmpLocData.location, _fileConverter.Hours))
                {
                    return FalseAndReport(Resources.Wbv_File_konnte_nicht_erzeugt_werden);
                }

                // Checks the temp WBV's file name against the meteo folder, since ImportLocation
                // would copy it there.
                if (_importer.FileIsInMeteoFolder(_importer.Wbv))
                {
                    return FalseAndReport(String.Format(Resources.File__0__ist_schon_im_Zielordner, _importer.Wbv));
                }

                if (_importer.LocationIsInDatabase(tmpLocData.location))
                {
                    return FalseAndReport(String.Format(Resources._0__ist_schon_in_der_Datenbank,
                                                tmpLocData.location.Name));
                }

                if (!_importer.ImportLocation(_importer.Wbv, tmpLocData.location))
                {
                    return FalseAndReport(Resources.WbvLocationModel_ImportWbv_import_failed);
                }

                SendMessage(String.Format(Resources._0_importiert, tmpLocData.location.Name));
                return true;
            }
            catch (Exception ex)
            {
                Log.Debug("error in convert", ex);
                return FalseAndReport(ex.Message);
            }
        }

        public bool ConvertFile(string file)
        {
            if (!_fileConverter.ConvertFile(file))
            {
                return false;
            }

            var loc = _fileConverter.ConvertedLocations[0].location;
            if (_importer.LocationIsInDatabase(loc))
            {
                return false;
            }

            if (!_importer.ImportLocation(file, loc))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Message is not set here; callers learn the reason only from the log and the splash
        /// message.
        /// </summary>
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
