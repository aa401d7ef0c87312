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

        public MeteoSynApi()
        {
            var alsavexConfigPath = ConfigurationHelper.GetAlsavexConfigPath();
            _iniFile = new IniFileHelper(alsavexConfigPath);
        }

        public string GetSelectedCountry()
        {
            // Falls back to "DEU" when no country has been stored.
            return _iniFile.ReadValue(Meteosynmodul, Country, "DEU");
        }

        public string GetSelectedLocation()
        {
            return _iniFile.ReadValue(Meteosynmodul, Selectedlocation);
        }

        public void SetLastSelectionFalse()
        {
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

        /// <summary>
        /// Stores both file and country together, so the saved location and country stay
        /// consistent; null is ignored.
        /// </summary>
        public void WriteSelectedLocation(Location location)
        {
            if (location != null)
            {
                _iniFile.IniWriteValue(Meteosynmodul, Selectedlocation, location.FileName);
                _iniFile.IniWriteValue(Meteosynmodul, Country, location.Country);
            }
        }
    }
}
