/*
 * Imports a location file and turns it into stored data. It can copy a file into a destination
 * folder and check whether it is already there. It can complete a location, build a file from
 * hourly rows, call Meteonorm, and check for or save the location in the database.
 */
using System.Collections.Generic;
using System.Reflection;

namespace QuareTix.MeteoSynModul
{
    [Obfuscation(Exclude = true)]
    public interface ILocationImporter
    {
        #region Public Properties

        List<ClimateDataRow> Hours { get; }

        string Wbv { get; }

        #endregion Public Properties

        #region Public Methods

        bool CallMeteonorm(LocationWithMonthlyValues loc);

        /// <summary>
        /// ref lets the implementation replace the caller's Location instance, not only change its
        /// fields.
        /// </summary>
        bool CompleteLocation(ref Location loc);

        string CopyFile(string file);

        bool CreateWBV(ref Location loc, List<ClimateDataRow> hours);

        bool FileIsInMeteoFolder(string file);

        /// <summary>
        /// Determines Destination Filename and Path
        /// </summary>
        /// <param name="file">File to import</param>
        string GetDestinationFilename(string file);

        bool ImportLocation(string file, Location location);

        bool LocationIsInDatabase(Location loc);

        void SaveLocationToDatabase(Location location);

        #endregion Public Methods
    }
}
