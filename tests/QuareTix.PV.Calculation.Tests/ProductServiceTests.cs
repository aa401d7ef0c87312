/*
 * Runs service-level tests for PV modules, inverters and batteries against the shared
 * ProductDatabase. Each test writes entities through a context resolved from IoCFactory, then
 * reads or edits them through a service, and where it matters checks the result with a later
 * context. The 'database' collection makes xUnit build one ProductDatabase for every class that
 * names it and run those classes one after another. The tests therefore use new GUIDs and filter
 * by them instead of assuming empty tables.
 */
using System;
using System.Linq;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.IoC;
using QuareTix.PV.ViewModels;
using Xunit;

namespace QuareTix.PV.Calculation.Tests
{
    /// <summary>
    /// Links the collection name 'database' to the ProductDatabase fixture; the class itself stays
    /// empty.
    /// </summary>
    [CollectionDefinition("database")]
    public class DatabaseCollection : ICollectionFixture<ProductDatabase>
    {
    }

    /// <summary>Products listed, added, copied and saved through the services on a new database.</summary>
    [Collection("database")]
    public class ProductServiceTests
    {
        private readonly ProductDatabase database;

        /// <summary>
        /// xUnit passes the collection's single ProductDatabase instance here, so IoCFactory is
        /// initialized before any test body resolves a context.
        /// </summary>
        public ProductServiceTests(ProductDatabase database)
        {
            this.database = database;
        }

        [Fact]
        public void ModuleIsLoadedEditedAndSavedThroughThePvModuleService()
        {
            var id = Guid.NewGuid();
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                var module = context.NewPV_ModuleFromTemplate(id);
                module.Name = "SW 250";
                module.OpenCircuitVoltage = 37.5;
                module.ShortCircuitCurrent = 8.6;
                module.MPP_Voltage = 30.5;
                module.MPP_Current = 8.2;
                module.Width = 992;
                module.Height = 1650;
                // Relies on the new database already holding at least one cell type; First throws
                // on an empty set.
                module.PV_CellType = context.PV_CellTypeSet.First();
                context.SaveChanges();
            }

            using (var service = new PvModuleService_())
            {
                var viewModel = service.GetPvModuleViewModelForId(id);
                Assert.Equal(37.5, viewModel.OpenCircuitVoltage);
                // Fill factor from the saved values: 30.5 V × 8.2 A = 250.1 W, divided by 37.5 V ×
                // 8.6 A = 322.5 W, times 100 gives about 77.55, compared to three decimals; it is
                // read before MPP_Current becomes 8.0.
                Assert.Equal(250.1 / (37.5 * 8.6) * 100, viewModel.FillFactorStc.Value, 3);

                viewModel.MPP_Current = 8.0;
                // The edit goes through SaveViewModel and then SaveAllChangesInContext before the
                // service is disposed; the context resolved afterwards checks that 8.0 reached the
                // database.
                service.SaveViewModel(viewModel);
                service.SaveAllChangesInContext();
            }

            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                var module = context.Products.OfType<Products_PVModule>().Single(p => p.ID == id);
                Assert.Equal(8.0, module.MPP_Current);
                // Company is never set in this test, so the expected 'Manufacturer' comes from
                // creating the module from the template on the new database.
                Assert.Equal("Manufacturer", module.Company.Name);
            }
        }

        [Fact]
        public void CopiedInverterKeepsItsTrackersAndIsListedByTheInverterService()
        {
            var id = Guid.NewGuid();
            var copyId = Guid.NewGuid();
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                var inverter = context.NewPV_InvGridConn(id);
                inverter.Name = "Grid 5000";
                inverter.IsUserDefined = true;
                inverter.InvMPP.Add(new InvMPP { ID = Guid.NewGuid(), Postion = 1, U_MPP_Min = 150, U_MPP_Max = 600, MaxCurrentPerMPP_Tracker = 12, MaxPowerPerMPP_Tracker = 3000 });
                inverter.InvMPP.Add(new InvMPP { ID = Guid.NewGuid(), Postion = 2, U_MPP_Min = 180, U_MPP_Max = 600, MaxCurrentPerMPP_Tracker = 10, MaxPowerPerMPP_Tracker = 2500 });
                inverter.InvEfficiencyPoints.Add(new InvEfficiencyPoint { ID = Guid.NewGuid(), EtaX = 0.5, EtaY = 0.96 });
                context.AddToProducts(inverter);
                context.SaveChanges();

                // The copy gets its own ID and name before it is added, so both rows exist under
                // the two GUIDs filtered for below.
                var copy = context.CopyProduct(inverter);
                copy.ID = copyId;
                copy.Name = "Grid 5000 (copy)";
                context.AddToProducts(copy);
                context.SaveChanges();
            }

            using (var service = new InverterGridConService())
            {
                var names = service.GetInverterQuery().Where(p => p.ID == id || p.ID == copyId).Select(p => p.Name).ToList();
                // Names are sorted before comparing because the query's order is not fixed.
                Assert.Equal(new[] { "Grid 5000", "Grid 5000 (copy)" }, names.OrderBy(n => n));

                var copy = service.GetInverterFromId(copyId);
                // Postion is nullable, hence the int? array; sorting makes the check independent
                // of tracker order.
                Assert.Equal(new int?[] { 1, 2 }, copy.InvMPP.Select(t => t.Postion).OrderBy(p => p));
                Assert.Equal(0.96, copy.InvEfficiencyPoints.Single().EtaY);
                Assert.Equal("Manufacturer", copy.Company.Name);
            }

            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                var original = context.Products.OfType<Products_PVInvGridConn>().Single(p => p.ID == id);
                // Confirms that copying left the original's two trackers in place.
                Assert.Equal(2, original.InvMPP.Count);
            }
        }

        [Fact]
        public void EqualizedTrackersOfAnInverterKeepTheirOwnIds()
        {
            var viewModel = new DbInverterGridConViewModel();
            viewModel.MppTracker.Add(new DBMppTracker { ID = Guid.NewGuid(), Postion = 0, U_MPP_Min = 150 });
            viewModel.MppTracker.Add(new DBMppTracker { ID = Guid.NewGuid(), Postion = 1, U_MPP_Min = 180 });

            new InverterGridConService().EqualizeAllMppTrackerValues(viewModel);

            // Tracker 1 starts at 180 and must take tracker 0's 150, while each tracker keeps its
            // own ID.
            Assert.Equal(150, viewModel.MppTracker[1].U_MPP_Min);
            Assert.NotEqual(viewModel.MppTracker[0].ID, viewModel.MppTracker[1].ID);
        }

        [Fact]
        public void BatteryIsHandedToTheCalculationWithItsCurveBelow500A()
        {
            var id = Guid.NewGuid();
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                var battery = context.NewProducts_PVBatteryFromTemplate(id);
                battery.Name = "Solar 210";
                // Single throws unless exactly one lookup row of each name exists in the new
                // database.
                battery.BatteryTypes = context.BatteryTypes.Single(t => t.Name == "Blei-Säure");
                battery.BatteryApplications = context.BatteryApplications.Single(t => t.Name == "Solarbatterie");
                battery.BatteryConstructions = context.BatteryConstructions.Single(t => t.Name == "Geschlossen");
                battery.BatteryFenceConstructions = context.BatteryFenceConstructions.Single(t => t.Name == "Panzerplatte");
                context.SaveChanges();
            }

            using (var service = new BatterieService())
            {
                var battery = service.GetBatterieForCalculation(id);

                Assert.Equal("Solar 210", battery.Name);
                Assert.Equal("Manufacturer", battery.CompanyName);
                // Value1 is compared exactly, element by element, so the first entry must equal
                // 0.1666666666 to the last digit.
                Assert.Equal(new[] { 0.1666666666, 0.5, 1.0, 5.0, 10.0, 100.0 }, battery.CapacityCurrentCurve1.Select(p => p.Value1));
                Assert.Equal(72.9, battery.CapacityCurrentCurve1.Last().Value2);
                // The same battery must also appear in the full list handed to the calculation.
                Assert.Contains(service.GetAllBatterieForCalculation(), b => b.ID == id);
            }
        }
    }
}
