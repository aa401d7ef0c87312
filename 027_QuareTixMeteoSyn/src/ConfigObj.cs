using QuareTix.Common.Helper;

namespace QuareTix.MeteoSyn
{
    /// <summary>
    /// Configuration of the climate library: the folder of the generated climate files.
    /// </summary>
    public class ConfigObj
    {
        public const string IniKey = "MeteoSyn";

        /// <summary>
        /// The WBV folder from the INI file; a missing or non-existent folder falls back to the temp folder.
        /// </summary>
        public string GetWbvPath()
        {
            var iniHelper = new IniFileHelper(ConfigurationHelper.GetAlsavexConfigPath());
            string path = iniHelper.ReadValue(IniKey, "WBV");
            if (!System.IO.Directory.Exists(path)) path = System.IO.Path.GetTempPath();
            return path;
        }
    }
}
