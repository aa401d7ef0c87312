/*
 * Carries one country record as an identifier, a name, a translated name and an ISO 3 code, all in
 * plain get/set properties with no checks.
 */
using System;

namespace QuareTix.PV.ViewModels
{

    public class DbCountryViewModel
    {
        private Guid _Id;
        private string _Name;
        private string _NameTranslated;
        private string _Iso3;

        public Guid Id
        {
            get { return _Id; }
            set { _Id = value; }
        }

        public string Name
        {
            get { return _Name; }
            set { _Name = value; }
        }

        /// <summary>
        /// Stored apart from Name, and nothing here derives one from the other.
        /// </summary>
        public string NameTranslated
        {
            get { return _NameTranslated; }
            set { _NameTranslated = value; }
        }

        public string Iso3
        {
            get { return _Iso3; }
            set { _Iso3 = value; }
        }
    }
}
