using System;
using System.Globalization;

namespace QuareTix.PV.ViewModels
{
    /// <summary>
    /// Version of the product database (its DBVersion row) for display.
    /// </summary>
    public class DbVersionViewModel
    {
        public int Version { get; set; }

        public int MinorVersion { get; set; }

        public DateTime UpdatedAt { get; set; }

        /// <summary>"Version.MinorVersion", e.g. "3.5".</summary>
        public string VersionString
        {
            get { return string.Format(CultureInfo.InvariantCulture, "{0}.{1}", Version, MinorVersion); }
        }
    }
}
