using System.Configuration;

namespace QuareTix.MeteoSynModul
{
    /// <summary>
    /// Settings of the user that outlive a run: the tab opened last ("map" or "list").
    /// </summary>
    public class UserSettings : ApplicationSettingsBase
    {
        [UserScopedSetting]
        [DefaultSettingValue("map")]
        public string LastSelectedTab
        {
            get { return (string)this["LastSelectedTab"]; }
            set { this["LastSelectedTab"] = value; }
        }
    }
}
