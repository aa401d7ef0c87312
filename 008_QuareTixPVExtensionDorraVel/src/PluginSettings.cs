using System.Configuration;

namespace QuareTix.PV.Extension.DorraVel
{
    /// <summary>
    /// Settings of the plug-in. The host's configuration does not know them, so they are read from
    /// the plug-in's own config file next to its DLL (QuareTix.PV.Extension.DorraVel.dll.config).
    /// </summary>
    internal static class PluginSettings
    {
        /// <summary>Address of the CRM web service that GetCostumer calls.</summary>
        public static string CrmServiceAddress
        {
            get { return Read("CrmServiceAddress", @"http://crm-service.example/SecurityServices/ieQWebService/ieQSolarPVWebservice.asmx"); }
        }

        private static string Read(string key, string defaultValue)
        {
            var config = ConfigurationManager.OpenExeConfiguration(typeof(PluginSettings).Assembly.Location);
            var setting = config.AppSettings.Settings[key];
            return setting != null ? setting.Value : defaultValue;
        }
    }
}
