/*
 * Holds one country record: an ID, the wmo2 and wmo3 strings, and names in several languages, with
 * eng as its text form.
 */
using System;

namespace QuareTix.MeteoSynModul
{
    public class Country
    {
        public Guid ID { get; set;}
        public string wmo2 { get; set; }
        public string wmo3 { get; set; }
        public string deu { get; set; }
        public string eng { get; set; }
        public string fra { get; set; }
        public string ita { get; set; }
        public string esp { get; set; }
        public string pol { get; set; }
        public string rus { get; set; }

        /// <summary>
        /// Returns eng unchanged, so a null eng gives a null string.
        /// </summary>
        public override string ToString()
        {
            return eng;
        }
    }
}
