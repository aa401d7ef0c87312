/*
 * Builds a pipeline over a ClimateData context that starts out holding only a Location, and runs
 * it either for a fixed sample location or for one the caller supplies. Five stages are registered
 * once, in the constructor.
 */
using QuareTix.MeteoSynApi.Infrastructure;

namespace QuareTix.MeteoSyn.Infrastructure
    {
    class executer
        {
        public void execute()
            {
            var pl = new WbvPipeline();

            var loc = new QuareTix.MeteoSyn.Location
                {
                    Country ="DEU",
                    Name = "Berlin",
                    Alt  = 13,
                    Lon  = 13,
                    Lat = 53
                };

            var cd = new ClimateData
                {
                    Location = loc
                };

            // Runs every registered stage on the context that holds only the sample Berlin
            // location.
            var result = pl.Execute(cd);

            }
        }

    class WbvPipeline : Pipeline<ClimateData>
        {
        public WbvPipeline()
            {
            // Stages are registered in this fixed order; each new WbvPipeline gets its own
            // instances of all five.
            Register(new ClimaDataCompleter());
            Register(new MeteonormCaller());
            Register(new ClimateDataMover());

            Register(new WBVFileContentCreator());
            Register(new FileWriter());
            }


        

        /// <summary>
        /// Wraps the given location in a fresh ClimateData, runs the pipeline, and returns the
        /// Location the context holds after the run rather than the argument itself.
        /// </summary>
        public QuareTix.MeteoSyn.Location executer(QuareTix.MeteoSyn.Location location)
            {
            var context = new ClimateData
                {
                    Location = location
                };

            var result = Execute(context);

            return result.Location;
            }
        }
    }
