/*
 * Sets up a throwaway product and consumption database in a uniquely named temp folder. Two empty
 * SQL CE files are created, the static IoCFactory is pointed at them, and tables are built in each
 * through a resolved context. Because IoCFactory is process-wide, every later Resolve reaches
 * these files, and Dispose removes the folder again.
 */
using System;
using System.IO;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.IoC;

namespace QuareTix.PV.Calculation.Tests
{
    /// <summary>
    /// A new, empty product and consumption database in a temporary folder, wired as the program
    /// wires it (IoCFactory with the SQL Compact provider).
    /// </summary>
    public sealed class ProductDatabase : IDisposable
    {
        public ProductDatabase()
        {
            Folder = Path.Combine(Path.GetTempPath(), "pvdb-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Folder);
            // The provider is registered before any context is resolved, and both files exist
            // before CreateTables runs against them.
            System.Data.SqlServerCe.SqlCeProviderFactory.Register();
            foreach (var file in new[] { "QuareTix.PV.sdf", "Consumption.sdf" })
            {
                using (var engine = new System.Data.SqlServerCe.SqlCeEngine("Data Source=" + Path.Combine(Folder, file)))
                {
                    engine.CreateDatabase();
                }
            }
            IoCFactory.Initzialize(new IoCFactoryConfiguration
            {
                SdfFilePath = Path.Combine(Folder, "QuareTix.PV.sdf"),
                ConsumptionSdfFilePath = Path.Combine(Folder, "Consumption.sdf"),
                ExeName = "QuareTix.PV.Calculation.Tests",
            });
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                EmptyDatabase.CreateTables(context);
            }
            using (var context = IoCFactory.Resolve<ConsumptionDbContext>())
            {
                EmptyDatabase.CreateTables(context);
            }
        }

        public string Folder { get; private set; }

        public void Dispose()
        {
            // A failing delete, for example on a file that is still open, is swallowed so disposal
            // never throws; the folder then stays in the temp path.
            try
            {
                Directory.Delete(Folder, true);
            }
            catch (IOException)
            {
            }
        }
    }
}
