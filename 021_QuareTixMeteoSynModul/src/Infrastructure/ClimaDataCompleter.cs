/*
 * Pipeline step that stamps a fixed data source label on the location, always clears Error and
 * returns the same object.
 */
namespace QuareTix.MeteoSynModul.Infrastructure
{
    public class ClimaDataCompleter : IOperation<ClimateData>
    {
        public ClimateData Execute(ClimateData climateData)
        {
            climateData.Location.DSource = "Meteonorm 7";
            Error = false;
            return climateData;
        }

        public bool Error { get; private set; }
    }
}
