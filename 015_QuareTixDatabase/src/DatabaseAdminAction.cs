namespace QuareTix.Database
{
    /// <summary>
    /// Database administrator action to perform
    /// </summary>
    public enum DatabaseAdminAction
    {
        /// <summary>
        /// Undefined action
        /// </summary>
        Undefined,

        /// <summary>
        /// Insert the user tables from an external XML file
        /// </summary>
        Import,

        /// <summary>
        /// Export the user tables to an external XML file
        /// </summary>
        Export,

        /// <summary>
        /// Replace the existing user tables with data from an external database
        /// </summary>
        ReplaceUserDatabase,

        /// <summary>
        /// Update a database to meet the minimum version number requirements
        /// </summary>
        RunDatabaseUpdate,

        /// <summary>
        /// Show the current version of a database
        /// </summary>
        ShowDatabaseVersion,

        /// <summary>
        /// Reset the most recent database update date in the database to an older version
        /// </summary>
        ResetMostRecentUpdateDate,
    }
}
