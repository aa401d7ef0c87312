namespace QuareTix.MeteoSynModul
{
    using System.Collections.Generic;

    /// <summary>
    /// ConvertFile reports only success. Its results are read afterwards through the get-only
    /// properties.
    /// </summary>
    public interface IClimaConverter
    {
        #region Public Properties

        string ConvertMessage { get; }

        List<LocationWithMonthlyValues> ConvertedLocations { get; }

        /// <value>
        /// Property to receive the hours if converted
        /// </value>
        List<ClimateDataRow> Hours { get; }

        #endregion Public Properties

        #region Public Methods

        /// <summary>
        /// convert data and store it in a list
        /// </summary>
        /// <param name="file"></param>
        bool ConvertFile(string file);

        /// <summary>
        /// convert data and store it it in a list
        /// </summary>
        /// <param name="content">input string with weather data</param>
        List<LocationWithMonthlyValues> ConvertString(string content);

        #endregion Public Methods
    }

    /// <summary>
    /// Hourly variant that returns a whole ClimateDataSet instead of filling properties.
    /// </summary>
    public interface IHourClimaConverter
    {
        ClimateDataSet ConvertString(string content);

        ClimateDataSet ConvertFile(string file);
    }
}
