namespace QuareTix.MeteoSynModul
{
    /// <summary>
    /// Every per-point lookup takes an IGeoPoint. ResultIsOk and LastErrorMessage are read-only.
    /// </summary>
    public interface IGeoWebServices
    {
        bool ResultIsOk { get; }

        string LastErrorMessage { get; }

        CountryBoundingBox[] GetBoxesForAllCountries();

        /// <summary>
        /// Returns an array even when only one country is requested.
        /// </summary>
        CountryBoundingBox[] GetBoxForCountry(string iso2);

        /// <summary>
        /// Answers the given GeoPointIso2 the timezone.
        /// </summary>
        /// <returns>timezone</returns>
        double GetTimeZone(IGeoPoint geoPoint);

        GeoSubDivision GetCountrySubDivision(IGeoPoint geoPoint);

        /// <summary>
        /// Answers the given GeoPointIso2 the near icao-Iso2.
        /// </summary>
        /// <returns>Near - Iso2</returns>
        Near FindNearBy(IGeoPoint geoPoint);

        /// <summary>
        /// Answers the given GeoPointIso2 the Iso2.
        /// </summary>
        /// <returns>Iso2 as String</returns>
        string GetCountryCode(IGeoPoint geoPoint);

        /// <summary>
        /// Answers the given GeoPointIso2 the height.
        /// </summary>
        /// <returns>height</returns>
        double GetAltitude(IGeoPoint geoPoint);
    }
}
