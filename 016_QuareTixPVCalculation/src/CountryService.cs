using QuareTix.PV.Contracts.Model;
using QuareTix.PV.IoC;
using QuareTix.PV.ViewModels;
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;

namespace QuareTix.PV.Calculation
{
    /// <summary>
    /// Returns the translated Country Names from a textfile or the english one from the Database
    /// If no entry for a country is found in the textfile, the one from the database is used.
    /// </summary>
    public class CountryService
    {
        string fileName; 

        Dictionary<string, string> countryDict = new Dictionary<string, string>();

        public CountryService(string translatedCountryFileName)
        {
            fileName = translatedCountryFileName;

            fillCountryDictionary();
        }

        /// <summary>
        /// Parses the Country Translation File
        /// </summary>
        private void fillCountryDictionary()
        {
            try
            {
                // A missing file is not an error; the dictionary stays empty and no names are
                // translated.
                if (!File.Exists(fileName))
                    return;

                // Each line must start with a three-character ISO code and contain '='; the text
                // after the first '=' up to any second '=' becomes the name. A malformed line or a
                // repeated code throws, the catch discards the whole file and every country keeps
                // its database name.
                countryDict = File.ReadAllLines(fileName).ToDictionary(a => a.Substring(0, 3), a => a.Split('=')[1]);
            }
            catch (Exception)
            {
            }
        }

        public Dictionary<Guid, DbCountryViewModel> GetAll()
        {
            using (var db = IoCFactory.Resolve<PvDbContext>())
            {
                //Fetch all Countries from the Database
                var q = db.CountrySet
                        .Select(a => new DbCountryViewModel
                        {
                            Id = a.ID,
                            Name = a.Name,
                            Iso3 = a.IsoCode
                        }).ToList();

                //Replace names with entries in the translated File
                foreach (var country in q)
                {
                    // Lookup is case-sensitive, so the file's codes must match the database
                    // IsoCode exactly. NameTranslated stays unset for countries without an entry.
                    if (countryDict.ContainsKey(country.Iso3))
                    {
                        country.NameTranslated = countryDict[country.Iso3];
                    }
                }

                // Keyed by country ID; a duplicate ID in CountrySet would throw here.
                return q.ToDictionary(a => a.Id, a => a);
            }
        }
    }
}
