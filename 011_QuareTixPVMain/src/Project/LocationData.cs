using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.Project
{
    /// <summary>
    /// The site of the plant as the project check sees it (OnGridUeberpruefung): a ZIP code may hold
    /// letters, digits, blanks and hyphens only.
    /// </summary>
    public class LocationData
    {
        private readonly Adresse site;

        public LocationData(Adresse site)
        {
            this.site = site;
        }

        public IEnumerable<Error> CheckForErrors()
        {
            string zip = site.ZIPCode.Value ?? string.Empty;
            if (zip.Any(c => !char.IsLetterOrDigit(c) && c != ' ' && c != '-'))
            {
                yield return new Error(Resources.RS_DerEingegebeneZipCodeIstFalsch, ErrorType.Warning);
            }
        }
    }
}
