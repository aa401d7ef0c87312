namespace QuareTix.MeteoSyn
{
    /// <summary>
    /// SQL texts of the location database (tables in QuareTix/MeteoSynApi/Infrastructure/MeteoSynSchema.sql).
    /// </summary>
    internal static class Queries
    {
        /// <summary>{0} = column of the sort language.</summary>
        public const string AllCountries = "SELECT * FROM countries ORDER BY {0} ASC";

        public const string AllLocations = "SELECT * FROM Location";

        public const string DbVersion = "SELECT * FROM tblMeteoSynDefaults";
    }

    internal static class Constants
    {
        public const string DefaultLanguage = "eng";
    }
}
