using System.Configuration;
using System.Drawing;

namespace QuareTix.MeteoSynModul.Properties
{
    /// <summary>
    /// Settings of the program (MeteoSyn.exe.config): the addresses of the map page and the geo web services, and the colours.
    /// </summary>
    internal sealed class Settings : ApplicationSettingsBase
    {
        private static readonly Settings defaultInstance = (Settings)Synchronized(new Settings());

        public static Settings Default
        {
            get { return defaultInstance; }
        }

        /// <summary>Base address of the map pages; the language and the page follow ("de/", "de/new/").</summary>
        [ApplicationScopedSetting]
        [DefaultSettingValue("http://maps.example/map/")]
        public string MapUrl
        {
            get { return (string)this["MapUrl"]; }
        }

        /// <summary>Base address of the geo web services (postal codes, cities, altitude, time zone, country).</summary>
        [ApplicationScopedSetting]
        [DefaultSettingValue("http://maps.geodata.example/geoservices")]
        public string GeoServices
        {
            get { return (string)this["GeoServices"]; }
        }

        [ApplicationScopedSetting]
        [DefaultSettingValue("White")]
        public Color BackColor
        {
            get { return (Color)this["BackColor"]; }
        }

        [ApplicationScopedSetting]
        [DefaultSettingValue("224, 224, 224")]
        public Color LightGrey
        {
            get { return (Color)this["LightGrey"]; }
        }

        [ApplicationScopedSetting]
        [DefaultSettingValue("0, 51, 102")]
        public Color DarkBlue
        {
            get { return (Color)this["DarkBlue"]; }
        }

        [ApplicationScopedSetting]
        [DefaultSettingValue("153, 204, 255")]
        public Color SelectionBlue
        {
            get { return (Color)this["SelectionBlue"]; }
        }

        [ApplicationScopedSetting]
        [DefaultSettingValue("220, 235, 250")]
        public Color LightBlue
        {
            get { return (Color)this["LightBlue"]; }
        }

        [ApplicationScopedSetting]
        [DefaultSettingValue("102, 153, 204")]
        public Color MiddleBlue
        {
            get { return (Color)this["MiddleBlue"]; }
        }

        [ApplicationScopedSetting]
        [DefaultSettingValue("0, 102, 204")]
        public Color ProgressbarColor
        {
            get { return (Color)this["ProgressbarColor"]; }
        }
    }
}
