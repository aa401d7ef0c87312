/*
 * Gives access to the location database in a MeteoSyn folder, a SQL Server Compact file opened
 * through PetaPoco. Each request creates a small query object bound to that database, sets its
 * inputs, and calls Execute. GetLocation returns a stored location as it is when its file name
 * points at an existing file. Otherwise it runs a WbvPipeline on that location, saves the result
 * with an update query, and returns it. Database setup and WBV import also get the folder path.
 */
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Data.SqlServerCe;
using System.IO;
using QuareTix.MeteoSyn;
using QuareTix.MeteoSyn.Infrastructure;
using QuareTix.MeteoSynApi.Infrastructure;
using PetaPoco;
using Country = QuareTix.MeteoSyn.Country;

namespace QuareTix.MeteoSynApi
    {
    public class MeteoSynApi : IMeteoSynApi
        {
        private readonly Database db;
        private readonly string MeteoSynDirectory;

        /// <summary>
        /// Opens the location database of the configured folder (see MeteoSynDatabaseFile), created when absent.
        /// </summary>
        public MeteoSynApi()
            : this(MeteoSynDatabaseFile.EnsureCreated(MeteoSynDatabaseFile.DefaultDirectory()))
            {
            }

        public MeteoSynApi(string meteoSynDir)
            {
            MeteoSynDirectory = meteoSynDir;
            var factory = new SqlCeProviderFactory();
            // Stores the folder in AppDomain data under "MeteoSynDirectory" so that code without
            // this instance can read it. This runs before the file check, so the value stays set
            // even when the constructor throws.
            AppDomain.CurrentDomain.SetData("MeteoSynDirectory", meteoSynDir);
            string path = Path.Combine(meteoSynDir, "MeteoSyn.sdf");
            // This constructor never creates the file; a missing MeteoSyn.sdf ends construction
            // with an exception.
            if (!File.Exists(path))
                {
                throw new FileNotFoundException("Datebank zum angegebenen Verzeichnis konnte nicht gefunden werden.");
                }
            db = new Database(string.Format("Data Source={0}", path), factory);
            }


        public void InitializeDatabase(bool force = false)
            {
            var init = new MeteoSynDatabase(db, MeteoSynDirectory);

            // The force flag is handed on unchanged to MeteoSynDatabase.Initialize.
            init.Initialize(force);
            }

        public List<Country> GetAllCountries(Sortlanguage sortLanguage)
            {
            // The query gets the enum member's name as text, not its numeric value.
            var cmd = new AllCountriesQuery(db) {SortLang = sortLanguage.ToString()};

            return cmd.Execute();
            }

        public List<LocationName> GetLocationNamesForCountry(string iso3Code)
            {
            var cmd = new EntriesForCountryQuery(db)
                {
                    Country = iso3Code
                };
            return cmd.Execute();
            }

        internal List<Location> GetAllLocations()
            {
            var cmd = new AllLocationsQuery(db);
            return cmd.Execute();
            }


        public QuareTix.MeteoSyn.Location GetLocation(LocationName locationName)
            {
            var cmd = new LocationGetQuery(db)
                {
                    ID = locationName.ID
                };
            var result = cmd.Execute();

            // A null or empty file name, or a name whose file is gone, sends the location through
            // the pipeline.
            if (!String.IsNullOrEmpty(result.FileName) && File.Exists(result.FileName))
                {
                return result;
                }

            var d = new ClimateData
                {
                    Location = result
                };

            var pl = new WbvPipeline();
            var finalResult = pl.Execute(d);

            //Update Record
            new LocationUpateQuery(db)
                {
                    Location = finalResult.Location
                }.Execute();

            // Returns the pipeline's location, the same object just written back to the database.
            return finalResult.Location;
            }

        public Guid ImportWbv(string wbv)
            {
            // Checks for the file before any importer is created and throws without a message.
            if (!File.Exists(wbv))
                {
                throw new FileNotFoundException();
                }

            var importer = new WbvImporter(MeteoSynDirectory, db);

            return importer.Import(wbv);
            }
        }
    }
