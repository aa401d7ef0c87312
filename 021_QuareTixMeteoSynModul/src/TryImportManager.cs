/*
 * Runs the TRY import in the same order as the Meteonorm manager. It converts the file, completes
 * country and time zone, tags the source as TRY and writes a temporary WBV with its means. It
 * rejects existing target files or locations, then copies the WBV into the meteo folder and saves
 * the location. Failures set Message and raise a splash message. Nothing is caught here, so
 * converter exceptions reach the caller.
 */
using System;
using QuareTix.MeteoSynModul.Infrastructure;

namespace QuareTix.MeteoSynModul
{
    public class TryImportManager : IImportManager
    {
        private readonly IClimaConverter _fileConverter;
        private readonly ILocationImporter _importer;

        public TryImportManager(IClimaConverter converter, ILocationImporter importer)
        {
            _importer = importer;
            _fileConverter = converter;
        }

        /// <summary>
        /// Each get returns a new TryFileConverter, separate from the injected converter that
        /// Convert uses.
        /// </summary>
        public IClimaConverter ClimaConverter
        {
            get
            {
                return new TryFileConverter();
            }
        }

        public string DisplayText
        {
            get
            {
                return "TRY Dateien, stündlich";
            }
        }

        public string ExtensionFilter
        {
            get
            {
                return "TRY (*.dat)|*.dat";
            }
        }

        public string Message { get; set; }

        public bool Convert(string file)
        {

            if (!_fileConverter.ConvertFile(file))
            {
                return FalseAndReport(Messages.FormatFehler);
            }

            // Only the first converted location is imported. Its location field is passed by ref,
            // so the completed fields and the means stay on this entry.
            var location = _fileConverter.ConvertedLocations[0];

            if (!_importer.CompleteLocation(ref location.location))
            {
                return FalseAndReport(Messages.FehlendeInformation);
            }

            location.location.DSource = "TRY";
            // create temp wbv and calc Tm and Gm
            if (!_importer.CreateWBV(ref location.location, _fileConverter.Hours))
            {
                return FalseAndReport(Messages.FileKonnteNichtErzeugtWerden);
            }

            if (_importer.FileIsInMeteoFolder(_importer.Wbv))
            {
                return FalseAndReport(string.Format(Messages.FileIstSchonImOrdner, _importer.Wbv));
            }

            if (_importer.LocationIsInDatabase(location.location))
            {
                return FalseAndReport(string.Format(Messages.FileIstSchonInDerDatenbank, location.location.Name));
            }

            if (!_importer.ImportLocation(_importer.Wbv, location.location))
            {
                return FalseAndReport(Messages.FehlerBeimImport);
            }

            SendMessage(Messages.FileIstImportiert);
            
            return true;
        }

        /// <summary>
        /// Imports the source file as it is, without completing the location or writing a WBV.
        /// </summary>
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
        /// Unlike the versions in the other managers, this one also stores the text in Message.
        /// </summary>
        private bool FalseAndReport(string msg)
        {
            Message = msg;
            SendMessage(msg);
            return false;
        }

        /// <summary>
        /// Raising the event is followed by a 200 ms pause of the calling thread.
        /// </summary>
        private void SendMessage(string msg)
        {
            // sending away message quickly
            DomainEvents.Raise(new SplashMessage {Message = msg});
            System.Threading.Thread.Sleep(200);
        }

    }
}
