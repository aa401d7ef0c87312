/*
 * Persists the module's selection in two INI files. A configuration file located through
 * ConfigurationHelper holds the chosen country, the location's file name and a last-selection flag
 * under section "MeteoSyn". A profile file under the common application data folder receives the
 * chosen climate file and the path of the entry assembly for the main program. Reading the country
 * yields "DEU" when no value is stored.
 */
using QuareTix.Common.Helper;
using QuareTix.Common;

namespace QuareTix.MeteoSynModul
{
    public class MeteoSynApi : IMeteoSynApi
    {
        private const string Country = "Country";
        private const string LastSelectionOk = "LastSelectionOk";
        private const string Meteosynmodul = "MeteoSyn";
        private const string Selectedlocation = "SelectedLocation";
        private readonly IniFileHelper _iniFile;
        private readonly IniFileHelper _mainProgramProfile;

        /// <summary>
        /// Section of the main program's profile file (Meteo/MeteoSynWrapper.cs of the main program) for this program:
        /// PATH = the program to start, ALP_NAME = the climate file chosen last.
        /// </summary>
        private const string MainProgramSection = "MeteoSyn.wbv";

        public MeteoSynApi()
        {
            var alsavexConfigPath = ConfigurationHelper.GetAlsavexConfigPath();
            _iniFile = new IniFileHelper(alsavexConfigPath);
            // The profile file is the common application data folder joined with MeteoSyn\DB.
            _mainProgramProfile = new IniFileHelper(System.IO.Path.Combine(
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "MeteoSyn\\DB"));
        }

        public string GetSelectedCountry()
        {
            // "DEU" is the default passed to ReadValue for when the key has no stored value.
            return _iniFile.ReadValue(Meteosynmodul, Country, "DEU");
        }

        public string GetSelectedLocation()
        {
            return _iniFile.ReadValue(Meteosynmodul, Selectedlocation);
        }

        public void SetLastSelectionFalse()
        {
            // The flag is stored as the text "false" or "true", not as a number.
            _iniFile.IniWriteValue(Meteosynmodul, LastSelectionOk, "false");
        }

        public void SetLastSelectionOk()
        {
            _iniFile.IniWriteValue(Meteosynmodul, LastSelectionOk, "true");
        }

        public void SetSelectedCountry(Location location)
        {
            _iniFile.IniWriteValue(Meteosynmodul, Country, location.Country);
        }

        public void WriteSelectedLocation(Location location)
        {
            // A null location writes nothing, so both files keep their previous values.
            if (location != null)
            {
                _iniFile.IniWriteValue(Meteosynmodul, Selectedlocation, location.FileName);
                _iniFile.IniWriteValue(Meteosynmodul, Country, location.Country);
                _mainProgramProfile.IniWriteValue(MainProgramSection, "ALP_NAME", location.FileName);
                // When there is no entry assembly, GetEntryAssembly returns null and an empty PATH
                // is written.
                _mainProgramProfile.IniWriteValue(MainProgramSection, "PATH", System.Reflection.Assembly.GetEntryAssembly()?.Location ?? string.Empty);
            }
        }
    }
}
