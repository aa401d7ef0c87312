/*
 * Imports hourly load profiles from CSV files through ConsumptionService into the consumption
 * database of the shared fixture and reads them back. It also checks that ConsumptionDbUpdater
 * carries a newer profile from another database file into the user's one. The tests belong to the
 * database collection, so xUnit hands each one the same ProductDatabase and does not run them in
 * parallel.
 */
using System;
using System.Data.SqlServerCe;
using System.Globalization;
using System.IO;
using System.Linq;
using QuareTix.PV.Calculation;
using QuareTix.PV.DB;
using QuareTix.PV.ViewModels;
using Xunit;

namespace QuareTix.PV.Calculation.Tests
{
    /// <summary>
    /// A load profile imported from a CSV file into the consumption database and read back; the user's
    /// consumption database updated from the shipped one (ConsumptionDbUpdater, as PVDBViewLoader.UpdateConsumptionDb runs it).
    /// </summary>
    [Collection("database")]
    public class ConsumptionServiceTests
    {
        private readonly ProductDatabase database;

        public ConsumptionServiceTests(ProductDatabase database)
        {
            this.database = database;
        }

        private ConsumptionImportViewModel ImportOf(string[] lines)
        {
            // A unique file in the fixture folder, so tests sharing the database never read each
            // other's input.
            string file = Path.Combine(database.Folder, Guid.NewGuid() + ".csv");
            File.WriteAllLines(file, lines);
            var import = new ConsumptionImportViewModel { Name = "Bakery", FileName = file };
            import.SelectedIntervall = import.Intervalls.IndexOf(60);
            return import;
        }

        [Fact]
        public void HourlyProfileInKwhIsStoredInWhAndReadBack()
        {
            // Values are written with the current culture's number format, which the import must
            // accept: each day has 12 hours at 0.5 and 12 at 1.5.
            var lines = Enumerable.Range(0, 8760).Select(h => (h % 24 < 12 ? 0.5 : 1.5).ToString(CultureInfo.CurrentCulture)).ToArray();
            var import = ImportOf(lines);
            var service = new ConsumptionService();

            service.ImportCsvFile(import);

            Assert.Empty(import.ImportErrorMessges);
            double[] values = service.GetProfileArrayForId(import.Id);
            Assert.Equal(8760, values.Length);
            // kWh are stored as Wh, so 0.5 becomes 500 and 1.5 becomes 1500.
            Assert.Equal(500.0, values[0]);
            Assert.Equal(1500.0, values[23]);
            var profile = service.GetAllConsumptionProfiles().Single(p => p.Id == import.Id);
            Assert.Equal("Bakery", profile.Name);
            // Each day gives 12 × 0.5 + 12 × 1.5 = 24, and 365 days give 8760, so the total is in
            // kWh while the array is in Wh.
            Assert.Equal(8760.0, profile.TotalConsumption);
        }

        [Fact]
        public void ProfileWithMissingHoursIsRejected()
        {
            // 100 values fall far short of the 8760 hours the chosen interval needs.
            var import = ImportOf(Enumerable.Repeat("1", 100).ToArray());

            new ConsumptionService().ImportCsvFile(import);

            // Exactly one message is reported, and nothing is stored.
            Assert.Single(import.ImportErrorMessges);
            Assert.DoesNotContain(new ConsumptionService().GetAllConsumptionProfiles(), p => p.Id == import.Id);
        }

        [Fact]
        public void NewerProfileOfTheShippedDatabaseReplacesTheUsersOne()
        {
            var import = ImportOf(Enumerable.Repeat("2", 8760).ToArray());
            new ConsumptionService().ImportCsvFile(import);
            string user = Path.Combine(database.Folder, "Consumption.sdf");
            // A copy of the user's database, which gets a newer edit below and then serves as the
            // source of the update.
            string shipped = Path.Combine(database.Folder, Guid.NewGuid() + ".sdf");
            File.Copy(user, shipped);
            using (var connection = new SqlCeConnection("Data Source=" + shipped))
            {
                connection.Open();
                var rename = new SqlCeCommand("UPDATE InventoryProductBase SET Name = 'Bakery 2016', UpdatedAt = @updated WHERE ID = @id", connection);
                // One day later than now, so the copy's row counts as newer than the user's.
                rename.Parameters.AddWithValue("@updated", DateTime.Now.AddDays(1));
                rename.Parameters.AddWithValue("@id", import.Id);
                Assert.Equal(1, rename.ExecuteNonQuery());
            }

            // Updates the user's file from the copy, with the last two arguments passed as null.
            new ConsumptionDbUpdater(shipped, user, null, null).DoUpdate();

            var profile = new ConsumptionService().GetAllConsumptionProfiles().Single(p => p.Id == import.Id);
            Assert.Equal("Bakery 2016", profile.Name);
            // Only the name changed, so the hourly values stay 2 kWh, read back as 2000 Wh.
            Assert.Equal(2000.0, new ConsumptionService().GetProfileArrayForId(import.Id)[8759]);
        }
    }
}
