using System;
using PetaPoco;

namespace QuareTix.MeteoSyn
    {
    /// <summary>
    /// One country with its two WMO codes and its name in seven languages, or with the name and code
    /// that CountriesWithWeatherFilesQuery selects.
    /// </summary>
    public class Country
        {
        public Guid ID { get; set; }
        public string wmo2 { get; set; }
        public string wmo3 { get; set; }
        public string deu { get; set; }
        public string eng { get; set; }
        public string fra { get; set; }
        public string ita { get; set; }
        public string esp { get; set; }
        public string pol { get; set; }
        public string rus { get; set; }
        /// <summary>Name in the chosen language and country code, as CountriesWithWeatherFilesQuery selects them.</summary>
        public string Name { get; set; }
        public string Description { get; set; }


        /// <summary>
        /// Always shows the English name, whatever language was used for sorting.
        /// </summary>
        public override string ToString()
            {
            return eng;
            }
        }
    }
