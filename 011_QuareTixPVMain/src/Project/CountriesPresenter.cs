namespace QuareTix.PV.Main.Project
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Windows.Forms;
    using QuareTix.PV.Main.DB;
    using QuareTix.PV.Main.Properties;
    using QuareTix.PV.Contracts;
    using QuareTix.PV.Serialization;

    /// <summary>
    /// Presenter providing the country list.
    /// </summary>
    public class CountriesPresenter
    {
        /// <summary>
        /// Field for <see cref="Countries"/> property.
        /// </summary>
        private List<ICountry> _Countries;

        /// <summary>
        /// Initializes a new instance of the <see cref="CountriesPresenter"/> class.
        /// </summary>
        public CountriesPresenter()
        {
            Countries = new DatabaseWrapper().CountryList;
        }

        /// <summary>
        /// Gets the countries list.
        /// </summary>
        /// <value>The countries list.</value>
        public List<ICountry> Countries
        {
            get { return _Countries; }
            private set { _Countries = value; }
        }

        /// <summary>
        /// Gets the translated list of countries.
        /// </summary>
        /// <returns></returns>
        public List<ICountry> GetTranslatedCountries()
        {
            // Each line of the code file is expected as a three-character ISO code, one separator
            // character, then the name, e.g. "DEU Deutschland" gives IsoCode "DEU" and name
            // "Deutschland"; a line shorter than three characters is skipped.
            List<string> lines = readFile(ProgramConfiguration.ConfigInfo.CountryCodePath);
            for (int i = 0; i < Countries.Count; i++)
            {
                for (int j = 0; j < lines.Count; j++)
                {
                    if (lines[j].Length < 3)
                    {
                        continue;
                    }
                    string isocode = lines[j].Substring(0, 3);
                    if (Countries[i].IsoCode == isocode)
                    {
                        string translation = lines[j];
                        // The name starts after the separator at index 4; for a code line of
                        // exactly three characters this throws. Only the first matching line is
                        // used.
                        Countries[i].Name = translation.Substring(4, translation.Length - 4);
                        break;
                    }
                }
            }
            // Sorting happens in place, so the Countries property itself is translated and
            // reordered, not a copy.
            Countries.Sort();
            return Countries;
        }

        /// <summary>
        /// Reads the file.
        /// </summary>
        /// <param name="path">The path.</param>
        /// <returns></returns>
        private List<string> readFile(string path)
        {
            List<string> lines = new List<string>();
            using (StreamReader sr = new StreamReader(path))
            {
                // Peek returns -1 at end of stream, so every line including an empty last one is
                // read.
                while (sr.Peek() > -1)
                {
                    lines.Add(sr.ReadLine());
                }
                sr.Close();
            }
            return lines;
        }
    }
}
