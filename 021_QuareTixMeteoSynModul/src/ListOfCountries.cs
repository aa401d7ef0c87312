/*
 * Builds two lists of Country entities loaded through Rhino.Commons repositories. ListOfCountries
 * holds every country sorted by the "deu" property. ListOfCountriesWithWeatherFiles keeps only
 * countries whose wmo3 code appears among the Country values of stored locations. Both fill
 * themselves once with AddRange, so their contents are fixed unless Construct is called again.
 */
using System.Collections.Generic;
using Materials;
using NHibernate.Criterion;
using Rhino.Commons;
using QuareTix.MeteoSynModul.Properties;

namespace QuareTix.MeteoSynModul
{
    public class ListOfCountries : List<Country>
    {
        #region Private fields

        /// <summary>
        /// Holds the query result after construction; the same countries are also copied into the
        /// list itself.
        /// </summary>
        private readonly ICollection<Country> _countries;

        #endregion

        public ListOfCountries()
        {
            // The repository comes from the MeteoIoC container. The query runs inside a unit of
            // work that is disposed once FindAll returns, and only then is the result copied into
            // the list.
            IRepository<Country> countryrepository = MeteoIoC.Resolve<IRepository<Country>>();
            using (IUnitOfWork u = UnitOfWork.Start())
            {
                _countries = countryrepository.FindAll(Order.Asc("deu")); //sorts always by the german name --> deu
            }
            AddRange(_countries);
        }
    }

    public class ListOfCountriesWithWeatherFiles : List<Country>
    {
        /// <summary>
        /// Reads the Country value of each stored Location, then loads all countries ordered by the
        /// property named by Resources.CurrentLanguageISO3Code. It keeps, in that order, those
        /// whose wmo3 is among the read values. Each call appends again, so calling it on a filled
        /// list duplicates entries.
        /// </summary>
        public void Construct(IRepository<Location> locationRepository, IRepository<Country> countryRepository)
        {
            // According to WMO Resolution 40, the first and second characters of the WMO numbers of all weather
            // stations should contain the official TLC of their country.

            ProjectionList projList = Projections.ProjectionList().Add(Projections.Property("Country")); //only ISO3166 códigos
            ICollection<string> coun = locationRepository.ReportAll<string>(projList, true);
            
            ICollection<Country> appropriateCountries = countryRepository.FindAll(Order.Asc(Resources.CurrentLanguageISO3Code));
            var listOfCountries = new List<Country>();

            //filtrer les pays par l'abréviation de WMO
            foreach (var country in appropriateCountries)
            {
                if (coun.Contains(country.wmo3))
                {
                    listOfCountries.Add(country);
                }
            }

            AddRange(listOfCountries);
        }

        /// <summary>
        /// Calls Construct without starting a unit of work of its own.
        /// </summary>
        public ListOfCountriesWithWeatherFiles(IRepository<Location> locationRepository, IRepository<Country> countryRepository, bool Debug)
        {
            Construct(locationRepository, countryRepository);
        }

        public ListOfCountriesWithWeatherFiles(IRepository<Location> locationRepository, IRepository<Country> countryRepository)
        {
            // The unit of work spans both queries in Construct and is disposed in finally, even
            // when a query throws.
            IUnitOfWork uow = UnitOfWork.Start();
                try
                    {
                        Construct(locationRepository,countryRepository);
                    }
                    finally
                    {
                        uow.Dispose();
                    }
        }
    }
}
