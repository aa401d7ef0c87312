/*
 * Creates the tables of a fresh database by running an embedded SQL script line by line on the
 * store connection beneath an Entity Framework context. The two CreateTables overloads differ only
 * in which script they pass. Run opens the connection when it is closed, and closes it again at
 * the end only if it opened it.
 */
using System.Data;
using System.Data.EntityClient;
using System.Data.Objects;
using System.IO;

namespace QuareTix.PV.Contracts.Model
{
    /// <summary>
    /// Makes the tables of a new, empty product or consumption database through the context's
    /// store connection, from the schema scripts EfModel.sql / ConsumptionModel.sql embedded
    /// beside the model (one CREATE TABLE per line).
    /// </summary>
    public static class EmptyDatabase
    {
        public static void CreateTables(PvDbContext context)
        {
            Run(context, "EfModel.sql");
        }

        public static void CreateTables(ConsumptionDbContext context)
        {
            Run(context, "ConsumptionModel.sql");
        }

        private static void Run(ObjectContext context, string script)
        {
            var store = ((EntityConnection)context.Connection).StoreConnection;
            // Remembering the original state lets a caller whose connection was already open keep
            // it open afterwards.
            bool wasClosed = store.State != ConnectionState.Open;
            if (wasClosed)
            {
                store.Open();
            }
            try
            {
                // GetManifestResourceStream returns null for an unknown resource name, and the
                // StreamReader constructor then throws an ArgumentNullException.
                using (var reader = new StreamReader(typeof(EmptyDatabase).Assembly.GetManifestResourceStream(script)))
                {
                    string line;
                    while ((line = reader.ReadLine()) != null)
                    {
                        if (line.Trim().Length == 0)
                        {
                            continue;
                        }
                        using (var command = store.CreateCommand())
                        {
                            // Each line is sent as a complete statement, so a statement split over
                            // several lines would be executed in pieces and fail.
                            command.CommandText = line;
                            command.ExecuteNonQuery();
                        }
                    }
                }
            }
            finally
            {
                if (wasClosed)
                {
                    store.Close();
                }
            }
        }
    }
}
