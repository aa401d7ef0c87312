/*
 * Reads and writes the WBV folder in the alsavex configuration ini file. Both key constants are
 * "MeteoSyn", so IniKey gives the same section whether WithInterPolation is on or off.
 */
using QuareTix.Common.Helper;
using QuareTix.MeteoSynModul.Infrastructure;

namespace QuareTix.MeteoSynModul
{
    /// <summary>
    /// Hat alle Konfiguration für die MeteoSyn.
    /// </summary>
    public class ConfigObj
    {
        public const string IniKeyMeteo1 = "MeteoSyn";
        public const string IniKeyMeteo2 = "MeteoSyn";

        public string IniKey { get { if (WithInterPolation) return IniKeyMeteo2; return IniKeyMeteo1; } }

        public string MeteoPath { get; set; }

        public bool WithInterPolation { get; set; }

        public string GetWbvPath()
        {
            string alsavex = ConfigurationHelper.GetAlsavexConfigPath();
            var iniHelper = new IniFileHelper(alsavex);
            // Reads the "WBV" key from the section named by IniKey.
            string path = iniHelper.ReadValue(IniKey, "WBV");

            // If the stored folder does not exist, the system temp folder is returned instead;
            // this value is not written back.
            if (!System.IO.Directory.Exists(path)) path = System.IO.Path.GetTempPath();
            return path;
        }

        public void SetWbvPath(string selectedPath)
        {
            string alsavex = ConfigurationHelper.GetAlsavexConfigPath();
            var iniHelper = new IniFileHelper(alsavex);
            // Writes the given path unchecked to the same section and key that GetWbvPath reads.
            iniHelper.IniWriteValue(IniKey, "WBV", selectedPath);
        }
    }
}
