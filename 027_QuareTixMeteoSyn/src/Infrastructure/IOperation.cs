namespace QuareTix.MeteoSyn.Infrastructure
{
    /// <summary>
    /// One step of a pipeline: Execute returns the data for the next step, Error reports whether the step failed.
    /// </summary>
    public interface IOperation<T>
    {
        T Execute(T climateData);

        bool Error { get; }
    }

    /// <summary>
    /// Pipeline step that stamps the data source onto the location and never reports an error.
    /// </summary>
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
