/*
 * Builds a sample location from fixed test values and runs the full WBV pipeline on it once. The
 * returned data is discarded, and exceptions propagate to the caller.
 */
namespace QuareTix.MeteoSynModul.Infrastructure
{
    public class executer
    {
        public void execute()
        {
            var wbvp = new WbvPipeline();
            var loc = new Location();
            loc.Country = "xxx";
            loc.Name = "pipeline";
            loc.Alt = 13;
            loc.Lon = 13;
            loc.Lat = 53;
            
            var climatedata = new ClimateData();
            climatedata.Location = loc;
        

            wbvp.Execute(climatedata);
        }
        
      

    }
}
